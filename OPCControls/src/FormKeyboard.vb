''' <summary>
''' An on-screen keyboard that builds a string in TextBoxValue one button click at a time. Each
''' character key hands its character to AddText, which appends it and then releases Shift, so Shift
''' applies to one keystroke only, while Caps Lock stays on until clicked again. Letter keys pick
''' their case through IsShiftMode, which combines both flags. Digit and punctuation keys read
''' m_Shift directly and ignore Caps Lock. Both toggle buttons show their state by painting
''' themselves lime when active and the system control colour when not.
''' </summary>
Public Class FormKeyboard
    ''' <summary>
    ''' Caps Lock flag, True from construction, so letters come out uppercase until the Caps Lock
    ''' button is clicked once. The button's lime colour is set only by its click handler, so any
    ''' starting colour comes from the designer.
    ''' </summary>
    Dim m_CapLocks As Boolean = True
    ''' <summary>
    ''' One-shot Shift flag, toggled by either Shift button and cleared by AddText after the next
    ''' character is appended.
    ''' </summary>
    Dim m_Shift As Boolean = False

    Private Sub ButtonCapLocks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCapLocks.Click
        ' Flip the flag first and then repaint, so the colour always shows the state just set.
        m_CapLocks = Not m_CapLocks
        If m_CapLocks = True Then
            ButtonCapLocks.BackColor = Color.Lime
        Else
            ButtonCapLocks.BackColor = System.Drawing.SystemColors.Control
        End If
    End Sub

    ''' <summary>
    ''' Decides letter case as an exclusive-or of Shift and Caps Lock, so Shift inverts whatever
    ''' Caps Lock selects. With Caps Lock on and Shift off it returns True (uppercase). With both on
    ''' it returns False (lowercase). With both off it returns False. With only Shift on it returns
    ''' True.
    ''' </summary>
    Private Function IsShiftMode() As Boolean
        ' When Shift is held, the Caps Lock result is inverted. Otherwise Caps Lock decides alone.
        If m_Shift Then
            Return Not m_CapLocks
        Else
            Return m_CapLocks
        End If
    End Function

    Private Sub ButtonShiftLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShiftLeft.Click
        ' Toggling rather than setting means a second Shift click before any key cancels Shift.
        ' The left and right buttons share this one flag.
        m_Shift = Not m_Shift
        ' Both Shift buttons are repainted together, so they always show the same state whichever
        ' one was clicked.
        SetShiftButtons()
    End Sub

    Private Sub ButtonShiftRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShiftRight.Click
        ' Same toggle as the left Shift button, so either button can cancel a Shift armed by the
        ' other.
        m_Shift = Not m_Shift
        SetShiftButtons()
    End Sub

    ''' <summary>
    ''' Keeps both Shift buttons' colours in step with m_Shift. It must be called after every change
    ''' to the flag, which both click handlers and AddText do.
    ''' </summary>
    Private Sub SetShiftButtons()
        If m_Shift Then
            ButtonShiftLeft.BackColor = Color.Lime
            ButtonShiftRight.BackColor = Color.Lime
        Else
            ButtonShiftLeft.BackColor = System.Drawing.SystemColors.Control
            ButtonShiftRight.BackColor = System.Drawing.SystemColors.Control
        End If
    End Sub

    ''' <summary>
    ''' Deletes the last character only. It does not go through AddText, so a pending Shift stays
    ''' armed.
    ''' </summary>
    Private Sub ButtonBackspace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBackspace.Click
        ' String.Remove with a start index of -1 would throw on an empty box, so an empty value is
        ' left as it is.
        If TextBoxValue.Text.Length > 0 Then
            ' Remove(Length - 1, 1) drops exactly the final character, for example "abc" becomes
            ' "ab".
            TextBoxValue.Text = TextBoxValue.Text.Remove(TextBoxValue.Text.Length - 1, 1)
        End If
    End Sub
    ''' <summary>
    ''' Empties the value but leaves Shift and Caps Lock as they were.
    ''' </summary>
    Private Sub ButtonClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClear.Click
        TextBoxValue.Text = ""
    End Sub
    ''' <summary>
    ''' The single path by which keys add text, so every character key and the Tab and Space keys
    ''' consume a pending Shift. Text is always appended at the end, whatever the caret position in
    ''' the box.
    ''' </summary>
    Private Sub AddText(ByVal TextToAdd As String)
        TextBoxValue.Text &= TextToAdd
        ' Shift is released only after the character has been chosen and appended, because each
        ' key handler reads m_Shift before calling here.
        If m_Shift Then
            m_Shift = False
            SetShiftButtons()
        End If
    End Sub

    ''' <summary>
    ''' Non-letter keys test m_Shift rather than IsShiftMode, so Caps Lock never turns this key into
    ''' a tilde.
    ''' </summary>
    Private Sub ButtonTilda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTilda.Click
        If m_Shift Then
            AddText("~")
        Else
            AddText("`")
        End If
    End Sub

#Region " Row 2 "
    ''' <summary>
    ''' Each digit key in this row gives its shifted symbol only while Shift is armed. Caps Lock has
    ''' no effect on digits.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If m_Shift Then
            AddText("!")
        Else
            AddText("1")
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If m_Shift Then
            AddText("@")
        Else
            AddText("2")
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If m_Shift Then
            AddText("#")
        Else
            AddText("3")
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If m_Shift Then
            AddText("$")
        Else
            AddText("4")
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If m_Shift Then
            AddText("%")
        Else
            AddText("5")
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If m_Shift Then
            AddText("^")
        Else
            AddText("6")
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If m_Shift Then
            AddText("&")
        Else
            AddText("7")
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If m_Shift Then
            AddText("*")
        Else
            AddText("8")
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If m_Shift Then
            AddText("(")
        Else
            AddText("9")
        End If
    End Sub
    Private Sub Button0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button0.Click
        If m_Shift Then
            AddText(")")
        Else
            AddText("0")
        End If
    End Sub

    ''' <summary>
    ''' Shifted this gives an underscore and unshifted a hyphen.
    ''' </summary>
    Private Sub ButtonMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMinus.Click
        If m_Shift Then
            AddText("_")
        Else
            AddText("-")
        End If
    End Sub

    ''' <summary>
    ''' The unshifted character is "=" and the shifted one "+", despite the button's name.
    ''' </summary>
    Private Sub ButtonPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPlus.Click
        If m_Shift Then
            AddText("+")
        Else
            AddText("=")
        End If
    End Sub

#End Region

#Region " Row 3 "
    ''' <summary>
    ''' Inserts five spaces, not a tab character. Because it goes through AddText, it also clears a
    ''' pending Shift without using it.
    ''' </summary>
    Private Sub ButtonTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTab.Click
        AddText("     ")
    End Sub

    ''' <summary>
    ''' Letter keys use IsShiftMode, so with the default Caps Lock on, a click gives "Q". After one
    ''' Shift click the next letter is "q", and then Caps Lock governs again.
    ''' </summary>
    Private Sub ButtonQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonQ.Click
        If IsShiftMode() Then
            AddText("Q")
        Else
            AddText("q")
        End If
    End Sub

    Private Sub ButtonW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonW.Click
        If IsShiftMode() Then
            AddText("W")
        Else
            AddText("w")
        End If
    End Sub
    Private Sub ButtonE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonE.Click
        If IsShiftMode() Then
            AddText("E")
        Else
            AddText("e")
        End If
    End Sub
    Private Sub ButtonR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonR.Click
        If IsShiftMode() Then
            AddText("R")
        Else
            AddText("r")
        End If
    End Sub

    Private Sub ButtonT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonT.Click
        If IsShiftMode() Then
            AddText("T")
        Else
            AddText("t")
        End If
    End Sub
    Private Sub ButtonY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonY.Click
        If IsShiftMode() Then
            AddText("Y")
        Else
            AddText("y")
        End If
    End Sub

    Private Sub ButtonU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonU.Click
        If IsShiftMode() Then
            AddText("U")
        Else
            AddText("u")
        End If
    End Sub

    Private Sub ButtonI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonI.Click
        If IsShiftMode() Then
            AddText("I")
        Else
            AddText("i")
        End If
    End Sub

    Private Sub ButtonO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonO.Click
        If IsShiftMode() Then
            AddText("O")
        Else
            AddText("o")
        End If
    End Sub

    Private Sub ButtonP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonP.Click
        If IsShiftMode() Then
            AddText("P")
        Else
            AddText("p")
        End If
    End Sub

    ''' <summary>
    ''' Bracket keys follow Shift only: "{" when shifted, "[" otherwise, regardless of Caps Lock.
    ''' </summary>
    Private Sub ButtonLeftBracket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLeftBracket.Click
        If m_Shift Then
            AddText("{")
        Else
            AddText("[")
        End If
    End Sub

    Private Sub ButtonRightBracket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRightBracket.Click
        If m_Shift Then
            AddText("}")
        Else
            AddText("]")
        End If
    End Sub

    ''' <summary>
    ''' "\" has no escape meaning in a Visual Basic string literal, so the unshifted character is a
    ''' single backslash.
    ''' </summary>
    Private Sub ButtonBackslash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBackslash.Click
        If m_Shift Then
            AddText("|")
        Else
            AddText("\")
        End If
    End Sub
#End Region

#Region " Row4 "
    ''' <summary>
    ''' Same pattern as the row above. The case comes from IsShiftMode, and Shift is released by
    ''' AddText after one letter.
    ''' </summary>
    Private Sub ButtonA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonA.Click
        If IsShiftMode() Then
            AddText("A")
        Else
            AddText("a")
        End If
    End Sub

    Private Sub ButtonS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonS.Click
        If IsShiftMode() Then
            AddText("S")
        Else
            AddText("s")
        End If
    End Sub

    Private Sub ButtonD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonD.Click
        If IsShiftMode() Then
            AddText("D")
        Else
            AddText("d")
        End If
    End Sub

    Private Sub ButtonF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonF.Click
        If IsShiftMode() Then
            AddText("F")
        Else
            AddText("f")
        End If
    End Sub

    Private Sub ButtonG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonG.Click
        If IsShiftMode() Then
            AddText("G")
        Else
            AddText("g")
        End If
    End Sub

    Private Sub ButtonH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonH.Click
        If IsShiftMode() Then
            AddText("H")
        Else
            AddText("h")
        End If
    End Sub
    Private Sub ButtonJ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonJ.Click
        If IsShiftMode() Then
            AddText("J")
        Else
            AddText("j")
        End If
    End Sub

    Private Sub ButtonK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonK.Click
        If IsShiftMode() Then
            AddText("K")
        Else
            AddText("k")
        End If
    End Sub
    Private Sub ButtonL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonL.Click
        If IsShiftMode() Then
            AddText("L")
        Else
            AddText("l")
        End If
    End Sub
    ''' <summary>
    ''' Punctuation keys follow Shift only: ":" when shifted, ";" otherwise.
    ''' </summary>
    Private Sub ButtonSemiColon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSemiColon.Click
        If m_Shift Then
            AddText(":")
        Else
            AddText(";")
        End If
    End Sub

    ''' <summary>
    ''' Shifted this appends a double quote and unshifted an apostrophe.
    ''' </summary>
    Private Sub ButtonQuote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonQuote.Click
        If m_Shift Then
            ' In Visual Basic a doubled quote inside a literal stands for one quote character, so
            ' this appends a single '"'.
            AddText("""")
        Else
            AddText("'")
        End If
    End Sub
#End Region

#Region " Row 5 "
    ''' <summary>
    ''' Bottom-row letters use the same Caps Lock and Shift combination as the other letter rows.
    ''' </summary>
    Private Sub ButtonZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonZ.Click
        If IsShiftMode() Then
            AddText("Z")
        Else
            AddText("z")
        End If
    End Sub

    Private Sub ButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX.Click
        If IsShiftMode() Then
            AddText("X")
        Else
            AddText("x")
        End If
    End Sub

    Private Sub ButtonC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonC.Click
        If IsShiftMode() Then
            AddText("C")
        Else
            AddText("c")
        End If
    End Sub

    Private Sub ButtonV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonV.Click
        If IsShiftMode() Then
            AddText("V")
        Else
            AddText("v")
        End If
    End Sub

    Private Sub ButtonB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonB.Click
        If IsShiftMode() Then
            AddText("B")
        Else
            AddText("b")
        End If
    End Sub

    Private Sub ButtonN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonN.Click
        If IsShiftMode() Then
            AddText("N")
        Else
            AddText("n")
        End If
    End Sub
    Private Sub ButtonM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonM.Click
        If IsShiftMode() Then
            AddText("M")
        Else
            AddText("m")
        End If
    End Sub
    ''' <summary>
    ''' Unshifted this appends a comma. The "&lt;" in the button's name is the shifted character.
    ''' </summary>
    Private Sub ButtonLessThan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLessThan.Click
        If m_Shift Then
            AddText("<")
        Else
            AddText(",")
        End If
    End Sub

    ''' <summary>
    ''' Unshifted this appends a period, and shifted it appends "&gt;".
    ''' </summary>
    Private Sub ButtonGreaterThan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGreaterThan.Click
        If m_Shift Then
            AddText(">")
        Else
            AddText(".")
        End If
    End Sub

    ''' <summary>
    ''' Unshifted this appends "/", and shifted it appends "?".
    ''' </summary>
    Private Sub ButtonQuestionMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonQuestionMark.Click
        If m_Shift Then
            AddText("?")
        Else
            AddText("/")
        End If
    End Sub
#End Region

#Region " Row 6 "
    ''' <summary>
    ''' Appends one space. Like every AddText call, it clears a pending Shift even though a space
    ''' has no shifted form.
    ''' </summary>
    Private Sub ButtonSpace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSpace.Click
        AddText(" ")
    End Sub
#End Region


End Class
