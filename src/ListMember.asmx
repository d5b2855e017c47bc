<%@ WebService Language="vb" CodeBehind="ListMember.vb" Class="FenlaRex.ListMember" %>
