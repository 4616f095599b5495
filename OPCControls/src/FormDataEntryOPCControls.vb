''' <summary>
''' Numeric keypad for touch screens. Enter and Cancel close the dialog through the DialogResult
''' values set in the designer, and the caller reads TextBoxValue afterwards. Callers hide
''' ButtonPeriod for integer and discrete entry, and check the entered text themselves.
''' </summary>
Public Class FormDataEntryOPCControls

    ''' <summary>
    ''' The digit, period and minus keys append their own caption, always at the end of the text.
    ''' </summary>
    Private Sub ButtonKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button0.Click, Button1.Click, Button2.Click, Button3.Click, Button4.Click, Button5.Click, Button6.Click, Button7.Click, Button8.Click, Button9.Click, ButtonPeriod.Click, ButtonMinus.Click
        TextBoxValue.Text &= CType(sender, Button).Text
    End Sub

    Private Sub ButtonBackspace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBackspace.Click
        If TextBoxValue.Text.Length > 0 Then
            TextBoxValue.Text = TextBoxValue.Text.Remove(TextBoxValue.Text.Length - 1, 1)
        End If
    End Sub

    Private Sub ButtonClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClear.Click
        TextBoxValue.Text = ""
    End Sub

End Class
