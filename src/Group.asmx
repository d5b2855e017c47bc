<%@ WebService Language="vb" CodeBehind="Group.asmx.vb" Class="FenlaRex.Group" %>
