<%@ WebService Language="vb" CodeBehind="WSPostOffice.asmx.vb" Class="FenlaRex.PostOffice" %>
