<%@ WebService Language="vb" CodeBehind="WSLogin.asmx.vb" Class="FenlaRex.Login" %>
