<%@ WebService Language="vb" CodeBehind="Domain.asmx.vb" Class="FenlaRex.Domain" %>
