Partial Class OPCControlsListBox
    Inherits System.Windows.Forms.ListBox

    'Control overrides Dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing = True Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If

            'Make sure the control is not called to update once it is disposed.
            If m_InRuntime = True AndAlso IsDesignerHosted() = False Then
                ModuleOPCSystems.RemoveControlGUID(m_InstanceGUID)
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Designer requires the following procedure
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

End Class
