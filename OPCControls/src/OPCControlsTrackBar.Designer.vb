Imports OPCSystemsInterface
Imports OPCSystemsInterface.ModuleOPCSystems

Partial Class OPCControlsTrackBar
    Inherits System.Windows.Forms.TrackBar

    'Control overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If m_InRuntime Then
                If Not IsDesignerHosted() Then
                    RemoveControlGUID(m_InstanceGUID)
                End If
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

End Class
