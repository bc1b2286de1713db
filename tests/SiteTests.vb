' Drive the site that ./start.sh serves; one class, so they run in turn.
Public Class SiteTests

    ' Logs in from changepwd.aspx, keeps the session cookie and posts the page back as a browser does.
    Class Browser
        ReadOnly Client As New HttpClient
        Public Url As New Uri("http://localhost:8080/changepwd.aspx"), Html As String

        Sub New(password As String)
            ' HttpClient follows redirects, so without a session Url ends at the login page.
            Load(Client.GetAsync(Url).Result)
            Assert.Equal("/Login.aspx", Url.AbsolutePath)
            Post("TextBox1", "admin", "TextBox2", password, "cmdLogin", "Login")
        End Sub

        Sub Post(ParamArray fields() As String)
            ' Starts from every hidden __ field on the current page, so view state goes back with
            ' the postback.
            Dim form = Regex.Matches(Html, "id=""(__\w+)"" value=""([^""]*)""").ToDictionary(Function(m) m.Groups(1).Value, Function(m) m.Groups(2).Value)
            ' The fields arrive as name, value pairs, e.g. ("cmdLogin", "Login") sets
            ' form("cmdLogin") to "Login".
            For i = 0 To fields.Length - 1 Step 2
                form(fields(i)) = fields(i + 1)
            Next
            Load(Client.PostAsync(Url, New FormUrlEncodedContent(form)).Result)
        End Sub

        Sub Load(response As HttpResponseMessage)
            ' Uses the final request after redirects, so the next Post goes to the page the
            ' browser landed on.
            Url = response.RequestMessage.RequestUri
            Html = response.Content.ReadAsStringAsync().Result
        End Sub
    End Class

    Shared Sub Change(b As Browser, oldPass As String, newPass As String, message As String)
        b.Post("TextBox3", oldPass, "TextBox4", newPass, "TextBox5", newPass, "cmdSubmit", "Submit")
        Assert.Contains(message, b.Html)
    End Sub

    <Fact>
    Public Sub LogsIn()
        ' A wrong password leaves the browser on the login page, showing the error text.
        Dim b As New Browser("wrong")
        Assert.Contains("Wrong User Code or Password", b.Html)
        ' Posts from that login page, so this time the redirect reaches changepwd.aspx.
        b.Post("TextBox1", "admin", "TextBox2", "admin", "cmdLogin", "Login")
        Assert.Equal("/changepwd.aspx", b.Url.AbsolutePath)
        Assert.Contains("value=""Administrator""", b.Html)
    End Sub

    <Fact>
    Public Sub ChangesPassword()
        Dim b As New Browser("admin")
        Change(b, "wrong", "x", "Wrong Password, Please Try Again!")
        ' The new password contains an apostrophe. The next line logs in with it in a fresh
        ' session and restores admin so that later tests can still log in.
        Change(b, "admin", "it's", "Update Successfully")
        Change(New Browser("it's"), "it's", "admin", "Update Successfully")
    End Sub

    <Fact>
    Public Sub CancelClearsMessage()
        Dim b As New Browser("admin")
        Change(b, "wrong", "x", "Wrong Password")
        b.Post("cmdCancel", "Cancel")
        Assert.DoesNotContain("Wrong Password", b.Html)
        Assert.Contains("value=""admin""", b.Html)
    End Sub

End Class
