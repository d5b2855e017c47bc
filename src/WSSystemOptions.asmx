<%@ WebService Language="vb" CodeBehind="WSSystemOptions.asmx.vb" Class="FenlaRex.SystemOptions" %>
