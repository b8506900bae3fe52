Namespace Passwordstate

    Public Class PasswordStrengthPolicy

        ' The policy's row, or an empty table when there is none.
        Public Shared Function QueryPasswordStrengthPolicy(PasswordStrengthPolicyID As Integer) As DataTable
            Return Database.Query("SELECT * FROM PasswordStrengthPolicies WHERE PasswordStrengthPolicyID = @p0", PasswordStrengthPolicyID)
        End Function

    End Class

End Namespace
