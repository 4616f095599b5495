Partial Public Class OPCControlsHScrollBar
    Inherits System.Windows.Forms.HScrollBar

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If

            'Remove Reference from Control Collection
            If m_InRuntime Then
                If Not IsDesignerHosted() Then
                    RemoveControlGUID(m_InstanceGUID)
                End If
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'These are the members-variables for the components
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

End Class
