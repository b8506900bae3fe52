Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    Public Class logins_resetpassword_aspx
        Inherits Global.logins_resetpassword

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/logins/resetpassword.aspx"
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function BuildFavIconLink() As HtmlLink
            Dim link As New HtmlLink()
            DirectCast(link, IAttributeAccessor).SetAttribute("rel", "shortcut icon")
            DirectCast(link, IAttributeAccessor).SetAttribute("type", "image/x-icon")
            link.Href = "~/images/favicon.ico"
            Return link
        End Function

        Private Function BuildStyleSheetLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "~/App_Themes/stylesheet-8000.css"
            DirectCast(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            DirectCast(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        Private Function BuildLitHead() As Literal
            Dim lit As New Literal()
            litHead = lit
            lit.ID = "litHead"
            Return lit
        End Function

        Private Function BuildStyleBlock() As LiteralControl
            Return New LiteralControl(vbCrLf &
                "<style type=""text/css"">" & vbCrLf &
                "    html, body, form" & vbCrLf &
                "    {" & vbCrLf &
                "        height: 100%;" & vbCrLf &
                "        margin: 0;" & vbCrLf &
                "        padding: 0;" & vbCrLf &
                "        overflow: hidden;" & vbCrLf &
                "    }" & vbCrLf &
                "    " & vbCrLf &
                "    #centered" & vbCrLf &
                "    {" & vbCrLf &
                "        width: 560px;" & vbCrLf &
                "        position: absolute;" & vbCrLf &
                "        top: 50%;" & vbCrLf &
                "        left: 50%;" & vbCrLf &
                "        background-color: #cdcdcd;" & vbCrLf &
                "        padding: 1px;" & vbCrLf &
                "        margin: -200px auto auto -250px; /* text-align: center; */" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "    .titleHeader {" & vbCrLf &
                "        text-align: right; " & vbCrLf &
                "        vertical-align: top; " & vbCrLf &
                "        width: 470px; /* needs to be 30px less than the #centered width above so it displays right aligned, cross browser*/" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "     .formsPasswordReset1" & vbCrLf &
                "    {" & vbCrLf &
                vbTab & "    width: 200px;" & vbCrLf &
                "        margin-left: -119px;" & vbCrLf &
                vbTab & "    margin-top: 88px;" & vbCrLf &
                "    }" & vbCrLf &
                "    .formsPasswordReset2" & vbCrLf &
                "    {" & vbCrLf &
                vbTab & "    width: 200px;" & vbCrLf &
                "        margin-left: -119px;" & vbCrLf &
                vbTab & "    margin-top: 88px;" & vbCrLf &
                "    }" & vbCrLf &
                "    .formsPasswordReset3" & vbCrLf &
                "    {" & vbCrLf &
                vbTab & "    width: 200px;" & vbCrLf &
                "        margin-left: -119px;" & vbCrLf &
                vbTab & "    margin-top: 88px;" & vbCrLf &
                "    }" & vbCrLf &
                "    .formsPasswordReset4" & vbCrLf &
                "    {" & vbCrLf &
                vbTab & "    width: 200px;" & vbCrLf &
                "        margin-left: -119px;" & vbCrLf &
                vbTab & "    margin-top: 88px;" & vbCrLf &
                "    }" & vbCrLf &
                "    .formsPasswordReset5" & vbCrLf &
                "    {" & vbCrLf &
                vbTab & "    width: 200px;" & vbCrLf &
                "        margin-left: -119px;" & vbCrLf &
                vbTab & "    margin-top: 88px;" & vbCrLf &
                "    }" & vbCrLf &
                "</style>" & vbCrLf)
        End Function

        Private Function BuildRadCodeBlock1() As RadCodeBlock
            Dim block As New RadCodeBlock()
            RadCodeBlock1 = block
            block.ID = "RadCodeBlock1"
            block.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderRadCodeBlock1))
            Return block
        End Function

        Private Sub RenderRadCodeBlock1(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            writer.Write(vbCrLf &
                "<script type=""text/javascript"">" & vbCrLf &
                "    function pageLoad() {" & vbCrLf &
                "        document.getElementById('Password').focus();" & vbCrLf &
                vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "    function clickLogonButton() {" & vbCrLf &
                "        var button = $find(""")
            writer.Write(LogonButton.ClientID)
            writer.Write(""");" & vbCrLf &
                "        button.click();" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "  </script>" & vbCrLf)
        End Sub

        Private Function BuildHead1() As HtmlHead
            Dim head As New HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(BuildFavIconLink())
            parser.AddParsedSubObject(BuildStyleSheetLink())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/jquery-3.4.1.min.js""></script>" & vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/cs_library-8806.min.js""></script>" & vbCrLf &
                "    "))
            parser.AddParsedSubObject(New HtmlTitle())
            parser.AddParsedSubObject(BuildLitHead())
            parser.AddParsedSubObject(BuildStyleBlock())
            parser.AddParsedSubObject(BuildRadCodeBlock1())
            Return head
        End Function

        Private Function BuildRadScriptManager1() As RadScriptManager
            Dim manager As New RadScriptManager()
            RadScriptManager1 = manager
            manager.ID = "RadScriptManager1"
            manager.AsyncPostBackTimeout = 3600
            Return manager
        End Function

        Private Function BuildTimer1() As System.Web.UI.Timer
            Dim tmr As New System.Web.UI.Timer()
            Timer1 = tmr
            tmr.ID = "Timer1"
            tmr.Interval = 1000
            tmr.Enabled = False
            Return tmr
        End Function

        Private Function BuildRadAjaxManager1() As RadAjaxManager
            Dim manager As New RadAjaxManager()
            RadAjaxManager1 = manager
            manager.ApplyStyleSheetSkin(Me)
            manager.ID = "RadAjaxManager1"
            CType(manager, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")

            Dim setting As New AjaxSetting()
            setting.AjaxControlID = "LogonButton"
            Dim updated As New AjaxUpdatedControl()
            updated.ControlID = "StatusLabel"
            setting.UpdatedControls.Add(updated)
            manager.AjaxSettings.Add(setting)

            Return manager
        End Function

        Private Function BuildDialogTitleLabel() As Label
            Dim lbl As New Label()
            DialogTitleLabel = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "DialogTitleLabel"
            Return lbl
        End Function

        Private Function BuildLogo() As HtmlImage
            Dim img As New HtmlImage()
            Logo = img
            img.ID = "Logo"
            img.Src = "/images/logos/dialog_logo.png"
            img.Alt = ""
            img.Border = 0
            Return img
        End Function

        Private Function BuildPassword() As TextBox
            Dim box As New TextBox()
            Password = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "Password"
            box.Width = New Unit(270.0, UnitType.Pixel)
            box.TextMode = TextBoxMode.Password
            box.AutoCompleteType = AutoCompleteType.Disabled
            DirectCast(box, IAttributeAccessor).SetAttribute("autocomplete", "off")
            Return box
        End Function

        Private Function BuildConfirmPassword() As TextBox
            Dim box As New TextBox()
            ConfirmPassword = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "ConfirmPassword"
            box.Width = New Unit(270.0, UnitType.Pixel)
            box.TextMode = TextBoxMode.Password
            box.AutoCompleteType = AutoCompleteType.Disabled
            DirectCast(box, IAttributeAccessor).SetAttribute("autocomplete", "off")
            DirectCast(box, IAttributeAccessor).SetAttribute("onkeydown", "if (event.keyCode == 13) { clickLogonButton(); return false; }")
            Return box
        End Function

        Private Function BuildLogonButton() As RadButton
            Dim btn As New RadButton()
            LogonButton = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "LogonButton"
            btn.Skin = "Metro"
            btn.Text = "Logon"
            Return btn
        End Function

        Private Function BuildPasswordStrength() As AjaxControlToolkit.PasswordStrength
            Dim strength As New AjaxControlToolkit.PasswordStrength()
            PasswordStrength = strength
            strength.ApplyStyleSheetSkin(Me)
            strength.ID = "PasswordStrength"
            strength.DisplayPosition = AjaxControlToolkit.DisplayPosition.AboveLeft
            strength.StrengthIndicatorType = AjaxControlToolkit.StrengthIndicatorTypes.Text
            strength.HelpStatusLabelID = "StrengthHelpLabel"
            strength.PrefixText = "Reset will be required in: "
            strength.TargetControlID = "Password"
            strength.StrengthStyles = "formsPasswordReset1;formsPasswordReset2;formsPasswordReset3;formsPasswordReset4;formsPasswordReset5"
            strength.TextStrengthDescriptions = "15 days;30 days;45 days;60 days;90 days"
            Return strength
        End Function

        Private Function BuildStrengthHelpLabel() As Label
            Dim lbl As New Label()
            StrengthHelpLabel = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "StrengthHelpLabel"
            DirectCast(lbl, IAttributeAccessor).SetAttribute("style", "width: 450px; max-width: 450px; overflow: hidden; text-overflow:ellipsis; display:inline-block; white-space:nowrap; margin-top: 10px;")
            Return lbl
        End Function

        Private Function BuildPasswordStrengthDiv() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            PasswordStrengthDiv = div
            div.ID = "PasswordStrengthDiv"
            DirectCast(div, IAttributeAccessor).SetAttribute("style", "height: 27px; width: 100%; float: left;")
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(BuildPasswordStrength())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            <br />"))
            parser.AddParsedSubObject(BuildStrengthHelpLabel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            Return div
        End Function

        Private Function BuildStatusLabel() As Label
            Dim lbl As New Label()
            StatusLabel = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "StatusLabel"
            lbl.Visible = True
            lbl.Text = ""
            lbl.Height = New Unit(15.0, UnitType.Pixel)
            Dim parser As IParserAccessor = lbl
            parser.AddParsedSubObject(New LiteralControl("Status: Awaiting Reset"))
            Return lbl
        End Function

        Private Function BuildIE11PasswordFieldFix() As TextBox
            Dim box As New TextBox()
            IE11PasswordFieldFix = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "IE11PasswordFieldFix"
            box.Width = New Unit(300.0, UnitType.Pixel)
            box.TextMode = TextBoxMode.Password
            DirectCast(box, IAttributeAccessor).SetAttribute("style", "display: none;")
            Return box
        End Function

        Private Function BuildPasswordRequiredFieldValidator() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            Password_RequiredFieldValidator = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.ID = "Password_RequiredFieldValidator"
            validator.ControlToValidate = "Password"
            validator.Display = ValidatorDisplay.None
            validator.ErrorMessage = "Password is a required field"
            Return validator
        End Function

        Private Function BuildConfirmPasswordRequiredFieldValidator() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            ConfirmPassword_RequiredFieldValidator = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.ID = "ConfirmPassword_RequiredFieldValidator"
            validator.ControlToValidate = "ConfirmPassword"
            validator.Display = ValidatorDisplay.None
            validator.ErrorMessage = "Confirm Password is a required field"
            Return validator
        End Function

        Private Function BuildCompareValidator1() As CompareValidator
            Dim validator As New CompareValidator()
            CompareValidator1 = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.ID = "CompareValidator1"
            validator.ControlToValidate = "ConfirmPassword"
            validator.ControlToCompare = "Password"
            validator.Display = ValidatorDisplay.None
            validator.ErrorMessage = "The Password and Confirm Password fields must match."
            Return validator
        End Function

        Private Function BuildValidationSummary1() As ValidationSummary
            Dim summary As New ValidationSummary()
            ValidationSummary1 = summary
            summary.ApplyStyleSheetSkin(Me)
            summary.ID = "ValidationSummary1"
            summary.ShowMessageBox = True
            summary.ShowSummary = False
            Return summary
        End Function

        Private Function BuildForm1() As HtmlForm
            Dim frm As New HtmlForm()
            form1 = frm
            frm.ID = "form1"
            Dim parser As IParserAccessor = frm
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            parser.AddParsedSubObject(BuildRadScriptManager1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            parser.AddParsedSubObject(BuildTimer1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildRadAjaxManager1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "<div id=""centered"">" & vbCrLf &
                "        <table cellspacing=""0"" cellpadding=""0"" style=""width: 100%; background-color: white; border-style: none;"">" & vbCrLf &
                "            <tr>" & vbCrLf &
                "                <td style=""vertical-align: top;"">" & vbCrLf &
                "                    <table cellspacing=""0"" cellpadding=""0"" style=""width: 100%;"">" & vbCrLf &
                "                        <tr>" & vbCrLf &
                "                            <td class=""LoginDialogTitleBaseColor"" style=""vertical-align: top; height: 30px; color: white; font-size: 14px; padding-top: 4px; padding-left: 8px;"">" & vbCrLf &
                "                                "))
            parser.AddParsedSubObject(BuildDialogTitleLabel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                            </td>" & vbCrLf &
                "                        </tr>" & vbCrLf &
                "                     </table>" & vbCrLf &
                "                    <div style=""float: left; padding: 10px 15px 10px 15px;"">" & vbCrLf &
                "                         <table cellspacing=""0"" cellpadding=""0"" style=""width: 100%;"">" & vbCrLf &
                "                            <tr>" & vbCrLf &
                "                                <td class=""titleHeader"">" & vbCrLf &
                "                                    <div style=""float: right;"" class=""title2"">" & vbCrLf &
                "                                    "))
            parser.AddParsedSubObject(BuildLogo())
            parser.AddParsedSubObject(New LiteralControl("<br />" & vbCrLf &
                "                                    Local Login Authentication</div>" & vbCrLf &
                "                                </td>" & vbCrLf &
                "                            </tr>" & vbCrLf &
                "                            <tr>" & vbCrLf &
                "                                <td valign=""top"" style=""height: 15px;"">" & vbCrLf &
                "                                    <div class=""titleUnderline"" style=""width: 100%; margin-top: 20px;"">&nbsp;Login</div>" & vbCrLf &
                "                                    <div style=""text-align: left; padding-top: 5px; padding-left: 20px;"">" & vbCrLf &
                "                                        As this is the first time you've logged into Passwordstate, you must choose a new Password." & vbCrLf &
                "                                        <br />" & vbCrLf &
                "                                        <br />" & vbCrLf &
                "                                        <br />" & vbCrLf &
                "                                        <table cellpadding=""0"" cellspacing=""0"">" & vbCrLf &
                "                                        <tr>" & vbCrLf &
                "                                            <td style=""width: 135px; height: 30px;""><strong>New Password</strong></td>" & vbCrLf &
                "                                            <td>"))
            parser.AddParsedSubObject(BuildPassword())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;&nbsp; " & vbCrLf &
                "                                        </tr>" & vbCrLf &
                vbCrLf &
                "                                        <tr>" & vbCrLf &
                "                                            <td style=""width: 135px; height: 30px;""><strong>Confirm Password</strong></td>" & vbCrLf &
                "                                            <td>"))
            parser.AddParsedSubObject(BuildConfirmPassword())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;&nbsp; " & vbCrLf &
                "                                            "))
            parser.AddParsedSubObject(BuildLogonButton())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf &
                "                                        </tr>" & vbCrLf &
                "                                        </table>" & vbCrLf &
                "                                        "))
            parser.AddParsedSubObject(BuildPasswordStrengthDiv())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                                        <br />" & vbCrLf &
                "                                        <br />" & vbCrLf &
                "                                    </div>" & vbCrLf &
                "                                </td>" & vbCrLf &
                "                            </tr>" & vbCrLf &
                "                            <tr>" & vbCrLf &
                "                                <td valign=""top"" style=""text-align: center; padding-top: 15px;"">" & vbCrLf &
                "                                    "))
            parser.AddParsedSubObject(BuildStatusLabel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                                </td>" & vbCrLf &
                "                            </tr>" & vbCrLf &
                "                        </table>" & vbCrLf &
                "                    </div>" & vbCrLf &
                "                </td>" & vbCrLf &
                "            </tr>" & vbCrLf &
                "        </table>" & vbCrLf &
                "    </div>" & vbCrLf &
                vbCrLf &
                "  <!-- Required as an IE11 fix when only two passwords fields are visible on the screen -->" & vbCrLf &
                "  "))
            parser.AddParsedSubObject(BuildIE11PasswordFieldFix())
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & vbCrLf & " "))
            parser.AddParsedSubObject(BuildPasswordRequiredFieldValidator())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & " "))
            parser.AddParsedSubObject(BuildConfirmPasswordRequiredFieldValidator())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & " "))
            parser.AddParsedSubObject(BuildCompareValidator1())
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & " "))
            parser.AddParsedSubObject(BuildValidationSummary1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
            Return frm
        End Function

        Private Sub BuildControlTree(ByVal page As logins_resetpassword_aspx)
            page.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            InitializeCulture()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf &
                "<!DOCTYPE html>" & vbCrLf &
                vbCrLf &
                "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildHead1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body class=""LoginBaseColor"">" & vbCrLf))
            parser.AddParsedSubObject(BuildForm1())
            parser.AddParsedSubObject(New LiteralControl("            " & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf & vbCrLf))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return -1089964644
        End Function

        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class
End Namespace
