Imports OPCSystemsInterface.ModuleOPCSystems

Partial Class OPCControlsComboBox

    Inherits System.Windows.Forms.ComboBox

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        'Remove Control references in OPC Systems Module
        If disposing Then

            If Not (components Is Nothing) Then
                components.Dispose()
            End If

            If m_InRuntime = True Then
                If IsDesignerHosted() = False Then
                    RemoveControlGUID(m_InstanceGUID)
                End If
            End If

        End If
        MyBase.Dispose(disposing)

    End Sub

    'Required by the Windows.Forms Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows.Forms Form Designer
    'It can be modified using the Windows.Forms Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

End Class
