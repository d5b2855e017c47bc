<%@ Application CodeBehind="Global.asax.vb" Inherits="FenlaRex.Global" %>
