''' <summary>
''' Holds the contact mail address, display name, mail password and forgotten-password subject,
''' which are filled from app settings only when Load runs.
''' </summary>
Public Class BaseInfo
    Public ContactUsEmail, ContactDisplay, ContactUsPass, ForgottenPasswordSubject As String

    Public Sub Load()
        With Configuration.ConfigurationManager.AppSettings
            ContactUsEmail = .Item("ContactUsEmail")
            ContactDisplay = .Item("ContactDisplay")
            ContactUsPass = .Item("ContactUsPass")
            ForgottenPasswordSubject = .Item("ForgottenPasswordSubject")
        End With
    End Sub
End Class
