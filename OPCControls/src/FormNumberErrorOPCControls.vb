''' <summary>
''' Tells the operator that the value entered on a keypad or keyboard is not valid for the tag.
''' ButtonOK closes it, and nothing is written.
''' </summary>
Public Class FormNumberErrorOPCControls

End Class
