''' <summary>
''' Log-in dialog. On DialogResult OK the caller reads UsernameTextBox and PasswordTextBox and
''' rejects an empty user name itself.
''' </summary>
Public Class LoginFormUser

End Class
