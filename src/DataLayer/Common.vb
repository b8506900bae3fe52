Namespace Passwordstate

    Public Class Common

        ' A style block that colours the page's body (LoginBaseColor) and its dialog title
        ' (LoginDialogTitleBaseColor) from web.config's appSettings of the same names.
        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">" &
                ".LoginBaseColor { background-color: " & ConfigurationManager.AppSettings("LoginBaseColor") & "; } " &
                ".LoginDialogTitleBaseColor { background-color: " & ConfigurationManager.AppSettings("LoginDialogTitleBaseColor") & "; }" &
                "</style>"
        End Function

    End Class

End Namespace
