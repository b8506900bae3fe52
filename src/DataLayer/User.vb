Namespace Passwordstate

    ' Passwords are stored encrypted with AES under web.config's EncryptionKey, as Base64 text of
    ' the IV followed by the cipher text. A user's history is one entry, its passwords joined by "¿".
    Public Class User

        ' The user's earlier passwords, decrypted and joined by "¿"; "" when there are none.
        Public Shared Function QueryFormsPasswordHistory(UserID As String) As String
            Dim History As DataTable = Database.Query("SELECT PasswordHistory FROM FormsPasswordHistory WHERE UserID = @p0", UserID)
            If History.Rows.Count = 0 Then Return ""
            Return Decrypt(History.Rows(0)("PasswordHistory"))
        End Function

        ' Saves the new password and its score for the session's user, and adds it to the history.
        Public Shared Sub ResetUserPassword(NewPassword As String, PreviousPasswords As String, PasswordScore As Integer)
            Dim UserID As String = HttpContext.Current.Session("UserID")
            Dim History As String = If(PreviousPasswords = "", NewPassword, PreviousPasswords & "¿" & NewPassword)
            Database.Execute("UPDATE Users SET Password = @p0, PasswordScore = @p1 WHERE UserID = @p2", Encrypt(NewPassword), PasswordScore, UserID)
            Database.Execute("INSERT OR REPLACE INTO FormsPasswordHistory (UserID, PasswordHistory) VALUES (@p0, @p1)", UserID, Encrypt(History))
        End Sub

        Private Shared Function CreateAes() As Aes
            Dim Cipher As Aes = Aes.Create()
            Cipher.Key = Convert.FromBase64String(ConfigurationManager.AppSettings("EncryptionKey"))
            Return Cipher
        End Function

        Private Shared Function Encrypt(Text As String) As String
            Using Cipher As Aes = CreateAes()
                Dim Plain() As Byte = Encoding.UTF8.GetBytes(Text)
                Return Convert.ToBase64String(Cipher.IV.Concat(Cipher.CreateEncryptor().TransformFinalBlock(Plain, 0, Plain.Length)).ToArray())
            End Using
        End Function

        Private Shared Function Decrypt(Text As String) As String
            Dim Data() As Byte = Convert.FromBase64String(Text)
            Using Cipher As Aes = CreateAes()
                Cipher.IV = Data.Take(16).ToArray()
                Return Encoding.UTF8.GetString(Cipher.CreateDecryptor().TransformFinalBlock(Data, 16, Data.Length - 16))
            End Using
        End Function

    End Class

End Namespace
