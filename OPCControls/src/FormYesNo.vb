''' <summary>
''' Asks whether to go ahead, without showing a value. ButtonYes returns DialogResult OK, which the
''' caller takes as Yes; ButtonNo returns Cancel.
''' </summary>
Public Class FormYesNo

End Class
