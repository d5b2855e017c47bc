<%@ WebService Language="vb" CodeBehind="Directory.asmx.vb" Class="FenlaRex.Directory" %>
