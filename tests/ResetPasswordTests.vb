Public Class ResetPasswordTests
    Implements IClassFixture(Of Site)

    Private ReadOnly Site As Site

    Public Sub New(Site As Site)
        Me.Site = Site
    End Sub

    ' What the product's sign-in puts into the session, for this user and policy.
    Private Shared Function SignInValues(UserID As String, Optional Policy As Integer = 1, Optional Version As String = "9") As String
        ' Each name becomes a session key. Leaving out BuildNo sends the visitor to the site root,
        ' as the first test checks.
        Return $"BuildNo=1&Version={Version}&UserID={UserID}&FormsPasswordPolicy={Policy}&DialogLogoFileName="
    End Function

    <Fact>
    Public Sub OpensTheFormFromTheSessionAndThePolicy()
        ' Columns follow the table's order: ID, weightings, minimum lower, numeric, symbol and
        ' upper counts, preferred length and the upper-and-lower flag. The last two carry 60 and 1
        ' in the compliance test.
        Site.Sql("INSERT INTO PasswordStrengthPolicies VALUES (2, '40;30;20;10', 2, 3, 4, 5, 16, 0, 70, 0);")
        Dim Visitor As New Browser
        Visitor.SignIn("BuildNo=1&UserID=open&FormsPasswordPolicy=2&PageTitle=Choose+a+password&DialogTitle=First+sign-in&DialogLogoFileName=acme.png&BackgroundFileName=wall.jpg")

        Assert.Matches("<title>\s*Choose a password\s*</title>", Visitor.Page)
        Assert.Contains("<span id=""DialogTitleLabel"">First sign-in</span>", Visitor.Page)
        Assert.Contains("src=""/images/logos/acme.png""", Visitor.Page)
        Assert.Contains(".LoginBaseColor { background-color: #3a5f7d; }", Visitor.Page)
        Assert.Contains("url('/images/logos/wall.jpg')", Visitor.Page)
        ' This substring only matches if the serializer writes the dictionary's keys in the order
        ' OnPreRender adds them.
        Assert.Contains("""CalculationWeightings"":""40;30;20;10"",""MinimumLowerCaseCharacters"":2,""MinimumNumericCharacters"":3,""MinimumSymbolCharacters"":4,""MinimumUpperCaseCharacters"":5,""PreferredPasswordLength"":16,""RequiresUpperAndLowerCaseCharacters"":false", Visitor.Page)

        ' Without BuildNo the visitor goes to the site root; a policy with no row, to the error page.
        Assert.Equal("/", New Browser().SignIn("UserID=open").Headers.Location.OriginalString)
        ' Policy 99 has no row, so QueryPasswordStrengthPolicy returns an empty table.
        Assert.Equal("/error/recordnotfound.aspx", New Browser().SignIn(SignInValues("open", 99)).Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub ResetSavesThePasswordEndsTheSessionAndReturnsToSignIn()
        ' The row must exist before the reset, because ResetUserPassword only updates Users.
        Site.Sql("INSERT INTO Users (UserID) VALUES ('reset');")
        Dim Visitor As New Browser
        Visitor.SignIn(SignInValues("reset"))

        Dim Answer As HttpResponseMessage = Visitor.Logon("New<Passw0rd!")

        Assert.Equal(HttpStatusCode.Found, Answer.StatusCode)
        Assert.Equal("/", Answer.Headers.Location.OriginalString)
        ' An emptied session cookie shows that the session was ended.
        Assert.Contains(Answer.Headers.GetValues("Set-Cookie"), Function(Cookie) Cookie.StartsWith("ASP.NET_SessionId=;"))
        ' History entries are joined by "¿" with the newest last, so only the end is checked.
        Assert.EndsWith("New<Passw0rd!", Passwordstate.User.QueryFormsPasswordHistory("reset"))
        Assert.Equal("100", Site.Sql("SELECT PasswordScore FROM Users WHERE UserID = 'reset';"))
    End Sub

    <Fact>
    Public Sub ExpiredSessionShowsItsStatusAndTheTimerReturnsToSignIn()
        Dim Visitor As New Browser
        ' With Version empty the page reports an expired session. The Tenant value is carried onto
        ' the later redirect.
        Visitor.SignIn(SignInValues("expired", Version:=""), "/logins/resetpassword.aspx?Tenant=7")

        Visitor.Logon("Exp1red!Password")
        Assert.Contains("Status: Session Expired... Redirecting...", Visitor.Page)
        Assert.Contains("{""enabled"":true,""interval"":1000,""uniqueID"":""Timer1""}", Visitor.Page)

        ' Browser runs no script, so naming Timer1 as the event target stands in for the timer's
        ' tick.
        Dim Answer As HttpResponseMessage = Visitor.PostBack("__EVENTTARGET", "Timer1")
        Assert.Equal("/default.aspx?Tenant=7", Answer.Headers.Location.OriginalString)
        Assert.Equal("", Passwordstate.User.QueryFormsPasswordHistory("expired"))
    End Sub

    <Fact>
    Public Sub PasswordFromTheHistoryIsRefused()
        Site.Sql("INSERT INTO Users (UserID) VALUES ('reuse');")
        Dim First As New Browser
        First.SignIn(SignInValues("reuse"), "/logins/resetpassword.aspx?Tenant=7")
        Assert.Equal("/default.aspx?Tenant=7", First.Logon("Fir5t!Password").Headers.Location.OriginalString)

        Dim Again As New Browser
        Again.SignIn(SignInValues("reuse"))
        ' A 200 instead of a 302 means the page came back with an alert rather than redirecting.
        Assert.Equal(HttpStatusCode.OK, Again.Logon("Fir5t!Password").StatusCode)
        Assert.Contains("alert(""The Password could not be reset as this Password has been used previously."");", Again.Page)
        ' The refused attempt leaves the history as one entry with no separator.
        Assert.Equal("Fir5t!Password", Passwordstate.User.QueryFormsPasswordHistory("reuse"))
    End Sub

    <Fact>
    Public Sub MandatoryComplianceRefusesAScoreBelowItsThreshold()
        ' Length alone scores, a point a character: 59 is one below the threshold of 60.
        Site.Sql("INSERT INTO PasswordStrengthPolicies VALUES (3, '100;0;0;0', 0, 0, 0, 0, 100, 0, 60, 1);")
        Dim Visitor As New Browser
        Visitor.SignIn(SignInValues("compliance", 3))

        ' Part(100, 59, 100) gives 59, one short of 60. Sixty characters give exactly 60 and pass.
        Assert.Equal(HttpStatusCode.OK, Visitor.Logon(New String("a"c, 59)).StatusCode)
        Assert.Contains("alert(""The Password you specified does not meet the criteria of the specified Password Strength Policy. Please use a stronger password."");", Visitor.Page)
        Assert.Equal("", Passwordstate.User.QueryFormsPasswordHistory("compliance"))

        ' The same visitor can retry, because a refusal leaves the session open.
        Assert.Equal(HttpStatusCode.Found, Visitor.Logon(New String("a"c, 60)).StatusCode)
    End Sub

    ''' <summary>
    ''' For "abA" with casing 100 and both targets 2: lower gives 50 × 2/2 = 50 and upper gives 50 ×
    ''' 1/2 = 25, for 75. A single "a" against a length target of 3 scores 33.33, which rounds down
    ''' to 33.
    ''' </summary>
    <Theory>
    <InlineData(50, "abcde", "100;0;0;0", 10, 0, 0, 0, 0, False)>
    <InlineData(100, "abcdefghijkl", "100;0;0;0", 10, 0, 0, 0, 0, False)>
    <InlineData(33, "a", "100;0;0;0", 3, 0, 0, 0, 0, False)>
    <InlineData(50, "a1", "0;100;0;0", 0, 0, 2, 0, 0, False)>
    <InlineData(100, "a", "0;100;0;0", 0, 0, 0, 0, 0, False)>
    <InlineData(75, "abA", "0;0;100;0", 0, 2, 0, 0, 2, False)>
    <InlineData(0, "abcd", "0;0;100;0", 0, 2, 0, 0, 2, True)>
    <InlineData(50, "a!", "0;0;0;100", 0, 0, 0, 2, 0, False)>
    Public Sub StrengthScoresEachPartAgainstItsTarget(Expected As Integer, Password As String, CalculationWeightings As String, PreferredPasswordLength As Integer, MinimumLowerCaseCharacters As Integer, MinimumNumericCharacters As Integer, MinimumSymbolCharacters As Integer, MinimumUpperCaseCharacters As Integer, RequiresUpperAndLowerCase As Boolean)
        ' A target of 0 earns the full weight, so "a" scores 100 on digits. Without an upper case
        ' letter, "abcd" scores 0 when both cases are required.
        Assert.Equal(Expected, Passwordstate.Password.getPasswordStrength(Password, CalculationWeightings, PreferredPasswordLength, MinimumLowerCaseCharacters, MinimumNumericCharacters, MinimumSymbolCharacters, MinimumUpperCaseCharacters, RequiresUpperAndLowerCase))
    End Sub

End Class
