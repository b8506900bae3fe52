Namespace Passwordstate

    Public Class Password

        ' A score from 0 to 100. CalculationWeightings is "length;numeric;casing;symbols", four weights
        ' that add up to 100. Each part earns its weight in proportion to how far the password reaches
        ' its target, at most in full; a target of 0 is reached by any password. Casing is half lower
        ' case and half upper case, and earns nothing without both cases when RequiresUpperAndLowerCase
        ' is set. The sum is rounded down. The strength meter in the browser scores by the same rule.
        Public Shared Function getPasswordStrength(Password As String, CalculationWeightings As String, PreferredPasswordLength As Integer, MinimumLowerCaseCharacters As Integer, MinimumNumericCharacters As Integer, MinimumSymbolCharacters As Integer, MinimumUpperCaseCharacters As Integer, RequiresUpperAndLowerCase As Boolean) As Integer
            Dim Weightings() As Double = CalculationWeightings.Split(";"c).Select(Function(Weight) CDbl(Weight)).ToArray()
            Dim LowerCase As Integer = Password.Count(Function(c) c >= "a"c AndAlso c <= "z"c)
            Dim UpperCase As Integer = Password.Count(Function(c) c >= "A"c AndAlso c <= "Z"c)
            Dim Numeric As Integer = Password.Count(Function(c) c >= "0"c AndAlso c <= "9"c)
            Dim Symbols As Integer = Password.Length - LowerCase - UpperCase - Numeric

            Dim Casing As Double = 0
            If Not RequiresUpperAndLowerCase OrElse (LowerCase > 0 AndAlso UpperCase > 0) Then
                Casing = Part(Weightings(2) / 2, LowerCase, MinimumLowerCaseCharacters) + Part(Weightings(2) / 2, UpperCase, MinimumUpperCaseCharacters)
            End If

            Return Math.Floor(Part(Weightings(0), Password.Length, PreferredPasswordLength) + Part(Weightings(1), Numeric, MinimumNumericCharacters) +
                Casing + Part(Weightings(3), Symbols, MinimumSymbolCharacters) + 0.000000001)
        End Function

        Private Shared Function Part(Weight As Double, Count As Integer, Target As Integer) As Double
            If Target <= 0 Then Return Weight
            Return Weight * Math.Min(Count, Target) / Target
        End Function

    End Class

End Namespace
