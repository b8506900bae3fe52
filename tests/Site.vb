' Starts the site as the README does, on its own port and with a fresh database, and stops it after the tests.
Public Class Site
    Implements IDisposable

    Private Const Port As String = "18080"
    Public Const Address As String = "http://127.0.0.1:" & Port
    Private ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "reset-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Server As Process

    Public Sub New()
        Dim Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
        Dim Start As New ProcessStartInfo("bash", Path.Combine(Root, "start.sh")) With {.UseShellExecute = False}
        Start.EnvironmentVariables("PORT") = Port
        Start.EnvironmentVariables("DATA_DIR") = DataDir
        ' The data layer's database file lies in the working directory, as it does for the site.
        Directory.CreateDirectory(DataDir)
        Environment.CurrentDirectory = DataDir
        Server = Process.Start(Start)
        Using Client As New HttpClient
            For Attempt As Integer = 1 To 240
                Try
                    If Client.GetAsync(Address & "/default.aspx").Result.StatusCode <> HttpStatusCode.BadGateway Then Return
                Catch ex As AggregateException
                End Try
                Threading.Thread.Sleep(500)
            Next
        End Using
        Throw New TimeoutException("The site did not start.")
    End Sub

    ' Runs SQL on the site's database through Debian's sqlite3 and returns what it prints.
    Public Function Sql(Statement As String) As String
        Dim Run As New ProcessStartInfo("sqlite3", Path.Combine(DataDir, "app.db")) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Using Shell As Process = Process.Start(Run)
            Shell.StandardInput.Write(Statement)
            Shell.StandardInput.Close()
            Return Shell.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", "-TERM " & Server.Id).WaitForExit()
        Server.WaitForExit()
        Directory.Delete(DataDir, True)
    End Sub
End Class

' One visitor's session with the site: keeps its cookies, follows no redirect, and posts the last
' page's form back with its hidden fields.
Public Class Browser
    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri(Site.Address)}
    Public Page As String
    Private PageUrl As String

    Public Function Open(Url As String) As HttpResponseMessage
        Return Keep(Url, Client.GetAsync(Url).Result)
    End Function

    ' Signs in through the stand-in with these session values, then opens the reset page.
    Public Function SignIn(Values As String, Optional Url As String = "/logins/resetpassword.aspx") As HttpResponseMessage
        Open("/default.aspx?" & Values)
        Return Open(Url)
    End Function

    Public Function PostBack(ParamArray Fields() As String) As HttpResponseMessage
        Dim Form As Dictionary(Of String, String) = Regex.Matches(Page, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""").Cast(Of Match)().
            ToDictionary(Function(Field) Field.Groups(1).Value, Function(Field) WebUtility.HtmlDecode(Field.Groups(2).Value))
        For i As Integer = 0 To Fields.Length - 1 Step 2
            Form(Fields(i)) = Fields(i + 1)
        Next
        Return Keep(PageUrl, Client.PostAsync(PageUrl, New FormUrlEncodedContent(Form)).Result)
    End Function

    Public Function Logon(Password As String) As HttpResponseMessage
        Return PostBack("Password", Password, "ConfirmPassword", Password, "LogonButton", "Logon")
    End Function

    Private Function Keep(Url As String, Answer As HttpResponseMessage) As HttpResponseMessage
        If Answer.StatusCode = HttpStatusCode.OK Then
            Page = Answer.Content.ReadAsStringAsync().Result
            PageUrl = Url
        End If
        Return Answer
    End Function
End Class
