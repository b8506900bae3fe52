Partial Public Class logins_resetpassword

    '''<summary>
    '''litHead control.
    '''</summary>
    Protected WithEvents litHead As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''RadCodeBlock1 control.
    '''</summary>
    Protected WithEvents RadCodeBlock1 As Global.Telerik.Web.UI.RadCodeBlock

    '''<summary>
    '''Head1 control.
    '''</summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''RadScriptManager1 control.
    '''</summary>
    Protected WithEvents RadScriptManager1 As Global.Telerik.Web.UI.RadScriptManager

    '''<summary>
    '''Timer1 control.
    '''</summary>
    Protected WithEvents Timer1 As Global.System.Web.UI.Timer

    '''<summary>
    '''RadAjaxManager1 control.
    '''</summary>
    Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager

    '''<summary>
    '''DialogTitleLabel control.
    '''</summary>
    Protected WithEvents DialogTitleLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Logo control.
    '''</summary>
    Protected WithEvents Logo As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''Password control.
    '''</summary>
    Protected WithEvents Password As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ConfirmPassword control.
    '''</summary>
    Protected WithEvents ConfirmPassword As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LogonButton control.
    '''</summary>
    Protected WithEvents LogonButton As Global.Telerik.Web.UI.RadButton

    '''<summary>
    '''PasswordStrength control.
    '''</summary>
    Protected WithEvents PasswordStrength As Global.AjaxControlToolkit.PasswordStrength

    '''<summary>
    '''StrengthHelpLabel control.
    '''</summary>
    Protected WithEvents StrengthHelpLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''PasswordStrengthDiv control.
    '''</summary>
    Protected WithEvents PasswordStrengthDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''StatusLabel control.
    '''</summary>
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''IE11PasswordFieldFix control.
    '''</summary>
    Protected WithEvents IE11PasswordFieldFix As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Password_RequiredFieldValidator control.
    '''</summary>
    Protected WithEvents Password_RequiredFieldValidator As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''ConfirmPassword_RequiredFieldValidator control.
    '''</summary>
    Protected WithEvents ConfirmPassword_RequiredFieldValidator As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''CompareValidator1 control.
    '''</summary>
    Protected WithEvents CompareValidator1 As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''ValidationSummary1 control.
    '''</summary>
    Protected WithEvents ValidationSummary1 As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
