' The page lets a forms user set a new password. On first load it builds the head styling and
' sends users with no build number in session to the root. It then loads the strength policy named
' in session into both session values and the strength meter, and hides the meter or disables the
' button as session flags require. On click it scores the password and rejects it if it is in the
' user's history or below a mandatory compliance score. Otherwise it stores it, ends the session
' and its cookies, and redirects with the current query string. The click and compliance check
' read the policy values that the first load put in session.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security.AntiXss
Imports Telerik.Web.UI

Partial Class logins_resetpassword
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then

            ' The head literal starts with the shared CSS, and a full-screen cover background is
            ' added only when the session holds a non-empty background file name.
            Dim stringWrite As String = Environment.NewLine & Passwordstate.Common.ReturnCSSStyling()
            If Session("BackgroundFileName") IsNot Nothing AndAlso Session("BackgroundFileName") <> "" Then
                Dim StringBkgrd As String = "<style type=""text/css"">body { background: url('/images/logos/" & Session("BackgroundFileName") & "') no-repeat center center fixed; -webkit-background-size: cover; -moz-background-size: cover; -o-background-size: cover; background-size: cover; }</style>"
                stringWrite += StringBkgrd
            End If
            litHead.Text = stringWrite

            ' Response.Redirect with one argument ends the request, so nothing below runs when the
            ' build number is empty.
            If Session("BuildNo") = "" Then
                Response.Redirect("/")
            End If

            '/ Query Forms Password Policy to set various javascript settings on page load
            QueryPasswordStrengthPolicy(Session("FormsPasswordPolicy"))
            ' Only the strength meter section is hidden here; the button is left as it is.
            If Session("DisableFormsPasswordResets") = "True" Then
                PasswordStrengthDiv.Visible = False
            End If

            Page.Title = HttpUtility.HtmlEncode(Session("PageTitle"))
            DialogTitleLabel.Text = HttpUtility.HtmlEncode(Session("DialogTitle"))
            ' ToString on a missing entry would throw, so DialogLogoFileName has to be in session
            ' before this page loads.
            If Session("DialogLogoFileName").ToString() <> "" Then
                Logo.Attributes("src") = "/images/logos/" & Session("DialogLogoFileName").ToString
            End If

            ' On a passive node the button is disabled on the server, its client click returns
            ' false, and it takes the disabled style.
            If Session("PassiveNode") = True Then
                LogonButton.Enabled = False
                LogonButton.Attributes("OnClick") = "return false;"
                LogonButton.CssClass = "stLink2_Disabled"
            End If
        End If
    End Sub

    Public Sub QueryPasswordStrengthPolicy(PasswordStrengthPolicyID As Integer)

        Dim returnValue As DataTable = Passwordstate.PasswordStrengthPolicy.QueryPasswordStrengthPolicy(PasswordStrengthPolicyID)

        ' With no policy row the page and method name are stored for the error page, and Redirect
        ' is passed False so the request goes on and the table below is still disposed.
        If returnValue.Rows.Count = 0 Then
            HttpContext.Current.Session("FunctionCall") = "Page = " + Page.Request.Url.AbsolutePath + ", Method = " + System.Reflection.MethodBase.GetCurrentMethod().Name
            Response.Redirect("/error/recordnotfound.aspx", False)
        Else
            ' Session copies serve the postback checks and the meter properties serve client-side
            ' scoring; if several rows came back, the last row's values win.
            For Each drPasswordStrength As DataRow In returnValue.Rows
                Session("CalculationWeightings") = drPasswordStrength("CalculationWeightings")
                Session("MinimumLowerCaseCharacters") = drPasswordStrength("MinimumLowerCaseCharacters")
                Session("MinimumNumericCharacters") = drPasswordStrength("MinimumNumericCharacters")
                Session("MinimumSymbolCharacters") = drPasswordStrength("MinimumSymbolCharacters")
                Session("MinimumUpperCaseCharacters") = drPasswordStrength("MinimumUpperCaseCharacters")
                Session("PreferredPasswordLength") = drPasswordStrength("PreferredPasswordLength")
                Session("RequiresUpperAndLowerCase") = drPasswordStrength("RequiresUpperAndLowerCase")
                Session("PasswordStrengthCompliance") = drPasswordStrength("PasswordStrengthCompliance")
                ' Stored as text because FormsPasswordComplianceCheck compares it with the string
                ' "True".
                Session("ComplianceMandatory") = drPasswordStrength("ComplianceMandatory").ToString

                PasswordStrength.CalculationWeightings = drPasswordStrength("CalculationWeightings")
                PasswordStrength.MinimumLowerCaseCharacters = drPasswordStrength("MinimumLowerCaseCharacters")
                PasswordStrength.MinimumNumericCharacters = drPasswordStrength("MinimumNumericCharacters")
                PasswordStrength.MinimumSymbolCharacters = drPasswordStrength("MinimumSymbolCharacters")
                PasswordStrength.MinimumUpperCaseCharacters = drPasswordStrength("MinimumUpperCaseCharacters")
                PasswordStrength.PreferredPasswordLength = drPasswordStrength("PreferredPasswordLength")
                PasswordStrength.RequiresUpperAndLowerCaseCharacters = drPasswordStrength("RequiresUpperAndLowerCase")
            Next drPasswordStrength
        End If

        returnValue.Dispose()
    End Sub

    Protected Sub LogonButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogonButton.Click

        ' An empty Version means the session has expired; rather than redirecting at once, a
        ' status is shown and Timer1 redirects on its next tick.
        If HttpContext.Current.Session("Version") = "" Then  '// Ensure that session variable is still valid, if not, redirect back to default.aspx 
            StatusLabel.Text = "Status: Session Expired... Redirecting..."
            Timer1.Enabled = True
            Exit Sub
        End If

        Dim PreviousPasswords As String
        Dim MatchFound As Boolean
        Dim PreviousPasswordsArray() As String

        ' Reads the policy values that QueryPasswordStrengthPolicy put in session; the score is
        ' passed on to ResetUserPassword.
        Dim PasswordScore As Integer = Passwordstate.Password.getPasswordStrength(Password.Text, Session("CalculationWeightings"), Session("PreferredPasswordLength"), Session("MinimumLowerCaseCharacters"), Session("MinimumNumericCharacters"), Session("MinimumSymbolCharacters"), Session("MinimumUpperCaseCharacters"), Session("RequiresUpperAndLowerCase"))

        '// Check to see that the user hasn't already used this password before
        MatchFound = False
        PreviousPasswords = Passwordstate.User.QueryFormsPasswordHistory(Session("UserID"))  '// Must reverse the encryption, as the Password History table stored the password in it's encrypted format
        ' History arrives as one string with entries separated by "¿". For example "abc¿def" gives
        ' "abc" and "def", and the new password is compared exactly and case-sensitively with each
        ' entry.
        PreviousPasswordsArray = PreviousPasswords.Split("¿")
        For Each item In PreviousPasswordsArray
            If item = Password.Text Then
                MatchFound = True
            End If
        Next

        ' Compliance is checked only after the history check passes, so a reused password gets the
        ' history message, not the strength one.
        If MatchFound = False Then

            '/ Check to see that password meets the compliance policy
            If FormsPasswordComplianceCheck() = False Then
                RadAjaxManager1.Alert("The Password you specified does not meet the criteria of the specified Password Strength Policy. Please use a stronger password.")
                Exit Sub
            End If

            Passwordstate.User.ResetUserPassword(Password.Text, PreviousPasswords, PasswordScore)

            ' Session state and cookies are cleared before the redirect, so the next request
            ' starts without this session.
            AbandonSession()

            ' Any incoming query string is passed on to default.aspx unchanged; with none the user
            ' goes to the root.
            If Request.QueryString.ToString() = "" Then
                Response.Redirect("/")
            Else
                Response.Redirect("/default.aspx?" & Request.QueryString.ToString())
            End If

        Else
            RadAjaxManager1.Alert("The Password could not be reset as this Password has been used previously.")
        End If
    End Sub

    Sub AbandonSession()

        ' Clear and RemoveAll both empty the contents, while Abandon ends the session once the
        ' request completes.
        Session.Clear()
        Session.Abandon()
        Session.RemoveAll()
        If Request.Cookies("ASP.NET_SessionId") IsNot Nothing Then
            ' A cookie is expired only if the request sent it, by blanking its value and dating it
            ' twenty months back so the browser drops it.
            Response.Cookies("ASP.NET_SessionId").Value = String.Empty
            Response.Cookies("ASP.NET_SessionId").Expires = DateTime.Now.AddMonths(-20)
        End If
        If Request.Cookies("AuthToken") IsNot Nothing Then
            Response.Cookies("AuthToken").Value = String.Empty
            Response.Cookies("AuthToken").Expires = DateTime.Now.AddMonths(-20)
        End If
    End Sub

    ''' <summary>
    ''' Returns True unless compliance is mandatory and the score is below the threshold. For
    ''' example, threshold 60 and score 45 gives False, while any score passes when
    ''' ComplianceMandatory is not "True".
    ''' </summary>
    Function FormsPasswordComplianceCheck() As Boolean

        Dim ResponseToReturn As Boolean = True

        Dim TotalScore As Integer = 0
        Dim PasswordStrengthCompliance As Integer = 0

        '/ Check to see if we need to enforce Password Compliance
        If Session("ComplianceMandatory").ToString = "True" Then

            TotalScore = Passwordstate.Password.getPasswordStrength(Password.Text, Session("CalculationWeightings"), Session("PreferredPasswordLength"), Session("MinimumLowerCaseCharacters"), Session("MinimumNumericCharacters"), Session("MinimumSymbolCharacters"), Session("MinimumUpperCaseCharacters"), Session("RequiresUpperAndLowerCase"))

            PasswordStrengthCompliance = Session("PasswordStrengthCompliance")

            If TotalScore < PasswordStrengthCompliance Then
                ResponseToReturn = False
            End If

        End If

        Return ResponseToReturn

    End Function

    ''' <summary>
    ''' Fires only after LogonButton_Click enables the timer on an expired session, and uses the
    ''' same redirect rule as a successful reset.
    ''' </summary>
    Protected Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        If Request.QueryString.ToString() = "" Then
            Response.Redirect("/")
        Else
            Response.Redirect("/default.aspx?" & Request.QueryString.ToString())
        End If

    End Sub

End Class
