<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormKeyboard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormKeyboard))
        Me.ButtonTilda = New System.Windows.Forms.Button
        Me.TextBoxValue = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button0 = New System.Windows.Forms.Button
        Me.ButtonMinus = New System.Windows.Forms.Button
        Me.ButtonPlus = New System.Windows.Forms.Button
        Me.ButtonBackspace = New System.Windows.Forms.Button
        Me.ButtonQ = New System.Windows.Forms.Button
        Me.ButtonTab = New System.Windows.Forms.Button
        Me.ButtonW = New System.Windows.Forms.Button
        Me.ButtonE = New System.Windows.Forms.Button
        Me.ButtonR = New System.Windows.Forms.Button
        Me.ButtonT = New System.Windows.Forms.Button
        Me.ButtonY = New System.Windows.Forms.Button
        Me.ButtonU = New System.Windows.Forms.Button
        Me.ButtonI = New System.Windows.Forms.Button
        Me.ButtonO = New System.Windows.Forms.Button
        Me.ButtonP = New System.Windows.Forms.Button
        Me.ButtonLeftBracket = New System.Windows.Forms.Button
        Me.ButtonRightBracket = New System.Windows.Forms.Button
        Me.ButtonBackslash = New System.Windows.Forms.Button
        Me.ButtonCapLocks = New System.Windows.Forms.Button
        Me.ButtonA = New System.Windows.Forms.Button
        Me.ButtonS = New System.Windows.Forms.Button
        Me.ButtonD = New System.Windows.Forms.Button
        Me.ButtonF = New System.Windows.Forms.Button
        Me.ButtonG = New System.Windows.Forms.Button
        Me.ButtonH = New System.Windows.Forms.Button
        Me.ButtonJ = New System.Windows.Forms.Button
        Me.ButtonK = New System.Windows.Forms.Button
        Me.ButtonL = New System.Windows.Forms.Button
        Me.ButtonSemiColon = New System.Windows.Forms.Button
        Me.ButtonQuote = New System.Windows.Forms.Button
        Me.ButtonEnter = New System.Windows.Forms.Button
        Me.ButtonShiftLeft = New System.Windows.Forms.Button
        Me.ButtonZ = New System.Windows.Forms.Button
        Me.ButtonX = New System.Windows.Forms.Button
        Me.ButtonC = New System.Windows.Forms.Button
        Me.ButtonV = New System.Windows.Forms.Button
        Me.ButtonB = New System.Windows.Forms.Button
        Me.ButtonN = New System.Windows.Forms.Button
        Me.ButtonM = New System.Windows.Forms.Button
        Me.ButtonLessThan = New System.Windows.Forms.Button
        Me.ButtonGreaterThan = New System.Windows.Forms.Button
        Me.ButtonQuestionMark = New System.Windows.Forms.Button
        Me.ButtonShiftRight = New System.Windows.Forms.Button
        Me.ButtonSpace = New System.Windows.Forms.Button
        Me.ButtonClear = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ButtonTilda
        '
        Me.ButtonTilda.Location = New System.Drawing.Point(12, 47)
        Me.ButtonTilda.Name = "ButtonTilda"
        Me.ButtonTilda.Size = New System.Drawing.Size(30, 50)
        Me.ButtonTilda.TabIndex = 0
        Me.ButtonTilda.Text = "~" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "`"
        Me.ButtonTilda.UseCompatibleTextRendering = True
        Me.ButtonTilda.UseVisualStyleBackColor = True
        '
        'TextBoxValue
        '
        Me.TextBoxValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxValue.Location = New System.Drawing.Point(12, 12)
        Me.TextBoxValue.Name = "TextBoxValue"
        Me.TextBoxValue.Size = New System.Drawing.Size(555, 29)
        Me.TextBoxValue.TabIndex = 15
        Me.TextBoxValue.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(48, 47)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(30, 50)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "!" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1"
        Me.Button1.UseCompatibleTextRendering = True
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(84, 47)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(30, 50)
        Me.Button2.TabIndex = 17
        Me.Button2.Text = "@" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2"
        Me.Button2.UseCompatibleTextRendering = True
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(120, 47)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(30, 50)
        Me.Button3.TabIndex = 18
        Me.Button3.Text = "#" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3"
        Me.Button3.UseCompatibleTextRendering = True
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(156, 47)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(30, 50)
        Me.Button4.TabIndex = 19
        Me.Button4.Text = "$" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "4"
        Me.Button4.UseCompatibleTextRendering = True
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(192, 47)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(30, 50)
        Me.Button5.TabIndex = 20
        Me.Button5.Text = "%" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "5"
        Me.Button5.UseCompatibleTextRendering = True
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(228, 47)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(30, 50)
        Me.Button6.TabIndex = 21
        Me.Button6.Text = "^" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "6"
        Me.Button6.UseCompatibleTextRendering = True
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(264, 47)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(30, 50)
        Me.Button7.TabIndex = 22
        Me.Button7.Text = "&&" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "7"
        Me.Button7.UseCompatibleTextRendering = True
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(300, 47)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(30, 50)
        Me.Button8.TabIndex = 23
        Me.Button8.Text = "*" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "8"
        Me.Button8.UseCompatibleTextRendering = True
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(336, 47)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(30, 50)
        Me.Button9.TabIndex = 24
        Me.Button9.Text = "(" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "9"
        Me.Button9.UseCompatibleTextRendering = True
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button0
        '
        Me.Button0.Location = New System.Drawing.Point(372, 47)
        Me.Button0.Name = "Button0"
        Me.Button0.Size = New System.Drawing.Size(30, 50)
        Me.Button0.TabIndex = 25
        Me.Button0.Text = ")" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "0"
        Me.Button0.UseCompatibleTextRendering = True
        Me.Button0.UseVisualStyleBackColor = True
        '
        'ButtonMinus
        '
        Me.ButtonMinus.Location = New System.Drawing.Point(408, 47)
        Me.ButtonMinus.Name = "ButtonMinus"
        Me.ButtonMinus.Size = New System.Drawing.Size(30, 50)
        Me.ButtonMinus.TabIndex = 26
        Me.ButtonMinus.Text = "_" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "-"
        Me.ButtonMinus.UseCompatibleTextRendering = True
        Me.ButtonMinus.UseVisualStyleBackColor = True
        '
        'ButtonPlus
        '
        Me.ButtonPlus.Location = New System.Drawing.Point(444, 47)
        Me.ButtonPlus.Name = "ButtonPlus"
        Me.ButtonPlus.Size = New System.Drawing.Size(30, 50)
        Me.ButtonPlus.TabIndex = 27
        Me.ButtonPlus.Text = "+" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "="
        Me.ButtonPlus.UseCompatibleTextRendering = True
        Me.ButtonPlus.UseVisualStyleBackColor = True
        '
        'ButtonBackspace
        '
        Me.ButtonBackspace.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonBackspace.Location = New System.Drawing.Point(480, 47)
        Me.ButtonBackspace.Name = "ButtonBackspace"
        Me.ButtonBackspace.Size = New System.Drawing.Size(87, 50)
        Me.ButtonBackspace.TabIndex = 28
        Me.ButtonBackspace.Text = "Backspace"
        Me.ButtonBackspace.UseCompatibleTextRendering = True
        Me.ButtonBackspace.UseVisualStyleBackColor = True
        '
        'ButtonQ
        '
        Me.ButtonQ.Location = New System.Drawing.Point(64, 103)
        Me.ButtonQ.Name = "ButtonQ"
        Me.ButtonQ.Size = New System.Drawing.Size(30, 50)
        Me.ButtonQ.TabIndex = 30
        Me.ButtonQ.Text = "Q"
        Me.ButtonQ.UseCompatibleTextRendering = True
        Me.ButtonQ.UseVisualStyleBackColor = True
        '
        'ButtonTab
        '
        Me.ButtonTab.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonTab.Location = New System.Drawing.Point(12, 103)
        Me.ButtonTab.Name = "ButtonTab"
        Me.ButtonTab.Size = New System.Drawing.Size(46, 50)
        Me.ButtonTab.TabIndex = 29
        Me.ButtonTab.Text = "Tab"
        Me.ButtonTab.UseCompatibleTextRendering = True
        Me.ButtonTab.UseVisualStyleBackColor = True
        '
        'ButtonW
        '
        Me.ButtonW.Location = New System.Drawing.Point(100, 103)
        Me.ButtonW.Name = "ButtonW"
        Me.ButtonW.Size = New System.Drawing.Size(30, 50)
        Me.ButtonW.TabIndex = 31
        Me.ButtonW.Text = "W"
        Me.ButtonW.UseCompatibleTextRendering = True
        Me.ButtonW.UseVisualStyleBackColor = True
        '
        'ButtonE
        '
        Me.ButtonE.Location = New System.Drawing.Point(136, 103)
        Me.ButtonE.Name = "ButtonE"
        Me.ButtonE.Size = New System.Drawing.Size(30, 50)
        Me.ButtonE.TabIndex = 32
        Me.ButtonE.Text = "E"
        Me.ButtonE.UseCompatibleTextRendering = True
        Me.ButtonE.UseVisualStyleBackColor = True
        '
        'ButtonR
        '
        Me.ButtonR.Location = New System.Drawing.Point(172, 103)
        Me.ButtonR.Name = "ButtonR"
        Me.ButtonR.Size = New System.Drawing.Size(30, 50)
        Me.ButtonR.TabIndex = 33
        Me.ButtonR.Text = "R"
        Me.ButtonR.UseCompatibleTextRendering = True
        Me.ButtonR.UseVisualStyleBackColor = True
        '
        'ButtonT
        '
        Me.ButtonT.Location = New System.Drawing.Point(208, 103)
        Me.ButtonT.Name = "ButtonT"
        Me.ButtonT.Size = New System.Drawing.Size(30, 50)
        Me.ButtonT.TabIndex = 34
        Me.ButtonT.Text = "T"
        Me.ButtonT.UseCompatibleTextRendering = True
        Me.ButtonT.UseVisualStyleBackColor = True
        '
        'ButtonY
        '
        Me.ButtonY.Location = New System.Drawing.Point(244, 103)
        Me.ButtonY.Name = "ButtonY"
        Me.ButtonY.Size = New System.Drawing.Size(30, 50)
        Me.ButtonY.TabIndex = 35
        Me.ButtonY.Text = "Y"
        Me.ButtonY.UseCompatibleTextRendering = True
        Me.ButtonY.UseVisualStyleBackColor = True
        '
        'ButtonU
        '
        Me.ButtonU.Location = New System.Drawing.Point(280, 103)
        Me.ButtonU.Name = "ButtonU"
        Me.ButtonU.Size = New System.Drawing.Size(30, 50)
        Me.ButtonU.TabIndex = 36
        Me.ButtonU.Text = "U"
        Me.ButtonU.UseCompatibleTextRendering = True
        Me.ButtonU.UseVisualStyleBackColor = True
        '
        'ButtonI
        '
        Me.ButtonI.Location = New System.Drawing.Point(316, 103)
        Me.ButtonI.Name = "ButtonI"
        Me.ButtonI.Size = New System.Drawing.Size(30, 50)
        Me.ButtonI.TabIndex = 37
        Me.ButtonI.Text = "I"
        Me.ButtonI.UseCompatibleTextRendering = True
        Me.ButtonI.UseVisualStyleBackColor = True
        '
        'ButtonO
        '
        Me.ButtonO.Location = New System.Drawing.Point(352, 103)
        Me.ButtonO.Name = "ButtonO"
        Me.ButtonO.Size = New System.Drawing.Size(30, 50)
        Me.ButtonO.TabIndex = 38
        Me.ButtonO.Text = "O"
        Me.ButtonO.UseCompatibleTextRendering = True
        Me.ButtonO.UseVisualStyleBackColor = True
        '
        'ButtonP
        '
        Me.ButtonP.Location = New System.Drawing.Point(388, 103)
        Me.ButtonP.Name = "ButtonP"
        Me.ButtonP.Size = New System.Drawing.Size(30, 50)
        Me.ButtonP.TabIndex = 39
        Me.ButtonP.Text = "P"
        Me.ButtonP.UseCompatibleTextRendering = True
        Me.ButtonP.UseVisualStyleBackColor = True
        '
        'ButtonLeftBracket
        '
        Me.ButtonLeftBracket.Location = New System.Drawing.Point(424, 103)
        Me.ButtonLeftBracket.Name = "ButtonLeftBracket"
        Me.ButtonLeftBracket.Size = New System.Drawing.Size(30, 50)
        Me.ButtonLeftBracket.TabIndex = 40
        Me.ButtonLeftBracket.Text = "{" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "["
        Me.ButtonLeftBracket.UseCompatibleTextRendering = True
        Me.ButtonLeftBracket.UseVisualStyleBackColor = True
        '
        'ButtonRightBracket
        '
        Me.ButtonRightBracket.Location = New System.Drawing.Point(460, 103)
        Me.ButtonRightBracket.Name = "ButtonRightBracket"
        Me.ButtonRightBracket.Size = New System.Drawing.Size(30, 50)
        Me.ButtonRightBracket.TabIndex = 41
        Me.ButtonRightBracket.Text = "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "]"
        Me.ButtonRightBracket.UseCompatibleTextRendering = True
        Me.ButtonRightBracket.UseVisualStyleBackColor = True
        '
        'ButtonBackslash
        '
        Me.ButtonBackslash.Location = New System.Drawing.Point(496, 103)
        Me.ButtonBackslash.Name = "ButtonBackslash"
        Me.ButtonBackslash.Size = New System.Drawing.Size(71, 50)
        Me.ButtonBackslash.TabIndex = 42
        Me.ButtonBackslash.Text = "|" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\"
        Me.ButtonBackslash.UseCompatibleTextRendering = True
        Me.ButtonBackslash.UseVisualStyleBackColor = True
        '
        'ButtonCapLocks
        '
        Me.ButtonCapLocks.BackColor = System.Drawing.Color.Lime
        Me.ButtonCapLocks.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCapLocks.Location = New System.Drawing.Point(12, 159)
        Me.ButtonCapLocks.Name = "ButtonCapLocks"
        Me.ButtonCapLocks.Size = New System.Drawing.Size(55, 50)
        Me.ButtonCapLocks.TabIndex = 43
        Me.ButtonCapLocks.Text = "Caps" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Lock"
        Me.ButtonCapLocks.UseCompatibleTextRendering = True
        Me.ButtonCapLocks.UseVisualStyleBackColor = False
        '
        'ButtonA
        '
        Me.ButtonA.Location = New System.Drawing.Point(73, 159)
        Me.ButtonA.Name = "ButtonA"
        Me.ButtonA.Size = New System.Drawing.Size(30, 50)
        Me.ButtonA.TabIndex = 44
        Me.ButtonA.Text = "A"
        Me.ButtonA.UseCompatibleTextRendering = True
        Me.ButtonA.UseVisualStyleBackColor = True
        '
        'ButtonS
        '
        Me.ButtonS.Location = New System.Drawing.Point(109, 159)
        Me.ButtonS.Name = "ButtonS"
        Me.ButtonS.Size = New System.Drawing.Size(30, 50)
        Me.ButtonS.TabIndex = 45
        Me.ButtonS.Text = "S"
        Me.ButtonS.UseCompatibleTextRendering = True
        Me.ButtonS.UseVisualStyleBackColor = True
        '
        'ButtonD
        '
        Me.ButtonD.Location = New System.Drawing.Point(145, 159)
        Me.ButtonD.Name = "ButtonD"
        Me.ButtonD.Size = New System.Drawing.Size(30, 50)
        Me.ButtonD.TabIndex = 46
        Me.ButtonD.Text = "D"
        Me.ButtonD.UseCompatibleTextRendering = True
        Me.ButtonD.UseVisualStyleBackColor = True
        '
        'ButtonF
        '
        Me.ButtonF.Location = New System.Drawing.Point(181, 159)
        Me.ButtonF.Name = "ButtonF"
        Me.ButtonF.Size = New System.Drawing.Size(30, 50)
        Me.ButtonF.TabIndex = 47
        Me.ButtonF.Text = "F"
        Me.ButtonF.UseCompatibleTextRendering = True
        Me.ButtonF.UseVisualStyleBackColor = True
        '
        'ButtonG
        '
        Me.ButtonG.Location = New System.Drawing.Point(217, 159)
        Me.ButtonG.Name = "ButtonG"
        Me.ButtonG.Size = New System.Drawing.Size(30, 50)
        Me.ButtonG.TabIndex = 48
        Me.ButtonG.Text = "G"
        Me.ButtonG.UseCompatibleTextRendering = True
        Me.ButtonG.UseVisualStyleBackColor = True
        '
        'ButtonH
        '
        Me.ButtonH.Location = New System.Drawing.Point(253, 159)
        Me.ButtonH.Name = "ButtonH"
        Me.ButtonH.Size = New System.Drawing.Size(30, 50)
        Me.ButtonH.TabIndex = 49
        Me.ButtonH.Text = "H"
        Me.ButtonH.UseCompatibleTextRendering = True
        Me.ButtonH.UseVisualStyleBackColor = True
        '
        'ButtonJ
        '
        Me.ButtonJ.Location = New System.Drawing.Point(289, 159)
        Me.ButtonJ.Name = "ButtonJ"
        Me.ButtonJ.Size = New System.Drawing.Size(30, 50)
        Me.ButtonJ.TabIndex = 50
        Me.ButtonJ.Text = "J"
        Me.ButtonJ.UseCompatibleTextRendering = True
        Me.ButtonJ.UseVisualStyleBackColor = True
        '
        'ButtonK
        '
        Me.ButtonK.Location = New System.Drawing.Point(325, 159)
        Me.ButtonK.Name = "ButtonK"
        Me.ButtonK.Size = New System.Drawing.Size(30, 50)
        Me.ButtonK.TabIndex = 51
        Me.ButtonK.Text = "K"
        Me.ButtonK.UseCompatibleTextRendering = True
        Me.ButtonK.UseVisualStyleBackColor = True
        '
        'ButtonL
        '
        Me.ButtonL.Location = New System.Drawing.Point(361, 159)
        Me.ButtonL.Name = "ButtonL"
        Me.ButtonL.Size = New System.Drawing.Size(30, 50)
        Me.ButtonL.TabIndex = 52
        Me.ButtonL.Text = "L"
        Me.ButtonL.UseCompatibleTextRendering = True
        Me.ButtonL.UseVisualStyleBackColor = True
        '
        'ButtonSemiColon
        '
        Me.ButtonSemiColon.Location = New System.Drawing.Point(397, 159)
        Me.ButtonSemiColon.Name = "ButtonSemiColon"
        Me.ButtonSemiColon.Size = New System.Drawing.Size(30, 50)
        Me.ButtonSemiColon.TabIndex = 53
        Me.ButtonSemiColon.Text = ":" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & ";"
        Me.ButtonSemiColon.UseCompatibleTextRendering = True
        Me.ButtonSemiColon.UseVisualStyleBackColor = True
        '
        'ButtonQuote
        '
        Me.ButtonQuote.Location = New System.Drawing.Point(433, 159)
        Me.ButtonQuote.Name = "ButtonQuote"
        Me.ButtonQuote.Size = New System.Drawing.Size(30, 50)
        Me.ButtonQuote.TabIndex = 54
        Me.ButtonQuote.Text = """" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "'"
        Me.ButtonQuote.UseCompatibleTextRendering = True
        Me.ButtonQuote.UseVisualStyleBackColor = True
        '
        'ButtonEnter
        '
        Me.ButtonEnter.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonEnter.Location = New System.Drawing.Point(469, 159)
        Me.ButtonEnter.Name = "ButtonEnter"
        Me.ButtonEnter.Size = New System.Drawing.Size(98, 50)
        Me.ButtonEnter.TabIndex = 55
        Me.ButtonEnter.Text = "Enter"
        Me.ButtonEnter.UseCompatibleTextRendering = True
        Me.ButtonEnter.UseVisualStyleBackColor = True
        '
        'ButtonShiftLeft
        '
        Me.ButtonShiftLeft.Location = New System.Drawing.Point(12, 215)
        Me.ButtonShiftLeft.Name = "ButtonShiftLeft"
        Me.ButtonShiftLeft.Size = New System.Drawing.Size(82, 50)
        Me.ButtonShiftLeft.TabIndex = 56
        Me.ButtonShiftLeft.Text = "Shift"
        Me.ButtonShiftLeft.UseCompatibleTextRendering = True
        Me.ButtonShiftLeft.UseVisualStyleBackColor = True
        '
        'ButtonZ
        '
        Me.ButtonZ.Location = New System.Drawing.Point(100, 215)
        Me.ButtonZ.Name = "ButtonZ"
        Me.ButtonZ.Size = New System.Drawing.Size(30, 50)
        Me.ButtonZ.TabIndex = 57
        Me.ButtonZ.Text = "Z"
        Me.ButtonZ.UseCompatibleTextRendering = True
        Me.ButtonZ.UseVisualStyleBackColor = True
        '
        'ButtonX
        '
        Me.ButtonX.Location = New System.Drawing.Point(136, 215)
        Me.ButtonX.Name = "ButtonX"
        Me.ButtonX.Size = New System.Drawing.Size(30, 50)
        Me.ButtonX.TabIndex = 58
        Me.ButtonX.Text = "X"
        Me.ButtonX.UseCompatibleTextRendering = True
        Me.ButtonX.UseVisualStyleBackColor = True
        '
        'ButtonC
        '
        Me.ButtonC.Location = New System.Drawing.Point(172, 215)
        Me.ButtonC.Name = "ButtonC"
        Me.ButtonC.Size = New System.Drawing.Size(30, 50)
        Me.ButtonC.TabIndex = 59
        Me.ButtonC.Text = "C"
        Me.ButtonC.UseCompatibleTextRendering = True
        Me.ButtonC.UseVisualStyleBackColor = True
        '
        'ButtonV
        '
        Me.ButtonV.Location = New System.Drawing.Point(208, 215)
        Me.ButtonV.Name = "ButtonV"
        Me.ButtonV.Size = New System.Drawing.Size(30, 50)
        Me.ButtonV.TabIndex = 60
        Me.ButtonV.Text = "V"
        Me.ButtonV.UseCompatibleTextRendering = True
        Me.ButtonV.UseVisualStyleBackColor = True
        '
        'ButtonB
        '
        Me.ButtonB.Location = New System.Drawing.Point(244, 215)
        Me.ButtonB.Name = "ButtonB"
        Me.ButtonB.Size = New System.Drawing.Size(30, 50)
        Me.ButtonB.TabIndex = 61
        Me.ButtonB.Text = "B"
        Me.ButtonB.UseCompatibleTextRendering = True
        Me.ButtonB.UseVisualStyleBackColor = True
        '
        'ButtonN
        '
        Me.ButtonN.Location = New System.Drawing.Point(280, 215)
        Me.ButtonN.Name = "ButtonN"
        Me.ButtonN.Size = New System.Drawing.Size(30, 50)
        Me.ButtonN.TabIndex = 62
        Me.ButtonN.Text = "N"
        Me.ButtonN.UseCompatibleTextRendering = True
        Me.ButtonN.UseVisualStyleBackColor = True
        '
        'ButtonM
        '
        Me.ButtonM.Location = New System.Drawing.Point(316, 215)
        Me.ButtonM.Name = "ButtonM"
        Me.ButtonM.Size = New System.Drawing.Size(30, 50)
        Me.ButtonM.TabIndex = 63
        Me.ButtonM.Text = "M"
        Me.ButtonM.UseCompatibleTextRendering = True
        Me.ButtonM.UseVisualStyleBackColor = True
        '
        'ButtonLessThan
        '
        Me.ButtonLessThan.Location = New System.Drawing.Point(352, 215)
        Me.ButtonLessThan.Name = "ButtonLessThan"
        Me.ButtonLessThan.Size = New System.Drawing.Size(30, 50)
        Me.ButtonLessThan.TabIndex = 64
        Me.ButtonLessThan.Text = "<" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & ","
        Me.ButtonLessThan.UseCompatibleTextRendering = True
        Me.ButtonLessThan.UseVisualStyleBackColor = True
        '
        'ButtonGreaterThan
        '
        Me.ButtonGreaterThan.Location = New System.Drawing.Point(388, 215)
        Me.ButtonGreaterThan.Name = "ButtonGreaterThan"
        Me.ButtonGreaterThan.Size = New System.Drawing.Size(30, 50)
        Me.ButtonGreaterThan.TabIndex = 65
        Me.ButtonGreaterThan.Text = ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "."
        Me.ButtonGreaterThan.UseCompatibleTextRendering = True
        Me.ButtonGreaterThan.UseVisualStyleBackColor = True
        '
        'ButtonQuestionMark
        '
        Me.ButtonQuestionMark.Location = New System.Drawing.Point(424, 215)
        Me.ButtonQuestionMark.Name = "ButtonQuestionMark"
        Me.ButtonQuestionMark.Size = New System.Drawing.Size(30, 50)
        Me.ButtonQuestionMark.TabIndex = 66
        Me.ButtonQuestionMark.Text = "?" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "/"
        Me.ButtonQuestionMark.UseCompatibleTextRendering = True
        Me.ButtonQuestionMark.UseVisualStyleBackColor = True
        '
        'ButtonShiftRight
        '
        Me.ButtonShiftRight.Location = New System.Drawing.Point(460, 215)
        Me.ButtonShiftRight.Name = "ButtonShiftRight"
        Me.ButtonShiftRight.Size = New System.Drawing.Size(107, 50)
        Me.ButtonShiftRight.TabIndex = 67
        Me.ButtonShiftRight.Text = "Shift"
        Me.ButtonShiftRight.UseCompatibleTextRendering = True
        Me.ButtonShiftRight.UseVisualStyleBackColor = True
        '
        'ButtonSpace
        '
        Me.ButtonSpace.Location = New System.Drawing.Point(116, 271)
        Me.ButtonSpace.Name = "ButtonSpace"
        Me.ButtonSpace.Size = New System.Drawing.Size(347, 50)
        Me.ButtonSpace.TabIndex = 68
        Me.ButtonSpace.Text = " "
        Me.ButtonSpace.UseCompatibleTextRendering = True
        Me.ButtonSpace.UseVisualStyleBackColor = True
        '
        'ButtonClear
        '
        Me.ButtonClear.Location = New System.Drawing.Point(12, 271)
        Me.ButtonClear.Name = "ButtonClear"
        Me.ButtonClear.Size = New System.Drawing.Size(98, 50)
        Me.ButtonClear.TabIndex = 69
        Me.ButtonClear.Text = "Clear"
        Me.ButtonClear.UseCompatibleTextRendering = True
        Me.ButtonClear.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(469, 271)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(98, 50)
        Me.ButtonCancel.TabIndex = 70
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseCompatibleTextRendering = True
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'FormKeyboard
        '
        Me.AcceptButton = Me.ButtonEnter
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(579, 337)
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
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "FormKeyboard"
        Me.Text = "Enter Text"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonTilda As System.Windows.Forms.Button
    Friend WithEvents TextBoxValue As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button0 As System.Windows.Forms.Button
    Friend WithEvents ButtonMinus As System.Windows.Forms.Button
    Friend WithEvents ButtonPlus As System.Windows.Forms.Button
    Friend WithEvents ButtonBackspace As System.Windows.Forms.Button
    Friend WithEvents ButtonQ As System.Windows.Forms.Button
    Friend WithEvents ButtonTab As System.Windows.Forms.Button
    Friend WithEvents ButtonW As System.Windows.Forms.Button
    Friend WithEvents ButtonE As System.Windows.Forms.Button
    Friend WithEvents ButtonR As System.Windows.Forms.Button
    Friend WithEvents ButtonT As System.Windows.Forms.Button
    Friend WithEvents ButtonY As System.Windows.Forms.Button
    Friend WithEvents ButtonU As System.Windows.Forms.Button
    Friend WithEvents ButtonI As System.Windows.Forms.Button
    Friend WithEvents ButtonO As System.Windows.Forms.Button
    Friend WithEvents ButtonP As System.Windows.Forms.Button
    Friend WithEvents ButtonLeftBracket As System.Windows.Forms.Button
    Friend WithEvents ButtonRightBracket As System.Windows.Forms.Button
    Friend WithEvents ButtonBackslash As System.Windows.Forms.Button
    Friend WithEvents ButtonCapLocks As System.Windows.Forms.Button
    Friend WithEvents ButtonA As System.Windows.Forms.Button
    Friend WithEvents ButtonS As System.Windows.Forms.Button
    Friend WithEvents ButtonD As System.Windows.Forms.Button
    Friend WithEvents ButtonF As System.Windows.Forms.Button
    Friend WithEvents ButtonG As System.Windows.Forms.Button
    Friend WithEvents ButtonH As System.Windows.Forms.Button
    Friend WithEvents ButtonJ As System.Windows.Forms.Button
    Friend WithEvents ButtonK As System.Windows.Forms.Button
    Friend WithEvents ButtonL As System.Windows.Forms.Button
    Friend WithEvents ButtonSemiColon As System.Windows.Forms.Button
    Friend WithEvents ButtonQuote As System.Windows.Forms.Button
    Friend WithEvents ButtonEnter As System.Windows.Forms.Button
    Friend WithEvents ButtonShiftLeft As System.Windows.Forms.Button
    Friend WithEvents ButtonZ As System.Windows.Forms.Button
    Friend WithEvents ButtonX As System.Windows.Forms.Button
    Friend WithEvents ButtonC As System.Windows.Forms.Button
    Friend WithEvents ButtonV As System.Windows.Forms.Button
    Friend WithEvents ButtonB As System.Windows.Forms.Button
    Friend WithEvents ButtonN As System.Windows.Forms.Button
    Friend WithEvents ButtonM As System.Windows.Forms.Button
    Friend WithEvents ButtonLessThan As System.Windows.Forms.Button
    Friend WithEvents ButtonGreaterThan As System.Windows.Forms.Button
    Friend WithEvents ButtonQuestionMark As System.Windows.Forms.Button
    Friend WithEvents ButtonShiftRight As System.Windows.Forms.Button
    Friend WithEvents ButtonSpace As System.Windows.Forms.Button
    Friend WithEvents ButtonClear As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button

End Class
