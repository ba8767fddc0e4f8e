Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

Public Class SiteTests
    ''' <summary>
    ''' Base address of the running site; every request in these tests goes here.
    ''' </summary>
    Const Site = "http://127.0.0.1:8080/"
    ''' <summary>
    ''' Relative path from the test output folder back to the repository root, used to reach the
    ''' database file and the mail folder.
    ''' </summary>
    Const Root = "../../../../"

    ''' <summary>
    ''' Runs one statement through the sqlite3 command-line tool against the site's database and
    ''' returns its text output, such as "3" for a count.
    ''' </summary>
    Function Sql(Query As String) As String
        Dim P = Process.Start(New ProcessStartInfo("sqlite3", {Root & "src/App_Data/Security.db", Query}) With {.RedirectStandardOutput = True})
        Return P.StandardOutput.ReadToEnd()
    End Function

    ''' <summary>
    ''' Tests take this list before and after a request to find the mail files that the request
    ''' added.
    ''' </summary>
    Function Mails() As String()
        Return IO.Directory.GetFiles(Root & "mail/new")
    End Function

    ''' <summary>
    ''' Acts like a browser postback: it reads the page, copies its hidden __ fields, adds the user
    ''' name and the image-button click coordinates, then posts and returns the reply HTML.
    ''' </summary>
    Function Send(Email As String) As String
        Dim Client As New HttpClient
        Dim Form As New Dictionary(Of String, String) From {{"txtUserName", Email}, {"imgBtnSend.x", "1"}, {"imgBtnSend.y", "1"}}
        ' Captures each hidden field's name and value so that the post carries the page state the
        ' server expects.
        For Each M As Match In Regex.Matches(Client.GetStringAsync(Site & "Forgotpassword.aspx").Result, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
            Form(M.Groups(1).Value) = M.Groups(2).Value
        Next
        Return Client.PostAsync(Site & "Forgotpassword.aspx", New FormUrlEncodedContent(Form)).Result.Content.ReadAsStringAsync().Result
    End Function

    <Fact>
    Sub DefaultPageShowsItsForm()
        Assert.Contains("id=""form1""", New HttpClient().GetStringAsync(Site & "Default.aspx").Result)
    End Sub

    <Fact>
    Sub VisitIsRegisteredOncePerSession()
        Dim Client As New HttpClient
        ' A lambda, so each call queries the database again.
        Dim Count = Function() CInt(Sql("select count(*) from PageVisits where PageName='Forgot password' and IP='127.0.0.1'"))
        Dim Before = Count()
        Client.GetStringAsync(Site & "Forgotpassword.aspx").Wait()
        ' Both requests share one client and its cookies, so a second request in the same session
        ' must not add a second row.
        Client.GetStringAsync(Site & "Forgotpassword.aspx").Wait()
        Assert.Equal(Before + 1, Count())
    End Sub

    <Fact>
    Sub ActiveMemberGetsAccountInfoByMail()
        ' A fresh GUID address keeps each run's member apart from rows left by earlier runs.
        Dim Email = Guid.NewGuid().ToString("N") & "@test.local"
        Sql($"insert into Members(FullName,Email,Password,Active) values('Ann Lee','{Email}','pw-{Email}','True')")
        Dim Before = Mails()
        Assert.Contains("color:Green", Send(Email))
        ' Assert.Single fails unless exactly one new mail file appeared.
        Dim Text = IO.File.ReadAllText(Assert.Single(Mails().Except(Before)))
        Assert.Contains("To: " & Email, Text)
        Assert.Contains("Dear Ann Lee", Text)
        Assert.Contains("Password: pw-" & Email, Text)
    End Sub

    <Fact>
    Sub InactiveOrEmptyAddressGetsRedMessageAndNoMail()
        Dim Email = Guid.NewGuid().ToString("N") & "@test.local"
        Sql($"insert into Members(FullName,Email,Password,Active) values('Bo Ray','{Email}','pw','False')")
        Dim Before = Mails().Length
        Assert.Contains("color:Red", Send(Email))
        ' An empty address must also give the red message.
        Assert.Contains("color:Red", Send(""))
        ' Neither request may add a mail file.
        Assert.Equal(Before, Mails().Length)
    End Sub
End Class
