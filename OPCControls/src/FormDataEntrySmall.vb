''' <summary>
''' The smaller layout of the FormDataEntryOPCControls keypad: its keys, members and handlers,
''' only placed and sized anew.
''' </summary>
Public Class FormDataEntrySmall

End Class
