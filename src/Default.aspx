<%@ Page Inherits="Admin_Default" %>
<html><body><form id="form1" runat="server"></form></body></html>
