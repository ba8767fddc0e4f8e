Imports System.Data.SqlClient

Partial Public Class Admin_Forgotpassword

    Inherits System.Web.UI.Page
    Dim SQl As New SQLCON
    Dim cmd As New SqlCommand
    Dim Sdr As SqlDataReader
    Dim BI As BaseInfo
    Dim CH As CreateHtml
    Dim SE As SendEmail
    Dim PV As PageVisits

    ''' <summary>
    ''' The session entry keyed by the page title records that this visit was logged, so
    ''' PageRegister runs at most once per session for this page.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        PV = New PageVisits
        If IsNothing(Session(Page.Title.ToString)) Then
            Session(Page.Title.ToString) = "off"
            PV.PageRegister(Page.Title.ToString, Request.UserHostAddress.ToString)
        End If
    End Sub

    Protected Sub imgBtnSend_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles imgBtnSend.Click
        BI = New BaseInfo
        BI.Load()

        SE = New SendEmail
        CH = New CreateHtml

        ' GetPassword runs twice, once for this "Error" check and once for the values, so the
        ' Members table is queried twice per click.
        If GetPassword(txtUserName.Text).ToString <> "Error" Then
            Dim InfoArr = GetPassword(txtUserName.Text)
            lblMessage.ForeColor = Drawing.Color.Green
            lblMessage.Text = "Your account info was sent to email address below <Br /> <br />" + Server.HtmlEncode(txtUserName.Text) + " <br /> <br />Please check your mail box."
            ' InfoArr holds FullName, Email, Password and RegDate in that order; InfoArr(1), the
            ' stored email, is the recipient, and all four fill the ForgotPassword.htm template.
            SE.Sender(BI.ContactUsEmail, BI.ContactDisplay, BI.ContactUsPass, InfoArr(1), CH.CreateForgotenPassword(Server.MapPath(Request.ApplicationPath) & "..\Email\ForgotPassword.htm", InfoArr(0), InfoArr(1), InfoArr(2), InfoArr(3)), BI.ForgottenPasswordSubject, "")
        Else
            lblMessage.ForeColor = Drawing.Color.Red
            lblMessage.Text = "This username is not valid on ower database<br /> <br />Please try again."
        End If

    End Sub
    ''' <summary>
    ''' Returns a four-string array for an active member whose Email matches, "Error" when no row
    ''' matches, or an empty string when UserName is Nothing.
    ''' </summary>
    Public Function GetPassword(ByVal UserName) As Object
        Dim UserNameList As Object = String.Empty
        If Not UserName Is Nothing Then
            SQl = New SQLCON
            cmd = New SqlCommand
            cmd.Connection = SQl.SqlCon
            cmd.CommandText = "Select FullName,Email,Password,RegDate From Members Where Email=@Email And Active='True'"
            cmd.Parameters.AddWithValue("@Email", UserName)
            ' The connection is opened before the Try, so the Finally closes it whether reading
            ' succeeds or throws.
            SQl.SqlCon.Open()
            Try
                Dim rd As SqlDataReader = cmd.ExecuteReader()
                ' Only the first matching row is read.
                If rd.Read() Then
                    UserNameList = New String() {rd(0).ToString, rd(1).ToString, rd(2).ToString, rd(3).ToString}
                Else
                    UserNameList = "Error"
                End If
            Finally
                SQl.SqlCon.Close()
            End Try
        End If

        Return UserNameList
    End Function
End Class
