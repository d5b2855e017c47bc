<%@ WebService Language="vb" CodeBehind="GroupMember.vb" Class="FenlaRex.GroupMember" %>
