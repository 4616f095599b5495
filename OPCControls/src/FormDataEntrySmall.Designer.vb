<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDataEntrySmall
    Inherits FormDataEntryOPCControls

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        'TextBoxValue
        Me.TextBoxValue.Location = New System.Drawing.Point(8, 8)
        Me.TextBoxValue.Size = New System.Drawing.Size(252, 26)
        'Button7
        Me.Button7.Location = New System.Drawing.Point(8, 40)
        Me.Button7.Size = New System.Drawing.Size(60, 44)
        'Button8
        Me.Button8.Location = New System.Drawing.Point(72, 40)
        Me.Button8.Size = New System.Drawing.Size(60, 44)
        'Button9
        Me.Button9.Location = New System.Drawing.Point(136, 40)
        Me.Button9.Size = New System.Drawing.Size(60, 44)
        'ButtonBackspace
        Me.ButtonBackspace.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonBackspace.Location = New System.Drawing.Point(200, 40)
        Me.ButtonBackspace.Size = New System.Drawing.Size(60, 44)
        'Button4
        Me.Button4.Location = New System.Drawing.Point(8, 88)
        Me.Button4.Size = New System.Drawing.Size(60, 44)
        'Button5
        Me.Button5.Location = New System.Drawing.Point(72, 88)
        Me.Button5.Size = New System.Drawing.Size(60, 44)
        'Button6
        Me.Button6.Location = New System.Drawing.Point(136, 88)
        Me.Button6.Size = New System.Drawing.Size(60, 44)
        'ButtonClear
        Me.ButtonClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonClear.Location = New System.Drawing.Point(200, 88)
        Me.ButtonClear.Size = New System.Drawing.Size(60, 44)
        'Button1
        Me.Button1.Location = New System.Drawing.Point(8, 136)
        Me.Button1.Size = New System.Drawing.Size(60, 44)
        'Button2
        Me.Button2.Location = New System.Drawing.Point(72, 136)
        Me.Button2.Size = New System.Drawing.Size(60, 44)
        'Button3
        Me.Button3.Location = New System.Drawing.Point(136, 136)
        Me.Button3.Size = New System.Drawing.Size(60, 44)
        'ButtonCancel
        Me.ButtonCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCancel.Location = New System.Drawing.Point(200, 136)
        Me.ButtonCancel.Size = New System.Drawing.Size(60, 44)
        'ButtonMinus
        Me.ButtonMinus.Location = New System.Drawing.Point(8, 184)
        Me.ButtonMinus.Size = New System.Drawing.Size(60, 44)
        'Button0
        Me.Button0.Location = New System.Drawing.Point(72, 184)
        Me.Button0.Size = New System.Drawing.Size(60, 44)
        'ButtonPeriod
        Me.ButtonPeriod.Location = New System.Drawing.Point(136, 184)
        Me.ButtonPeriod.Size = New System.Drawing.Size(60, 44)
        'ButtonEnter
        Me.ButtonEnter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonEnter.Location = New System.Drawing.Point(200, 184)
        Me.ButtonEnter.Size = New System.Drawing.Size(60, 44)
        'FormDataEntrySmall
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.ClientSize = New System.Drawing.Size(268, 236)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FormDataEntrySmall"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
