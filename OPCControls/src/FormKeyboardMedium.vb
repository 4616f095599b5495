''' <summary>
''' An on-screen keyboard form that builds a string in TextBoxValue one button press at a time.
''' Every character key sends its character through AddText, which appends it and then clears a
''' one-shot shift, so shift affects only the next character typed. Two flags hold the state.
''' m_Shift is toggled by either shift button, and m_CapLocks is toggled by its own button. Letter
''' keys combine both flags through IsShiftMode, while digit and punctuation keys read only m_Shift.
''' Button colours mirror the flags: lime when a flag is on, the system control colour when it is
''' off.
''' </summary>
Public Class FormKeyboardMedium

    ''' <summary>
    ''' Caps lock starts on, so letters come out upper-case until the caps lock button is pressed
    ''' once.
    ''' </summary>
    Private m_CapLocks As Boolean = True
    ''' <summary>
    ''' One-shot shift: set by a shift button and cleared by AddText after the next character, so it
    ''' never carries over to a second key.
    ''' </summary>
    Private m_Shift As Boolean = False

    Private Sub ButtonCapLocks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCapLocks.Click
        ' Only the flag and this button's colour change; text already typed keeps its case, and a
        ' pending shift stays pending.
        m_CapLocks = Not m_CapLocks
        If m_CapLocks Then
            ButtonCapLocks.BackColor = Color.Lime
        Else
            ButtonCapLocks.BackColor = SystemColors.Control
        End If
    End Sub

    ''' <summary>
    ''' Acts as an exclusive-or of the two flags, so shift inverts whatever caps lock gives. With
    ''' caps on and shift on it returns False (lower-case), and with caps off and shift on it
    ''' returns True; without shift it simply follows caps lock.
    ''' </summary>
    Private Function IsShiftMode() As Boolean
        If m_Shift Then
            Return Not m_CapLocks
        End If

        Return m_CapLocks
    End Function

    Private Sub ButtonShiftLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShiftLeft.Click
        ' Both shift buttons toggle the same flag, so pressing left then right cancels the shift
        ' rather than keeping it on.
        m_Shift = Not m_Shift
        SetShiftButtons()
    End Sub

    Private Sub ButtonShiftRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShiftRight.Click
        m_Shift = Not m_Shift
        SetShiftButtons()
    End Sub

    ''' <summary>
    ''' Paints both shift buttons from m_Shift so they always show the same state; it must run after
    ''' every change to m_Shift or the colours fall out of step with the flag.
    ''' </summary>
    Private Sub SetShiftButtons()
        If m_Shift Then
            ButtonShiftLeft.BackColor = Color.Lime
            ButtonShiftRight.BackColor = Color.Lime
        Else
            ButtonShiftLeft.BackColor = SystemColors.Control
            ButtonShiftRight.BackColor = SystemColors.Control
        End If
    End Sub

    Private Sub ButtonBackspace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBackspace.Click
        ' Guard for empty text: Remove with a start index of -1 would throw
        ' ArgumentOutOfRangeException.
        If TextBoxValue.Text.Length > 0 Then
            ' Drops only the last character; unlike AddText it leaves a pending shift in place.
            TextBoxValue.Text = TextBoxValue.Text.Remove(TextBoxValue.Text.Length - 1, 1)
        End If
    End Sub

    Private Sub ButtonClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClear.Click
        ' Clearing resets only the text; the shift and caps lock flags keep their current values.
        TextBoxValue.Text = ""
    End Sub

    ''' <summary>
    ''' Each key handler reads m_Shift before it calls this, so the character is chosen while shift
    ''' is still set. Only after appending is shift cleared, which gives the one-keystroke
    ''' behaviour.
    ''' </summary>
    Private Sub AddText(ByVal TextToAdd As String)
        TextBoxValue.Text &= TextToAdd

        ' The buttons are repainted only when shift was actually on, which avoids needless colour
        ' updates on ordinary keys.
        If m_Shift Then
            m_Shift = False
            SetShiftButtons()
        End If
    End Sub

    Private Sub ButtonTilda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTilda.Click
        ' Symbol and digit keys test m_Shift directly and ignore caps lock, so with caps on and no
        ' shift this still yields the backquote, not the tilde.
        If m_Shift Then
            AddText("~")
        Else
            AddText("`")
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Number row: shift selects the symbol printed above the digit, e.g. shift with 1 gives
        ' "!", and plain 1 gives "1".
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

    Private Sub ButtonMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMinus.Click
        If m_Shift Then
            AddText("_")
        Else
            AddText("-")
        End If
    End Sub

    Private Sub ButtonPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPlus.Click
        ' Unshifted this key types "=", and shifted it types "+".
        If m_Shift Then
            AddText("+")
        Else
            AddText("=")
        End If
    End Sub

    Private Sub ButtonTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTab.Click
        ' Tab appends five spaces rather than a tab character. Because it goes through AddText, it
        ' also uses up a pending shift.
        AddText("     ")
    End Sub

    Private Sub ButtonQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonQ.Click
        ' Letter keys go through IsShiftMode so caps lock and shift combine. For example, caps on
        ' with no shift gives "Q", and caps on with shift gives "q".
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

    Private Sub ButtonLeftBracket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLeftBracket.Click
        ' Bracket keys follow shift only: "{" when shifted, "[" otherwise.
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

    Private Sub ButtonBackslash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBackslash.Click
        ' Shifted gives the vertical bar and unshifted the backslash; a lone backslash needs no
        ' escaping in a VB string literal.
        If m_Shift Then
            AddText("|")
        Else
            AddText("\")
        End If
    End Sub


    ''' <summary>
    ''' Home row letters, resolved through IsShiftMode like the top row.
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

    Private Sub ButtonSemiColon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSemiColon.Click
        ' Shift only, not caps lock: ":" when shifted, ";" otherwise.
        If m_Shift Then
            AddText(":")
        Else
            AddText(";")
        End If
    End Sub

    Private Sub ButtonQuote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonQuote.Click
        If m_Shift Then
            ' A doubled quote inside a VB string literal is one double-quote character, so this
            ' appends a single '"'.
            AddText("""")
        Else
            AddText("'")
        End If
    End Sub

    Private Sub ButtonZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonZ.Click
        ' Bottom row letters, resolved through IsShiftMode like the other letter rows.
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

    Private Sub ButtonLessThan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLessThan.Click
        ' Despite the name, this key types "," unless shift is set, in which case it types "<".
        If m_Shift Then
            AddText("<")
        Else
            AddText(",")
        End If
    End Sub

    Private Sub ButtonGreaterThan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGreaterThan.Click
        ' Types "." normally and ">" only while shift is set.
        If m_Shift Then
            AddText(">")
        Else
            AddText(".")
        End If
    End Sub

    Private Sub ButtonQuestionMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonQuestionMark.Click
        ' Types "/" normally and "?" only while shift is set.
        If m_Shift Then
            AddText("?")
        Else
            AddText("/")
        End If
    End Sub

    Private Sub ButtonSpace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSpace.Click
        ' Space has no shifted form, but it still passes through AddText, so pressing it clears
        ' any pending shift.
        AddText(" ")
    End Sub

End Class
