<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormKeyboardMedium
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormKeyboardMedium))
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonClear = New System.Windows.Forms.Button
        Me.ButtonSpace = New System.Windows.Forms.Button
        Me.ButtonShiftRight = New System.Windows.Forms.Button
        Me.ButtonQuestionMark = New System.Windows.Forms.Button
        Me.ButtonGreaterThan = New System.Windows.Forms.Button
        Me.ButtonLessThan = New System.Windows.Forms.Button
        Me.ButtonM = New System.Windows.Forms.Button
        Me.ButtonN = New System.Windows.Forms.Button
        Me.ButtonB = New System.Windows.Forms.Button
        Me.ButtonV = New System.Windows.Forms.Button
        Me.ButtonC = New System.Windows.Forms.Button
        Me.ButtonX = New System.Windows.Forms.Button
        Me.ButtonZ = New System.Windows.Forms.Button
        Me.ButtonShiftLeft = New System.Windows.Forms.Button
        Me.ButtonEnter = New System.Windows.Forms.Button
        Me.ButtonQuote = New System.Windows.Forms.Button
        Me.ButtonSemiColon = New System.Windows.Forms.Button
        Me.ButtonL = New System.Windows.Forms.Button
        Me.ButtonK = New System.Windows.Forms.Button
        Me.ButtonJ = New System.Windows.Forms.Button
        Me.ButtonH = New System.Windows.Forms.Button
        Me.ButtonG = New System.Windows.Forms.Button
        Me.ButtonF = New System.Windows.Forms.Button
        Me.ButtonD = New System.Windows.Forms.Button
        Me.ButtonS = New System.Windows.Forms.Button
        Me.ButtonA = New System.Windows.Forms.Button
        Me.ButtonCapLocks = New System.Windows.Forms.Button
        Me.ButtonBackslash = New System.Windows.Forms.Button
        Me.ButtonRightBracket = New System.Windows.Forms.Button
        Me.ButtonLeftBracket = New System.Windows.Forms.Button
        Me.ButtonP = New System.Windows.Forms.Button
        Me.ButtonO = New System.Windows.Forms.Button
        Me.ButtonI = New System.Windows.Forms.Button
        Me.ButtonU = New System.Windows.Forms.Button
        Me.ButtonY = New System.Windows.Forms.Button
        Me.ButtonT = New System.Windows.Forms.Button
        Me.ButtonR = New System.Windows.Forms.Button
        Me.ButtonE = New System.Windows.Forms.Button
        Me.ButtonW = New System.Windows.Forms.Button
        Me.ButtonTab = New System.Windows.Forms.Button
        Me.ButtonQ = New System.Windows.Forms.Button
        Me.ButtonBackspace = New System.Windows.Forms.Button
        Me.ButtonPlus = New System.Windows.Forms.Button
        Me.ButtonMinus = New System.Windows.Forms.Button
        Me.Button0 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBoxValue = New System.Windows.Forms.TextBox
        Me.ButtonTilda = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(668, 273)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(112, 50)
        Me.ButtonCancel.TabIndex = 127
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseCompatibleTextRendering = True
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonClear
        '
        Me.ButtonClear.Location = New System.Drawing.Point(6, 273)
        Me.ButtonClear.Name = "ButtonClear"
        Me.ButtonClear.Size = New System.Drawing.Size(112, 50)
        Me.ButtonClear.TabIndex = 126
        Me.ButtonClear.Text = "Clear"
        Me.ButtonClear.UseCompatibleTextRendering = True
        Me.ButtonClear.UseVisualStyleBackColor = True
        '
        'ButtonSpace
        '
        Me.ButtonSpace.Location = New System.Drawing.Point(124, 273)
        Me.ButtonSpace.Name = "ButtonSpace"
        Me.ButtonSpace.Size = New System.Drawing.Size(538, 50)
        Me.ButtonSpace.TabIndex = 125
        Me.ButtonSpace.Text = " "
        Me.ButtonSpace.UseCompatibleTextRendering = True
        Me.ButtonSpace.UseVisualStyleBackColor = True
        '
        'ButtonShiftRight
        '
        Me.ButtonShiftRight.Location = New System.Drawing.Point(644, 217)
        Me.ButtonShiftRight.Name = "ButtonShiftRight"
        Me.ButtonShiftRight.Size = New System.Drawing.Size(136, 50)
        Me.ButtonShiftRight.TabIndex = 124
        Me.ButtonShiftRight.Text = "Shift"
        Me.ButtonShiftRight.UseCompatibleTextRendering = True
        Me.ButtonShiftRight.UseVisualStyleBackColor = True
        '
        'ButtonQuestionMark
        '
        Me.ButtonQuestionMark.Location = New System.Drawing.Point(592, 217)
        Me.ButtonQuestionMark.Name = "ButtonQuestionMark"
        Me.ButtonQuestionMark.Size = New System.Drawing.Size(46, 50)
        Me.ButtonQuestionMark.TabIndex = 123
        Me.ButtonQuestionMark.Text = "?" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "/"
        Me.ButtonQuestionMark.UseCompatibleTextRendering = True
        Me.ButtonQuestionMark.UseVisualStyleBackColor = True
        '
        'ButtonGreaterThan
        '
        Me.ButtonGreaterThan.Location = New System.Drawing.Point(540, 217)
        Me.ButtonGreaterThan.Name = "ButtonGreaterThan"
        Me.ButtonGreaterThan.Size = New System.Drawing.Size(46, 50)
        Me.ButtonGreaterThan.TabIndex = 122
        Me.ButtonGreaterThan.Text = ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "."
        Me.ButtonGreaterThan.UseCompatibleTextRendering = True
        Me.ButtonGreaterThan.UseVisualStyleBackColor = True
        '
        'ButtonLessThan
        '
        Me.ButtonLessThan.Location = New System.Drawing.Point(488, 217)
        Me.ButtonLessThan.Name = "ButtonLessThan"
        Me.ButtonLessThan.Size = New System.Drawing.Size(46, 50)
        Me.ButtonLessThan.TabIndex = 121
        Me.ButtonLessThan.Text = "<" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & ","
        Me.ButtonLessThan.UseCompatibleTextRendering = True
        Me.ButtonLessThan.UseVisualStyleBackColor = True
        '
        'ButtonM
        '
        Me.ButtonM.Location = New System.Drawing.Point(436, 217)
        Me.ButtonM.Name = "ButtonM"
        Me.ButtonM.Size = New System.Drawing.Size(46, 50)
        Me.ButtonM.TabIndex = 120
        Me.ButtonM.Text = "M"
        Me.ButtonM.UseCompatibleTextRendering = True
        Me.ButtonM.UseVisualStyleBackColor = True
        '
        'ButtonN
        '
        Me.ButtonN.Location = New System.Drawing.Point(384, 217)
        Me.ButtonN.Name = "ButtonN"
        Me.ButtonN.Size = New System.Drawing.Size(46, 50)
        Me.ButtonN.TabIndex = 119
        Me.ButtonN.Text = "N"
        Me.ButtonN.UseCompatibleTextRendering = True
        Me.ButtonN.UseVisualStyleBackColor = True
        '
        'ButtonB
        '
        Me.ButtonB.Location = New System.Drawing.Point(332, 217)
        Me.ButtonB.Name = "ButtonB"
        Me.ButtonB.Size = New System.Drawing.Size(46, 50)
        Me.ButtonB.TabIndex = 118
        Me.ButtonB.Text = "B"
        Me.ButtonB.UseCompatibleTextRendering = True
        Me.ButtonB.UseVisualStyleBackColor = True
        '
        'ButtonV
        '
        Me.ButtonV.Location = New System.Drawing.Point(280, 217)
        Me.ButtonV.Name = "ButtonV"
        Me.ButtonV.Size = New System.Drawing.Size(46, 50)
        Me.ButtonV.TabIndex = 117
        Me.ButtonV.Text = "V"
        Me.ButtonV.UseCompatibleTextRendering = True
        Me.ButtonV.UseVisualStyleBackColor = True
        '
        'ButtonC
        '
        Me.ButtonC.Location = New System.Drawing.Point(228, 217)
        Me.ButtonC.Name = "ButtonC"
        Me.ButtonC.Size = New System.Drawing.Size(46, 50)
        Me.ButtonC.TabIndex = 116
        Me.ButtonC.Text = "C"
        Me.ButtonC.UseCompatibleTextRendering = True
        Me.ButtonC.UseVisualStyleBackColor = True
        '
        'ButtonX
        '
        Me.ButtonX.Location = New System.Drawing.Point(176, 217)
        Me.ButtonX.Name = "ButtonX"
        Me.ButtonX.Size = New System.Drawing.Size(46, 50)
        Me.ButtonX.TabIndex = 115
        Me.ButtonX.Text = "X"
        Me.ButtonX.UseCompatibleTextRendering = True
        Me.ButtonX.UseVisualStyleBackColor = True
        '
        'ButtonZ
        '
        Me.ButtonZ.Location = New System.Drawing.Point(124, 217)
        Me.ButtonZ.Name = "ButtonZ"
        Me.ButtonZ.Size = New System.Drawing.Size(46, 50)
        Me.ButtonZ.TabIndex = 114
        Me.ButtonZ.Text = "Z"
        Me.ButtonZ.UseCompatibleTextRendering = True
        Me.ButtonZ.UseVisualStyleBackColor = True
        '
        'ButtonShiftLeft
        '
        Me.ButtonShiftLeft.Location = New System.Drawing.Point(6, 217)
        Me.ButtonShiftLeft.Name = "ButtonShiftLeft"
        Me.ButtonShiftLeft.Size = New System.Drawing.Size(112, 50)
        Me.ButtonShiftLeft.TabIndex = 113
        Me.ButtonShiftLeft.Text = "Shift"
        Me.ButtonShiftLeft.UseCompatibleTextRendering = True
        Me.ButtonShiftLeft.UseVisualStyleBackColor = True
        '
        'ButtonEnter
        '
        Me.ButtonEnter.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonEnter.Location = New System.Drawing.Point(657, 161)
        Me.ButtonEnter.Name = "ButtonEnter"
        Me.ButtonEnter.Size = New System.Drawing.Size(123, 50)
        Me.ButtonEnter.TabIndex = 112
        Me.ButtonEnter.Text = "Enter"
        Me.ButtonEnter.UseCompatibleTextRendering = True
        Me.ButtonEnter.UseVisualStyleBackColor = True
        '
        'ButtonQuote
        '
        Me.ButtonQuote.Location = New System.Drawing.Point(605, 161)
        Me.ButtonQuote.Name = "ButtonQuote"
        Me.ButtonQuote.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ButtonQuote.Size = New System.Drawing.Size(46, 50)
        Me.ButtonQuote.TabIndex = 111
        Me.ButtonQuote.Text = """" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "'"
        Me.ButtonQuote.UseCompatibleTextRendering = True
        Me.ButtonQuote.UseVisualStyleBackColor = True
        '
        'ButtonSemiColon
        '
        Me.ButtonSemiColon.Location = New System.Drawing.Point(553, 161)
        Me.ButtonSemiColon.Name = "ButtonSemiColon"
        Me.ButtonSemiColon.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ButtonSemiColon.Size = New System.Drawing.Size(46, 50)
        Me.ButtonSemiColon.TabIndex = 110
        Me.ButtonSemiColon.Text = ":" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & ";"
        Me.ButtonSemiColon.UseCompatibleTextRendering = True
        Me.ButtonSemiColon.UseVisualStyleBackColor = True
        '
        'ButtonL
        '
        Me.ButtonL.Location = New System.Drawing.Point(501, 161)
        Me.ButtonL.Name = "ButtonL"
        Me.ButtonL.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ButtonL.Size = New System.Drawing.Size(46, 50)
        Me.ButtonL.TabIndex = 109
        Me.ButtonL.Text = "L"
        Me.ButtonL.UseCompatibleTextRendering = True
        Me.ButtonL.UseVisualStyleBackColor = True
        '
        'ButtonK
        '
        Me.ButtonK.Location = New System.Drawing.Point(449, 161)
        Me.ButtonK.Name = "ButtonK"
        Me.ButtonK.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ButtonK.Size = New System.Drawing.Size(46, 50)
        Me.ButtonK.TabIndex = 108
        Me.ButtonK.Text = "K"
        Me.ButtonK.UseCompatibleTextRendering = True
        Me.ButtonK.UseVisualStyleBackColor = True
        '
        'ButtonJ
        '
        Me.ButtonJ.Location = New System.Drawing.Point(397, 161)
        Me.ButtonJ.Name = "ButtonJ"
        Me.ButtonJ.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ButtonJ.Size = New System.Drawing.Size(46, 50)
        Me.ButtonJ.TabIndex = 107
        Me.ButtonJ.Text = "J"
        Me.ButtonJ.UseCompatibleTextRendering = True
        Me.ButtonJ.UseVisualStyleBackColor = True
        '
        'ButtonH
        '
        Me.ButtonH.Location = New System.Drawing.Point(345, 161)
        Me.ButtonH.Name = "ButtonH"
        Me.ButtonH.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ButtonH.Size = New System.Drawing.Size(46, 50)
        Me.ButtonH.TabIndex = 106
        Me.ButtonH.Text = "H"
        Me.ButtonH.UseCompatibleTextRendering = True
        Me.ButtonH.UseVisualStyleBackColor = True
        '
        'ButtonG
        '
        Me.ButtonG.Location = New System.Drawing.Point(293, 161)
        Me.ButtonG.Name = "ButtonG"
        Me.ButtonG.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ButtonG.Size = New System.Drawing.Size(46, 50)
        Me.ButtonG.TabIndex = 105
        Me.ButtonG.Text = "G"
        Me.ButtonG.UseCompatibleTextRendering = True
        Me.ButtonG.UseVisualStyleBackColor = True
        '
        'ButtonF
        '
        Me.ButtonF.Location = New System.Drawing.Point(241, 161)
        Me.ButtonF.Name = "ButtonF"
        Me.ButtonF.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ButtonF.Size = New System.Drawing.Size(46, 50)
        Me.ButtonF.TabIndex = 104
        Me.ButtonF.Text = "F"
        Me.ButtonF.UseCompatibleTextRendering = True
        Me.ButtonF.UseVisualStyleBackColor = True
        '
        'ButtonD
        '
        Me.ButtonD.Location = New System.Drawing.Point(189, 161)
        Me.ButtonD.Name = "ButtonD"
        Me.ButtonD.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ButtonD.Size = New System.Drawing.Size(46, 50)
        Me.ButtonD.TabIndex = 103
        Me.ButtonD.Text = "D"
        Me.ButtonD.UseCompatibleTextRendering = True
        Me.ButtonD.UseVisualStyleBackColor = True
        '
        'ButtonS
        '
        Me.ButtonS.Location = New System.Drawing.Point(137, 161)
        Me.ButtonS.Name = "ButtonS"
        Me.ButtonS.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ButtonS.Size = New System.Drawing.Size(46, 50)
        Me.ButtonS.TabIndex = 102
        Me.ButtonS.Text = "S"
        Me.ButtonS.UseCompatibleTextRendering = True
        Me.ButtonS.UseVisualStyleBackColor = True
        '
        'ButtonA
        '
        Me.ButtonA.Location = New System.Drawing.Point(85, 161)
        Me.ButtonA.Name = "ButtonA"
        Me.ButtonA.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ButtonA.Size = New System.Drawing.Size(46, 50)
        Me.ButtonA.TabIndex = 101
        Me.ButtonA.Text = "A"
        Me.ButtonA.UseCompatibleTextRendering = True
        Me.ButtonA.UseVisualStyleBackColor = True
        '
        'ButtonCapLocks
        '
        Me.ButtonCapLocks.BackColor = System.Drawing.Color.Lime
        Me.ButtonCapLocks.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCapLocks.Location = New System.Drawing.Point(6, 161)
        Me.ButtonCapLocks.Name = "ButtonCapLocks"
        Me.ButtonCapLocks.Size = New System.Drawing.Size(73, 50)
        Me.ButtonCapLocks.TabIndex = 100
        Me.ButtonCapLocks.Text = "Caps" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Lock"
        Me.ButtonCapLocks.UseCompatibleTextRendering = True
        Me.ButtonCapLocks.UseVisualStyleBackColor = False
        '
        'ButtonBackslash
        '
        Me.ButtonBackslash.Location = New System.Drawing.Point(696, 105)
        Me.ButtonBackslash.Name = "ButtonBackslash"
        Me.ButtonBackslash.Size = New System.Drawing.Size(84, 50)
        Me.ButtonBackslash.TabIndex = 99
        Me.ButtonBackslash.Text = "|" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\"
        Me.ButtonBackslash.UseCompatibleTextRendering = True
        Me.ButtonBackslash.UseVisualStyleBackColor = True
        '
        'ButtonRightBracket
        '
        Me.ButtonRightBracket.Location = New System.Drawing.Point(644, 105)
        Me.ButtonRightBracket.Name = "ButtonRightBracket"
        Me.ButtonRightBracket.Size = New System.Drawing.Size(46, 50)
        Me.ButtonRightBracket.TabIndex = 98
        Me.ButtonRightBracket.Text = "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "]"
        Me.ButtonRightBracket.UseCompatibleTextRendering = True
        Me.ButtonRightBracket.UseVisualStyleBackColor = True
        '
        'ButtonLeftBracket
        '
        Me.ButtonLeftBracket.Location = New System.Drawing.Point(592, 105)
        Me.ButtonLeftBracket.Name = "ButtonLeftBracket"
        Me.ButtonLeftBracket.Size = New System.Drawing.Size(46, 50)
        Me.ButtonLeftBracket.TabIndex = 97
        Me.ButtonLeftBracket.Text = "{" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "["
        Me.ButtonLeftBracket.UseCompatibleTextRendering = True
        Me.ButtonLeftBracket.UseVisualStyleBackColor = True
        '
        'ButtonP
        '
        Me.ButtonP.Location = New System.Drawing.Point(540, 105)
        Me.ButtonP.Name = "ButtonP"
        Me.ButtonP.Size = New System.Drawing.Size(46, 50)
        Me.ButtonP.TabIndex = 96
        Me.ButtonP.Text = "P"
        Me.ButtonP.UseCompatibleTextRendering = True
        Me.ButtonP.UseVisualStyleBackColor = True
        '
        'ButtonO
        '
        Me.ButtonO.Location = New System.Drawing.Point(488, 105)
        Me.ButtonO.Name = "ButtonO"
        Me.ButtonO.Size = New System.Drawing.Size(46, 50)
        Me.ButtonO.TabIndex = 95
        Me.ButtonO.Text = "O"
        Me.ButtonO.UseCompatibleTextRendering = True
        Me.ButtonO.UseVisualStyleBackColor = True
        '
        'ButtonI
        '
        Me.ButtonI.Location = New System.Drawing.Point(436, 105)
        Me.ButtonI.Name = "ButtonI"
        Me.ButtonI.Size = New System.Drawing.Size(46, 50)
        Me.ButtonI.TabIndex = 94
        Me.ButtonI.Text = "I"
        Me.ButtonI.UseCompatibleTextRendering = True
        Me.ButtonI.UseVisualStyleBackColor = True
        '
        'ButtonU
        '
        Me.ButtonU.Location = New System.Drawing.Point(384, 105)
        Me.ButtonU.Name = "ButtonU"
        Me.ButtonU.Size = New System.Drawing.Size(46, 50)
        Me.ButtonU.TabIndex = 93
        Me.ButtonU.Text = "U"
        Me.ButtonU.UseCompatibleTextRendering = True
        Me.ButtonU.UseVisualStyleBackColor = True
        '
        'ButtonY
        '
        Me.ButtonY.Location = New System.Drawing.Point(332, 105)
        Me.ButtonY.Name = "ButtonY"
        Me.ButtonY.Size = New System.Drawing.Size(46, 50)
        Me.ButtonY.TabIndex = 92
        Me.ButtonY.Text = "Y"
        Me.ButtonY.UseCompatibleTextRendering = True
        Me.ButtonY.UseVisualStyleBackColor = True
        '
        'ButtonT
        '
        Me.ButtonT.Location = New System.Drawing.Point(280, 105)
        Me.ButtonT.Name = "ButtonT"
        Me.ButtonT.Size = New System.Drawing.Size(46, 50)
        Me.ButtonT.TabIndex = 91
        Me.ButtonT.Text = "T"
        Me.ButtonT.UseCompatibleTextRendering = True
        Me.ButtonT.UseVisualStyleBackColor = True
        '
        'ButtonR
        '
        Me.ButtonR.Location = New System.Drawing.Point(228, 105)
        Me.ButtonR.Name = "ButtonR"
        Me.ButtonR.Size = New System.Drawing.Size(46, 50)
        Me.ButtonR.TabIndex = 90
        Me.ButtonR.Text = "R"
        Me.ButtonR.UseCompatibleTextRendering = True
        Me.ButtonR.UseVisualStyleBackColor = True
        '
        'ButtonE
        '
        Me.ButtonE.Location = New System.Drawing.Point(176, 105)
        Me.ButtonE.Name = "ButtonE"
        Me.ButtonE.Size = New System.Drawing.Size(46, 50)
        Me.ButtonE.TabIndex = 89
        Me.ButtonE.Text = "E"
        Me.ButtonE.UseCompatibleTextRendering = True
        Me.ButtonE.UseVisualStyleBackColor = True
        '
        'ButtonW
        '
        Me.ButtonW.Location = New System.Drawing.Point(124, 105)
        Me.ButtonW.Name = "ButtonW"
        Me.ButtonW.Size = New System.Drawing.Size(46, 50)
        Me.ButtonW.TabIndex = 88
        Me.ButtonW.Text = "W"
        Me.ButtonW.UseCompatibleTextRendering = True
        Me.ButtonW.UseVisualStyleBackColor = True
        '
        'ButtonTab
        '
        Me.ButtonTab.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonTab.Location = New System.Drawing.Point(6, 105)
        Me.ButtonTab.Name = "ButtonTab"
        Me.ButtonTab.Size = New System.Drawing.Size(60, 50)
        Me.ButtonTab.TabIndex = 86
        Me.ButtonTab.Text = "Tab"
        Me.ButtonTab.UseCompatibleTextRendering = True
        Me.ButtonTab.UseVisualStyleBackColor = True
        '
        'ButtonQ
        '
        Me.ButtonQ.Location = New System.Drawing.Point(72, 105)
        Me.ButtonQ.Name = "ButtonQ"
        Me.ButtonQ.Size = New System.Drawing.Size(46, 50)
        Me.ButtonQ.TabIndex = 87
        Me.ButtonQ.Text = "Q"
        Me.ButtonQ.UseCompatibleTextRendering = True
        Me.ButtonQ.UseVisualStyleBackColor = True
        '
        'ButtonBackspace
        '
        Me.ButtonBackspace.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonBackspace.Location = New System.Drawing.Point(682, 49)
        Me.ButtonBackspace.Name = "ButtonBackspace"
        Me.ButtonBackspace.Size = New System.Drawing.Size(98, 50)
        Me.ButtonBackspace.TabIndex = 85
        Me.ButtonBackspace.Text = "Backspace"
        Me.ButtonBackspace.UseCompatibleTextRendering = True
        Me.ButtonBackspace.UseVisualStyleBackColor = True
        '
        'ButtonPlus
        '
        Me.ButtonPlus.Location = New System.Drawing.Point(630, 49)
        Me.ButtonPlus.Name = "ButtonPlus"
        Me.ButtonPlus.Size = New System.Drawing.Size(46, 50)
        Me.ButtonPlus.TabIndex = 84
        Me.ButtonPlus.Text = "+" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "="
        Me.ButtonPlus.UseCompatibleTextRendering = True
        Me.ButtonPlus.UseVisualStyleBackColor = True
        '
        'ButtonMinus
        '
        Me.ButtonMinus.Location = New System.Drawing.Point(578, 49)
        Me.ButtonMinus.Name = "ButtonMinus"
        Me.ButtonMinus.Size = New System.Drawing.Size(46, 50)
        Me.ButtonMinus.TabIndex = 83
        Me.ButtonMinus.Text = "_" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "-"
        Me.ButtonMinus.UseCompatibleTextRendering = True
        Me.ButtonMinus.UseVisualStyleBackColor = True
        '
        'Button0
        '
        Me.Button0.Location = New System.Drawing.Point(526, 49)
        Me.Button0.Name = "Button0"
        Me.Button0.Size = New System.Drawing.Size(46, 50)
        Me.Button0.TabIndex = 82
        Me.Button0.Text = ")" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "0"
        Me.Button0.UseCompatibleTextRendering = True
        Me.Button0.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(474, 49)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(46, 50)
        Me.Button9.TabIndex = 81
        Me.Button9.Text = "(" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "9"
        Me.Button9.UseCompatibleTextRendering = True
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(422, 49)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(46, 50)
        Me.Button8.TabIndex = 80
        Me.Button8.Text = "*" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "8"
        Me.Button8.UseCompatibleTextRendering = True
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(370, 49)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(46, 50)
        Me.Button7.TabIndex = 79
        Me.Button7.Text = "&&" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "7"
        Me.Button7.UseCompatibleTextRendering = True
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(318, 49)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(46, 50)
        Me.Button6.TabIndex = 78
        Me.Button6.Text = "^" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "6"
        Me.Button6.UseCompatibleTextRendering = True
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(266, 49)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(46, 50)
        Me.Button5.TabIndex = 77
        Me.Button5.Text = "%" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "5"
        Me.Button5.UseCompatibleTextRendering = True
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(214, 49)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(46, 50)
        Me.Button4.TabIndex = 76
        Me.Button4.Text = "$" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "4"
        Me.Button4.UseCompatibleTextRendering = True
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(162, 49)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(46, 50)
        Me.Button3.TabIndex = 75
        Me.Button3.Text = "#" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3"
        Me.Button3.UseCompatibleTextRendering = True
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(110, 49)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(46, 50)
        Me.Button2.TabIndex = 74
        Me.Button2.Text = "@" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2"
        Me.Button2.UseCompatibleTextRendering = True
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(58, 49)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(46, 50)
        Me.Button1.TabIndex = 73
        Me.Button1.Text = "!" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1"
        Me.Button1.UseCompatibleTextRendering = True
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBoxValue
        '
        Me.TextBoxValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxValue.Location = New System.Drawing.Point(6, 12)
        Me.TextBoxValue.Name = "TextBoxValue"
        Me.TextBoxValue.Size = New System.Drawing.Size(774, 31)
        Me.TextBoxValue.TabIndex = 72
        Me.TextBoxValue.TabStop = False
        '
        'ButtonTilda
        '
        Me.ButtonTilda.Location = New System.Drawing.Point(6, 49)
        Me.ButtonTilda.Name = "ButtonTilda"
        Me.ButtonTilda.Size = New System.Drawing.Size(46, 50)
        Me.ButtonTilda.TabIndex = 71
        Me.ButtonTilda.Text = "~" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "`"
        Me.ButtonTilda.UseCompatibleTextRendering = True
        Me.ButtonTilda.UseVisualStyleBackColor = True
        '
        'FormKeyboardMedium
        '
        Me.AcceptButton = Me.ButtonEnter
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(792, 335)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonClear)
        Me.Controls.Add(Me.ButtonSpace)
        Me.Controls.Add(Me.ButtonShiftRight)
        Me.Controls.Add(Me.ButtonQuestionMark)
        Me.Controls.Add(Me.ButtonGreaterThan)
        Me.Controls.Add(Me.ButtonLessThan)
        Me.Controls.Add(Me.ButtonM)
        Me.Controls.Add(Me.ButtonN)
        Me.Controls.Add(Me.ButtonB)
        Me.Controls.Add(Me.ButtonV)
        Me.Controls.Add(Me.ButtonC)
        Me.Controls.Add(Me.ButtonX)
        Me.Controls.Add(Me.ButtonZ)
        Me.Controls.Add(Me.ButtonShiftLeft)
        Me.Controls.Add(Me.ButtonEnter)
        Me.Controls.Add(Me.ButtonQuote)
        Me.Controls.Add(Me.ButtonSemiColon)
        Me.Controls.Add(Me.ButtonL)
        Me.Controls.Add(Me.ButtonK)
        Me.Controls.Add(Me.ButtonJ)
        Me.Controls.Add(Me.ButtonH)
        Me.Controls.Add(Me.ButtonG)
        Me.Controls.Add(Me.ButtonF)
        Me.Controls.Add(Me.ButtonD)
        Me.Controls.Add(Me.ButtonS)
        Me.Controls.Add(Me.ButtonA)
        Me.Controls.Add(Me.ButtonCapLocks)
        Me.Controls.Add(Me.ButtonBackslash)
        Me.Controls.Add(Me.ButtonRightBracket)
        Me.Controls.Add(Me.ButtonLeftBracket)
        Me.Controls.Add(Me.ButtonP)
        Me.Controls.Add(Me.ButtonO)
        Me.Controls.Add(Me.ButtonI)
        Me.Controls.Add(Me.ButtonU)
        Me.Controls.Add(Me.ButtonY)
        Me.Controls.Add(Me.ButtonT)
        Me.Controls.Add(Me.ButtonR)
        Me.Controls.Add(Me.ButtonE)
        Me.Controls.Add(Me.ButtonW)
        Me.Controls.Add(Me.ButtonTab)
        Me.Controls.Add(Me.ButtonQ)
        Me.Controls.Add(Me.ButtonBackspace)
        Me.Controls.Add(Me.ButtonPlus)
        Me.Controls.Add(Me.ButtonMinus)
        Me.Controls.Add(Me.Button0)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBoxValue)
        Me.Controls.Add(Me.ButtonTilda)
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Name = "FormKeyboardMedium"
        Me.ShowInTaskbar = False
        Me.Text = "Enter Text"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonClear As System.Windows.Forms.Button
    Friend WithEvents ButtonSpace As System.Windows.Forms.Button
    Friend WithEvents ButtonShiftRight As System.Windows.Forms.Button
    Friend WithEvents ButtonQuestionMark As System.Windows.Forms.Button
    Friend WithEvents ButtonGreaterThan As System.Windows.Forms.Button
    Friend WithEvents ButtonLessThan As System.Windows.Forms.Button
    Friend WithEvents ButtonM As System.Windows.Forms.Button
    Friend WithEvents ButtonN As System.Windows.Forms.Button
    Friend WithEvents ButtonB As System.Windows.Forms.Button
    Friend WithEvents ButtonV As System.Windows.Forms.Button
    Friend WithEvents ButtonC As System.Windows.Forms.Button
    Friend WithEvents ButtonX As System.Windows.Forms.Button
    Friend WithEvents ButtonZ As System.Windows.Forms.Button
    Friend WithEvents ButtonShiftLeft As System.Windows.Forms.Button
    Friend WithEvents ButtonEnter As System.Windows.Forms.Button
    Friend WithEvents ButtonQuote As System.Windows.Forms.Button
    Friend WithEvents ButtonSemiColon As System.Windows.Forms.Button
    Friend WithEvents ButtonL As System.Windows.Forms.Button
    Friend WithEvents ButtonK As System.Windows.Forms.Button
    Friend WithEvents ButtonJ As System.Windows.Forms.Button
    Friend WithEvents ButtonH As System.Windows.Forms.Button
    Friend WithEvents ButtonG As System.Windows.Forms.Button
    Friend WithEvents ButtonF As System.Windows.Forms.Button
    Friend WithEvents ButtonD As System.Windows.Forms.Button
    Friend WithEvents ButtonS As System.Windows.Forms.Button
    Friend WithEvents ButtonA As System.Windows.Forms.Button
    Friend WithEvents ButtonCapLocks As System.Windows.Forms.Button
    Friend WithEvents ButtonBackslash As System.Windows.Forms.Button
    Friend WithEvents ButtonRightBracket As System.Windows.Forms.Button
    Friend WithEvents ButtonLeftBracket As System.Windows.Forms.Button
    Friend WithEvents ButtonP As System.Windows.Forms.Button
    Friend WithEvents ButtonO As System.Windows.Forms.Button
    Friend WithEvents ButtonI As System.Windows.Forms.Button
    Friend WithEvents ButtonU As System.Windows.Forms.Button
    Friend WithEvents ButtonY As System.Windows.Forms.Button
    Friend WithEvents ButtonT As System.Windows.Forms.Button
    Friend WithEvents ButtonR As System.Windows.Forms.Button
    Friend WithEvents ButtonE As System.Windows.Forms.Button
    Friend WithEvents ButtonW As System.Windows.Forms.Button
    Friend WithEvents ButtonTab As System.Windows.Forms.Button
    Friend WithEvents ButtonQ As System.Windows.Forms.Button
    Friend WithEvents ButtonBackspace As System.Windows.Forms.Button
    Friend WithEvents ButtonPlus As System.Windows.Forms.Button
    Friend WithEvents ButtonMinus As System.Windows.Forms.Button
    Friend WithEvents Button0 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBoxValue As System.Windows.Forms.TextBox
    Friend WithEvents ButtonTilda As System.Windows.Forms.Button
End Class
