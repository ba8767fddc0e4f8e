Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Public Class Admin_Default
    Inherits System.Web.UI.Page

End Class
