''' <summary>
''' The caller puts the change about to be written in TextBoxChangeValue, which the operator cannot
''' edit. ButtonOK returns DialogResult OK and the caller writes; ButtonCancel writes nothing.
''' </summary>
Public Class FormConfirm

End Class
