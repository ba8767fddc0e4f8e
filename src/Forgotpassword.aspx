<%@ Page Inherits="Admin_Forgotpassword" AutoEventWireup="false" %>
<html><head id="Head1" runat="server"><title>Forgot password</title></head><body><form id="form1" runat="server">
<asp:TextBox ID="txtUserName" runat="server" />
<asp:ImageButton ID="imgBtnSend" runat="server" AlternateText="Send" />
<asp:Label ID="lblMessage" runat="server" />
</form></body></html>
