<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDataEntryOPCControls
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBoxValue = New System.Windows.Forms.TextBox
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.ButtonBackspace = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.ButtonClear = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonMinus = New System.Windows.Forms.Button
        Me.Button0 = New System.Windows.Forms.Button
        Me.ButtonPeriod = New System.Windows.Forms.Button
        Me.ButtonEnter = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TextBoxValue
        '
        Me.TextBoxValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxValue.Location = New System.Drawing.Point(12, 12)
        Me.TextBoxValue.Name = "TextBoxValue"
        Me.TextBoxValue.Size = New System.Drawing.Size(338, 31)
        Me.TextBoxValue.TabIndex = 0
        Me.TextBoxValue.TabStop = False
        Me.TextBoxValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(12, 57)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(80, 60)
        Me.Button7.TabIndex = 1
        Me.Button7.Text = "7"
        Me.Button7.UseCompatibleTextRendering = True
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(98, 57)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(80, 60)
        Me.Button8.TabIndex = 2
        Me.Button8.Text = "8"
        Me.Button8.UseCompatibleTextRendering = True
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(184, 57)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(80, 60)
        Me.Button9.TabIndex = 3
        Me.Button9.Text = "9"
        Me.Button9.UseCompatibleTextRendering = True
        Me.Button9.UseVisualStyleBackColor = True
        '
        'ButtonBackspace
        '
        Me.ButtonBackspace.Location = New System.Drawing.Point(270, 57)
        Me.ButtonBackspace.Name = "ButtonBackspace"
        Me.ButtonBackspace.Size = New System.Drawing.Size(80, 60)
        Me.ButtonBackspace.TabIndex = 4
        Me.ButtonBackspace.Text = "Back"
        Me.ButtonBackspace.UseCompatibleTextRendering = True
        Me.ButtonBackspace.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(12, 123)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(80, 60)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "4"
        Me.Button4.UseCompatibleTextRendering = True
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(98, 123)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(80, 60)
        Me.Button5.TabIndex = 6
        Me.Button5.Text = "5"
        Me.Button5.UseCompatibleTextRendering = True
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(184, 123)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(80, 60)
        Me.Button6.TabIndex = 7
        Me.Button6.Text = "6"
        Me.Button6.UseCompatibleTextRendering = True
        Me.Button6.UseVisualStyleBackColor = True
        '
        'ButtonClear
        '
        Me.ButtonClear.Location = New System.Drawing.Point(270, 123)
        Me.ButtonClear.Name = "ButtonClear"
        Me.ButtonClear.Size = New System.Drawing.Size(80, 60)
        Me.ButtonClear.TabIndex = 8
        Me.ButtonClear.Text = "Clear"
        Me.ButtonClear.UseCompatibleTextRendering = True
        Me.ButtonClear.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 189)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 60)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "1"
        Me.Button1.UseCompatibleTextRendering = True
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(98, 189)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 60)
        Me.Button2.TabIndex = 10
        Me.Button2.Text = "2"
        Me.Button2.UseCompatibleTextRendering = True
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(184, 189)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 60)
        Me.Button3.TabIndex = 11
        Me.Button3.Text = "3"
        Me.Button3.UseCompatibleTextRendering = True
        Me.Button3.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(270, 189)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 60)
        Me.ButtonCancel.TabIndex = 12
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseCompatibleTextRendering = True
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonMinus
        '
        Me.ButtonMinus.Location = New System.Drawing.Point(12, 255)
        Me.ButtonMinus.Name = "ButtonMinus"
        Me.ButtonMinus.Size = New System.Drawing.Size(80, 60)
        Me.ButtonMinus.TabIndex = 13
        Me.ButtonMinus.Text = "-"
        Me.ButtonMinus.UseCompatibleTextRendering = True
        Me.ButtonMinus.UseVisualStyleBackColor = True
        '
        'Button0
        '
        Me.Button0.Location = New System.Drawing.Point(98, 255)
        Me.Button0.Name = "Button0"
        Me.Button0.Size = New System.Drawing.Size(80, 60)
        Me.Button0.TabIndex = 14
        Me.Button0.Text = "0"
        Me.Button0.UseCompatibleTextRendering = True
        Me.Button0.UseVisualStyleBackColor = True
        '
        'ButtonPeriod
        '
        Me.ButtonPeriod.Location = New System.Drawing.Point(184, 255)
        Me.ButtonPeriod.Name = "ButtonPeriod"
        Me.ButtonPeriod.Size = New System.Drawing.Size(80, 60)
        Me.ButtonPeriod.TabIndex = 15
        Me.ButtonPeriod.Text = "."
        Me.ButtonPeriod.UseCompatibleTextRendering = True
        Me.ButtonPeriod.UseVisualStyleBackColor = True
        '
        'ButtonEnter
        '
        Me.ButtonEnter.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonEnter.Location = New System.Drawing.Point(270, 255)
        Me.ButtonEnter.Name = "ButtonEnter"
        Me.ButtonEnter.Size = New System.Drawing.Size(80, 60)
        Me.ButtonEnter.TabIndex = 16
        Me.ButtonEnter.Text = "Enter"
        Me.ButtonEnter.UseCompatibleTextRendering = True
        Me.ButtonEnter.UseVisualStyleBackColor = True
        '
        'FormDataEntryOPCControls
        '
        Me.AcceptButton = Me.ButtonEnter
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(362, 327)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonEnter)
        Me.Controls.Add(Me.ButtonPeriod)
        Me.Controls.Add(Me.Button0)
        Me.Controls.Add(Me.ButtonMinus)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ButtonClear)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.ButtonBackspace)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.TextBoxValue)
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FormDataEntryOPCControls"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Enter Value"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBoxValue As System.Windows.Forms.TextBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents ButtonBackspace As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents ButtonClear As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonMinus As System.Windows.Forms.Button
    Friend WithEvents Button0 As System.Windows.Forms.Button
    Friend WithEvents ButtonPeriod As System.Windows.Forms.Button
    Friend WithEvents ButtonEnter As System.Windows.Forms.Button
End Class
