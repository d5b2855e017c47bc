<%@ WebService Language="vb" CodeBehind="List.vb" Class="FenlaRex.List" %>
