<Collection("service")>
Public Class LoginTests
    ' With a control bound to the service, LogIn answers "Success" for a listed user and
    ' an error for a wrong password, LogOff clears the user, and ShowUserLogIn logs in through
    ' its dialog.
    <Fact>
    Public Sub LogInLogOffAndLogInDialog()
        Dim login As New OPCControlsLogin
        Dim level As New OPCControlsLabel With {.TextOPCSystems_Tag = "Tank.Level.Value"}
        Using f = ShowForm(level)
            Assert.True(WaitUntil(Function() IsNumeric(level.Text)), level.Text)
            Try
                Assert.Equal("Success", login.LogIn("operator", "secret"))
                Assert.Equal("operator", login.CurrentUser())
                Assert.Contains("User or password not found", login.LogIn("operator", "wrong"))
                login.LogOff()
                Assert.Equal("", login.CurrentUser())
                WhenShown(Of LoginFormUser)(Sub(d)
                                                d.UsernameTextBox.Text = "admin"
                                                d.PasswordTextBox.Text = "admin123"
                                                d.ButtonOK.PerformClick()
                                            End Sub)
                login.ShowUserLogIn()
                Assert.Equal("admin", login.CurrentUser())
            Finally
                login.LogOff()
            End Try
        End Using
    End Sub
End Class
