<%@ WebService Language="vb" CodeBehind="WSMailbox.asmx.vb" Class="FenlaRex.Mailbox" %>
