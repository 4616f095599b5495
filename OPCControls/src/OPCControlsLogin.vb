' Keeps the current user name and an encrypted form of the password, and exposes them as methods
' on a designer-hostable component. LogIn stores both values and calls RefreshAllClients only when
' either differs from what was stored. It then returns the string from CheckForValidUser.
' ShowUserLogIn collects the two values from a dialog and passes them to LogIn. LogOff clears both
' values and refreshes only if something had been set. SetUserName changes the name alone, with no
' refresh or check.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Public Class OPCControlsLogin
    Inherits System.ComponentModel.Component

#Region "Windows Form Designer generated code "
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        Me.New()
        Container.Add(Me)
    End Sub
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub
    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub
#End Region

    <Description("The SetUserName method sets the user name for operator events for alarm logging with no security needed." & Chr(13) & "If the LogIn method is used the user name will be set to that user name instead.")> _
    Sub SetUserName(ByVal UserName As String)
        ' Only the name changes here, so any encrypted password stored by an earlier LogIn is
        ' kept.
        CurrentUserName = UserName
    End Sub

    <Description("The LogIn method sets the current user name and password for security and operator events for alarm logging.")> _
   Function LogIn(ByVal UserName As String, ByVal Password As String) As String
        Dim EncryptedPassword As String
        Dim Changed As Boolean = False

        ' The name is compared before it is overwritten, so Changed shows whether it differs from
        ' the previous one; logging in again as the same user with the same password causes no
        ' refresh.
        If Not CurrentUserName = UserName Then
            Changed = True
        End If
        CurrentUserName = UserName

        ' The blank name has already been stored, so LogOff sees no name change and refreshes only
        ' if a password was stored.
        If UserName = "" Then
            LogOff()
            Return "UserName is blank"
        End If

        ' Only the encrypted form is kept and compared, so the plain password is never stored.
        Dim SC As New ClassSecEncrypt("ENCRYPTION_KEY_PLACEHOLDER")
        EncryptedPassword = SC.EncryptData(Password)
        If Not EncryptedPassword = CurrentEncryptedPassword Then
            Changed = True
        End If
        CurrentEncryptedPassword = EncryptedPassword

        ' The refresh happens before validation, so clients are refreshed even when
        ' CheckForValidUser then reports a failure.
        If Changed Then
            RefreshAllClients()
        End If
        Return CheckForValidUser()
    End Function

    <Description("The ShowUserLogIn method displays a Log In dialog for security access log in")> _
    Sub ShowUserLogIn()
        Dim Results As String

        Using LoginDialog As New LoginFormUser
            If LoginDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' A blank name is rejected here with its own message, so the dialog never reaches
                ' LogIn's blank-name path, which logs off.
                If LoginDialog.UsernameTextBox.Text = "" Then
                    MessageBox.Show("Invalid User Name", "Cannot Log In", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                Results = LogIn(LoginDialog.UsernameTextBox.Text, LoginDialog.PasswordTextBox.Text)
                ' Any result other than "Success" is shown to the user exactly as LogIn returned
                ' it.
                If Not Results = "Success" Then
                    MessageBox.Show(Results, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        End Using
    End Sub

    <Description("The CurrentUser function returns the current user that is logged in to the application.")> _
    Function CurrentUser() As String
        ' This reads the module-level value directly, so it reflects SetUserName, LogIn and LogOff
        ' alike.
        Return ModuleOPCSystems.CurrentUserName
    End Function

    <Description("The LogOff method clears the current security user.")> _
    Sub LogOff()
        ' A refresh is wanted only if at least one value was non-empty, so a second LogOff in a
        ' row does not refresh again.
        Dim Changed As Boolean = False
        If Not CurrentUserName = "" Then
            Changed = True
        End If
        If Not CurrentEncryptedPassword = "" Then
            Changed = True
        End If

        CurrentUserName = ""
        CurrentEncryptedPassword = ""

        If Changed Then
            RefreshAllClients()
        End If
    End Sub

End Class
