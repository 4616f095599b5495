Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Windows.Forms
Public Class OPCControlsTagMessageEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

        If (context Is Nothing) OrElse (context.Instance Is Nothing) OrElse (provider Is Nothing) Then
            Return value
        End If

        ' access the property browser's UI display service, 
        ' which will let us display a graphical UI
        Dim editorService As IWindowsFormsEditorService = _
            CType(provider.GetService(GetType(IWindowsFormsEditorService)),  _
                IWindowsFormsEditorService)

        ' make sure we got it:
        If editorService Is Nothing Then Return value

        ' create an instance of the UI editor, passing
        ' the current value of the property as a starting point
        Using dlg As New FormTagMessages()
            dlg.TagMessages = CType(value, ClassScrollingTextTag())

            ' display our dialog
            Dim newValue As Object
            If editorService.ShowDialog(dlg) = DialogResult.OK Then
                newValue = dlg.TagMessages
            Else
                Return value
            End If

            Return newValue
        End Using
    End Function

End Class
