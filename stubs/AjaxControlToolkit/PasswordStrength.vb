' Stand-in for AjaxControlToolkit's PasswordStrength, which no package registry serves: a small
' replacement with only the members that the reset page sets, written from its calls. The meter
' itself runs in the browser (PasswordStrength.js).
Namespace AjaxControlToolkit

    Public Enum DisplayPosition
        AboveLeft
    End Enum

    Public Enum StrengthIndicatorTypes
        Text
    End Enum

    Public Class PasswordStrength
        Inherits Control

        Private Shared ReadOnly Script As String = New StreamReader(GetType(PasswordStrength).Assembly.GetManifestResourceStream("PasswordStrength.js")).ReadToEnd()

        ' Set by the page on every request: the meter shows text above the box's left edge, and the
        ' classes and the descriptions are ";"-separated, weakest first.
        Public Property TargetControlID As String
        Public Property DisplayPosition As DisplayPosition
        Public Property StrengthIndicatorType As StrengthIndicatorTypes
        Public Property HelpStatusLabelID As String
        Public Property PrefixText As String
        Public Property StrengthStyles As String
        Public Property TextStrengthDescriptions As String

        ' The policy's values below are set on first load only, so they are kept in ViewState for postbacks.

        ' The weights of length, digits, casing and symbols, "length;numeric;casing;symbols".
        Public Property CalculationWeightings As String
            Get
                Return ViewState("CalculationWeightings")
            End Get
            Set(value As String)
                ViewState("CalculationWeightings") = value
            End Set
        End Property

        Public Property MinimumLowerCaseCharacters As Integer
            Get
                Return ViewState("MinimumLowerCaseCharacters")
            End Get
            Set(value As Integer)
                ViewState("MinimumLowerCaseCharacters") = value
            End Set
        End Property

        Public Property MinimumNumericCharacters As Integer
            Get
                Return ViewState("MinimumNumericCharacters")
            End Get
            Set(value As Integer)
                ViewState("MinimumNumericCharacters") = value
            End Set
        End Property

        Public Property MinimumSymbolCharacters As Integer
            Get
                Return ViewState("MinimumSymbolCharacters")
            End Get
            Set(value As Integer)
                ViewState("MinimumSymbolCharacters") = value
            End Set
        End Property

        Public Property MinimumUpperCaseCharacters As Integer
            Get
                Return ViewState("MinimumUpperCaseCharacters")
            End Get
            Set(value As Integer)
                ViewState("MinimumUpperCaseCharacters") = value
            End Set
        End Property

        Public Property PreferredPasswordLength As Integer
            Get
                Return ViewState("PreferredPasswordLength")
            End Get
            Set(value As Integer)
                ViewState("PreferredPasswordLength") = value
            End Set
        End Property

        Public Property RequiresUpperAndLowerCaseCharacters As Boolean
            Get
                Return ViewState("RequiresUpperAndLowerCaseCharacters")
            End Get
            Set(value As Boolean)
                ViewState("RequiresUpperAndLowerCaseCharacters") = value
            End Set
        End Property

        ' Starts the meter on the target box once the page has loaded, with the values set here.
        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            Dim settings As New Dictionary(Of String, Object) From {
                {"TargetControlID", NamingContainer.FindControl(TargetControlID).ClientID},
                {"HelpStatusLabelID", NamingContainer.FindControl(HelpStatusLabelID).ClientID},
                {"PrefixText", PrefixText},
                {"StrengthStyles", StrengthStyles},
                {"TextStrengthDescriptions", TextStrengthDescriptions},
                {"CalculationWeightings", CalculationWeightings},
                {"MinimumLowerCaseCharacters", MinimumLowerCaseCharacters},
                {"MinimumNumericCharacters", MinimumNumericCharacters},
                {"MinimumSymbolCharacters", MinimumSymbolCharacters},
                {"MinimumUpperCaseCharacters", MinimumUpperCaseCharacters},
                {"PreferredPasswordLength", PreferredPasswordLength},
                {"RequiresUpperAndLowerCaseCharacters", RequiresUpperAndLowerCaseCharacters}}
            Page.ClientScript.RegisterStartupScript(GetType(PasswordStrength), ClientID,
                Script & "passwordStrength(" & New JavaScriptSerializer().Serialize(settings) & ");", True)
        End Sub
    End Class

End Namespace
