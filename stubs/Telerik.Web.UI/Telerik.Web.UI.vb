' Stand-in for Telerik.Web.UI, which no package registry serves: a small replacement with only
' the members that the reset page uses, written from its calls. Postbacks stay full postbacks.
Namespace Telerik.Web.UI

    ' The page renders the block's script through SetRenderMethodDelegate.
    Public Class RadCodeBlock
        Inherits Control
    End Class

    ' Mono's ScriptManager serves the Microsoft Ajax scripts that the page's script and Timer run on.
    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)
    End Class

    Public Class RadAjaxManager
        Inherits WebControl

        ' Kept as the page sets them; the controls they name are updated by the full postback.
        Public ReadOnly Property AjaxSettings As New List(Of AjaxSetting)

        ' Shows the message in the browser's alert box once the answer loads.
        Public Sub Alert(message As String)
            Page.ClientScript.RegisterStartupScript(GetType(RadAjaxManager), "Alert", "alert(" & HttpUtility.JavaScriptStringEncode(message, True) & ");", True)
        End Sub
    End Class

    Public Class RadButton
        Inherits Button

        Public Property Skin As String

        ' Registers a client component under the button's ClientID, so that $find(ClientID).click()
        ' clicks the button.
        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            Page.ClientScript.RegisterStartupScript(GetType(RadButton), ClientID, String.Format(
                "Sys.Application.add_init(function () {{ $create(Sys.Component, {{ id: '{0}' }}).click = function () {{ $get('{0}').click(); }}; }});", ClientID), True)
        End Sub
    End Class

End Namespace
