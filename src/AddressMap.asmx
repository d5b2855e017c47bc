<%@ WebService Language="vb" CodeBehind="AddressMap.asmx.vb" Class="FenlaRex.AddressMap" %>
