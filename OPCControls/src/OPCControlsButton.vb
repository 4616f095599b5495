Imports System.Math
Imports System.ComponentModel
Imports ModuleOPCSystems
Imports System.Security.Cryptography

''' <summary>
''' Each instance adds tag-driven behaviour to a standard Button. Path properties name the tags, and
''' StartRuntime registers them with ModuleOPCSystems under a per-instance GUID. UpdateValues and
''' SetValues carry each update onto the UI thread, and SetFinalValues maps it onto Text, Tag, the
''' two colours, Enabled, Visible, ImageIndex, position and size. The Click, MouseDown and MouseUp
''' handlers send values back through ModuleOPCSystems.WriteTags. The toolbox shows the ordinary
''' Button icon for this control.
''' </summary>
<ToolboxBitmap(GetType(System.Windows.Forms.Button))> _
Public Class OPCControlsButton
    Inherits System.Windows.Forms.Button

#Region " Constructors & Destructors "

    ''' <summary>
    ''' Field initializers, including both delegates, run right after MyBase.New, so they exist when
    ''' Init registers. InitializeComponent creates the components container before that.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Code that creates the button, such as designer-generated form code, assigns the OPC
        ' properties one by one after this constructor returns. Each path setter calls
        ' StartRuntime again with the whole current list under the one GUID made in Init, so the
        ' last assignment leaves the complete set of paths registered.
        Init()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' The getter always returns True, which equals the DefaultValue, so the designer never writes
    ''' this property. Assignments are accepted and discarded.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(True), _
     Description("SyncConnection property always enabled.")> _
    Public Property SyncConnection() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            'Do Nothing, This Statement Required for Addin Controls for backwards compatibility with OPC Systems Tag Browser
        End Set
    End Property

    ''' <summary>
    ''' Setting the path re-registers the control at once. Click, MouseDown and MouseUp write to
    ''' whatever path this field holds when they start.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter to Set if SetValueOPCSystems is enabled when Button is Clicked"), _
     DefaultValue("")> _
    Public Property [SetValueOPCSystems_Tag]() As String
        Get
            Return m_SetValueTagPath
        End Get
        Set(ByVal Value As String)
            ' The new path is stored before StartRuntime builds its list, so the registration
            ' includes it. Unlike the display paths, no placeholder is applied here, and
            ' m_LastSetValue and its quality are left as they were. Both change only when an
            ' update arrives whose path equals the new value, so until then the toggle modes read
            ' the previous path's last reading.
            m_SetValueTagPath = Value
            ' Re-registers the full list under the same GUID. Clearing this path to "" drops it
            ' from the list. If no other path is set either, nothing is registered at all, because
            ' StartRuntime skips AddControlGUID for an empty list.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Master switch for all writes from Click, MouseDown and MouseUp. With it False, the button
    ''' only displays values.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("Enable Setting Value of SetValueOPCSystems_Tag with Value on Button Click"), _
     DefaultValue(False)> _
    Public Property [SetValueOPCSystems]() As Boolean
        Get
            Return m_SetValue
        End Get
        Set(ByVal Value As Boolean)
            ' Only stored, with no StartRuntime call. ListOfTagPaths tests only the path, so the
            ' set-value path is subscribed whether writing is on or off. m_LastSetValue therefore
            ' keeps tracking the tag, and a toggle works at the first click after writing is
            ' switched on.
            m_SetValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Designer convention: ShouldSerializeX replaces a DefaultValue attribute for
    ''' SetValueOPCSystemsDataType. LogicalDiscrete must equal the field initializer, or a form
    ''' reloaded from designer code gets a different value than was set.
    ''' </summary>
    Public Function ShouldSerializeSetValueOPCSystemsDataType() As Boolean

        ' The comparison is on the enum value, so LogicalDiscrete chosen on purpose looks the same
        ' as the untouched default and is left out of designer code. On reload the field
        ' initializer restores the same value, so nothing is lost.
        If m_SetValueDataType = DataTypeTypes.LogicalDiscrete Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Selects how Click obtains the value: a fixed value, a fixed value behind a confirm or yes/no
    ''' dialog, or a value entered on a keypad or keyboard. MouseDown and MouseUp act only for
    ''' LogicalDiscrete with a WhileDown mode.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("Data Type to Write when SetValueOPCSystems is Enabled and Button is Clicked")> _
    Public Property [SetValueOPCSystemsDataType]() As DataTypeTypes
        Get
            Return m_SetValueDataType
        End Get
        Set(ByVal Value As DataTypeTypes)
            ' Stored with no re-registration. The data type changes only what Click, MouseDown and
            ' MouseUp do, not which paths are subscribed. Each handler reads this field when its
            ' event starts.
            m_SetValueDataType = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by FloatNumber, FloatNumberConfirm and FloatNumberYesNo.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(0.0#), _
     Description("Float Value to Write when Button is Clicked")> _
    Public Property [SetValueOPCSystemsFloatValue]() As Double
        Get
            Return m_SetValueFloatValue
        End Get
        Set(ByVal Value As Double)
            ' Read at the moment of the click, so a new value applies to the next click.
            ' FloatNumberConfirm shows it with plain ToString, independent of
            ' TextOPCSystemsFormatFloat.
            m_SetValueFloatValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by IntegerNumber, IntegerNumberConfirm and IntegerNumberYesNo.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(0), _
     Description("Integer Value to Write when Button is Clicked")> _
    Public Property [SetValueOPCSystemsIntegerValue]() As Integer
        Get
            Return m_SetValueIntegerValue
        End Get
        Set(ByVal Value As Integer)
            ' Boxed as Int32 when written. IntegerNumberConfirm shows it with plain ToString, so
            ' -3 appears as "Change Value to -3".
            m_SetValueIntegerValue = Value
        End Set
    End Property

    ''' <summary>
    ''' ToggleValue equals the field initializer, so only other choices are written to designer
    ''' code.
    ''' </summary>
    Public Function ShouldSerializeSetValueOPCSystemsDiscreteValue() As Boolean

        ' Same pattern as the data type. ToggleValue set on purpose is treated as the default and
        ' left out of designer code, and the field initializer restores it on reload.
        If m_SetValueBooleanValue = SetDiscreteTypes.ToggleValue Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Takes effect only when SetValueOPCSystemsDataType is LogicalDiscrete.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("Boolean Value to Write when Button is Clicked or Selected")> _
    Public Property [SetValueOPCSystemsDiscreteValue]() As SetDiscreteTypes
        Get
            Return m_SetValueBooleanValue
        End Get
        Set(ByVal Value As SetDiscreteTypes)
            ' Stored only. Click reads this field for the LogicalDiscrete branch, and MouseDown
            ' and MouseUp read it again at each press and release. If it changes from
            ' WhileDownTrue to SetToTrue between press and release, the press writes True and the
            ' release writes nothing.
            m_SetValueBooleanValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by TextString, TextStringConfirm and TextStringYesNo, and written as is, empty
    ''' included.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(""), _
     Description("String Value to Write when Button is Clicked")> _
    Public Property [SetValueOPCSystemsStringValue]() As String
        Get
            Return m_SetValueStringValue
        End Get
        Set(ByVal Value As String)
            m_SetValueStringValue = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, every write from this button uses the WriteTags overload that also carries the
    ''' event description, priority and group below.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(False), _
     Description("Enable Operator Event")> _
        Public Property [SetValueOperatorEvent]() As Boolean
        Get
            Return m_SetValueOperatorEvent
        End Get
        Set(ByVal Value As Boolean)
            ' Read when a write is made, after any dialog has closed. The description, priority
            ' and group fields are copied into one-element arrays at that moment, so edits made
            ' while a dialog is open reach the event.
            m_SetValueOperatorEvent = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied into EventDescriptionArray(0) at every write while SetValueOperatorEvent is True.
    ''' With the default "", the event carries an empty description. The text is passed as set, with
    ''' no formatting and no value inserted into it.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(""), _
     Description("Description for Operator Event")> _
    Public Property [SetValueOperatorEventDescription]() As String
        Get
            Return m_SetValueOperatorEventDescription
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied into EventPriorityArray(0) at each write while SetValueOperatorEvent is True. No
    ''' range check is made here, so any Integer, zero and negative numbers included, goes to
    ''' WriteTags as it is.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(0), _
     Description("Priority for Operator Event")> _
    Public Property [SetValueOperatorEventPriority]() As Integer
        Get
            Return m_SetValueOperatorEventPriority
        End Get
        Set(ByVal Value As Integer)
            m_SetValueOperatorEventPriority = Value
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValue must match the field initializer "Operator Events", or the designer writes
    ''' the group even when it was never changed.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue("Operator Events"), _
     Description("Group Name for Operator Event")> _
    Public Property [SetValueOperatorEventGroup]() As String
        Get
            Return m_SetValueOperatorEventGroup
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' At runtime a changed path shows the bad-quality text until the new path delivers a value.
    ''' Value = m_TextTagPath treats Nothing and "" alike.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for Text Property"), _
     DefaultValue("")> _
     Public Property [TextOPCSystems_Tag]() As String
        Get
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_TextTagPath) Then
                If Not (IsDesignerHosted) Then Me.Text = m_TextBadQualityText
            End If
            m_TextTagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Shown for bad quality and also when formatting throws.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue("?????"), _
     Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality")> _
    Public Property [TextOPCSystemsBadQualityText]() As String
        Get
            Return m_TextBadQualityText
        End Get
        Set(ByVal Value As String)
            m_TextBadQualityText = Value
            ' Changing the placeholder does not touch the current Text. A button already showing
            ' the old placeholder keeps it until the next bad or failed update for the text path,
            ' when SetFinalValues writes the new one.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Applied to Double and Single values through ToString(format).
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue("0.000"), _
     Description("Format Text to display when TextOPCSystems_Tag value is a Float number")> _
    Public Property [TextOPCSystemsFormatFloat]() As String
        Get
            Return m_TextFormatFloat
        End Get
        Set(ByVal Value As String)
            m_TextFormatFloat = Value
            ' StartRuntime only re-registers; nothing here redraws Text. SetFinalValues applies
            ' the new format at the next good Double or Single update for the text path. Example:
            ' changing "0.000" to "0.0" turns a following 3.14159 into "3.1".
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Shared by every integer width from SByte to ULong.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue("0"), _
     Description("Format Text to display when TextOPCSystems_Tag value is an Integer number")> _
    Public Property [TextOPCSystemsFormatInteger]() As String
        Get
            Return m_TextFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TextFormatInteger = Value
            ' Applied at the next update of any integer width. A custom format such as "#,##0"
            ' groups thousands, so 1234567 becomes "1,234,567" in a culture that groups with
            ' commas.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Also labels the confirm dialog for SetToTrueConfirm and for ToggleValueConfirm when it will
    ''' write True.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue("True"), _
     Description("Text to display when TextOPCSystems_Tag value is a Boolean and True")> _
    Public Property [TextOPCSystemsFormatBooleanTrue]() As String
        Get
            Return m_TextFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanTrue = Value
            ' The confirm prompt picks up the new word at the next click. The button's Text
            ' changes only at the next Boolean update of the text path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Also labels the confirm dialog for SetToFalseConfirm and for ToggleValueConfirm when it will
    ''' write False.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue("False"), _
     Description("Text to display when TextOPCSystems_Tag value is a Boolean and False")> _
    Public Property [TextOPCSystemsFormatBooleanFalse]() As String
        Get
            Return m_TextFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanFalse = Value
            ' As with the True word, Text keeps the old word until the next Boolean update of the
            ' text path arrives.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Passed to String.Format with the value as argument 0.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue("{0}"), _
     Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text.")> _
    Public Property [TextOPCSystemsFormatString]() As String
        Get
            Return m_TextFormatString
        End Get
        Set(ByVal Value As String)
            m_TextFormatString = Value
            ' This is standard composite formatting. "{0,8}" right-aligns the text in eight
            ' characters, and literal braces must be doubled, so "{{{0}}}" with "A" gives "{A}".
            ' The new format is applied at the next string update.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' When True, the timestamp replaces the value, and bad quality no longer shows the bad-quality
    ''' text.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(False), _
     Description("Show Date and Time of value instead of value in Text property")> _
    Public Property [TextShowTimeStamp]() As Boolean
        Get
            Return m_TextShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TextShowTimeStamp = Value
            ' Switching the mode does not redraw Text. Whichever mode is set when the next update
            ' for the text path arrives decides whether the value or its timestamp is shown.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The format is applied to the TimeStamp delivered with each update, not to the local clock.
    ''' The default gives month, day and four-digit year, then 24-hour time with three digits of
    ''' milliseconds from "fff".
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), _
     Description("Format of Date and Time of value when TextShowTimeStamp is set to True")> _
    Public Property [TextShowTimeStampFormat]() As String
        Get
            Return m_TextShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TextShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Slot 1 of the BackColor cascade. A change at runtime paints the bad-quality colour and marks
    ''' slot 1 bad until the new path reports.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for BackColor Property"), _
     DefaultValue("")> _
     Public Property [BackColorOPCSystems_Tag]() As String
        Get
            Return m_BackColorTagPath
        End Get
        Set(ByVal Value As String)
            ' The old path is compared before it is overwritten. Assigning the same path again
            ' therefore keeps the current BackColor and slot 1 state instead of flashing the
            ' bad-quality colour.
            If Not (Value = m_BackColorTagPath) Then
                If Not (IsDesignerHosted) Then
                    Me.BackColor = m_BackColorBadQualityColor
                    ' Without clearing the flag, the next cascade run would still use the old
                    ' path's last good reading for slot 1, and any other BackColor slot's update
                    ' can trigger that run. With the flag cleared, slot 1 counts as bad until the
                    ' new path delivers a good value.
                    m_BackgroundTagV01Quality = False
                End If
            End If
            m_BackColorTagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Lime must match the initializer of m_BackColorTrue. Color.Equals also compares whether a
    ''' colour is named, so an unnamed colour with Lime's ARGB is still written to designer code.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean

        If m_BackColorTrue.Equals(Color.Lime) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Shown when slot 1 has good quality and a true value.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("BackColor when BackColorOPCSystems_Tag value is True")> _
    Public Property [BackColorOPCSystemsTrue]() As Color
        Get
            Return m_BackColorTrue
        End Get
        Set(ByVal Value As Color)
            m_BackColorTrue = Value
            ' Re-registration only; the current BackColor is not repainted. The new colour appears
            ' the next time the cascade runs, which happens only when an update for one of the
            ' five BackColor paths arrives.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Red must match the initializer of m_BackColorFalse.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean

        If m_BackColorFalse.Equals(Color.Red) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Shown when every configured slot has good quality and a false value.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("BackColor when BackColorOPCSystems_Tag value is False")> _
    Public Property [BackColorOPCSystemsFalse]() As Color
        Get
            Return m_BackColorFalse
        End Get
        Set(ByVal Value As Color)
            m_BackColorFalse = Value
            ' With every BackColor path blank, no update matches, so the cascade never runs and
            ' BackColor stays as designed. The False colour then never appears.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Yellow must match the initializer of m_BackColorBadQualityColor.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean

        If m_BackColorBadQualityColor.Equals(Color.Yellow) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Shown when the first configured slot reached in priority order has bad quality or has not
    ''' reported yet.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("BackColor when BackColorOPCSystems_Tag Quality is Bad")> _
    Public Property [BackColorOPCSystemsBadQualityColor]() As Color
        Get
            Return m_BackColorBadQualityColor
        End Get
        Set(ByVal Value As Color)
            m_BackColorBadQualityColor = Value
            ' Each BackColor path setter also paints this colour directly at runtime. A changed
            ' colour therefore applies at the next path change as well as at the next bad reading.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Slot 2 is consulted only when slot 1 is blank, or good and false. A change at runtime paints
    ''' the bad-quality colour and marks slot 2 bad until it reports.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority"), _
     DefaultValue("")> _
     Public Property [BackColorV02OPCSystems_Tag]() As String
        Get
            Return m_BackColorV02TagPath
        End Get
        Set(ByVal Value As String)
            ' Same check as slot 1: only a real change of path applies the placeholder colour.
            If Not (Value = m_BackColorV02TagPath) Then
                If Not (IsDesignerHosted) Then
                    Me.BackColor = m_BackColorBadQualityColor
                    ' Only slot 2's flag is cleared and slot 1 keeps its state, yet the whole
                    ' BackColor takes the bad-quality colour at once. It stays that way until a
                    ' BackColor update runs the cascade. If slot 1 is then good and true, slot 1's
                    ' colour is shown even though slot 2 is still bad.
                    m_BackgroundTagV02Quality = False
                End If
            End If
            m_BackColorV02TagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Every lower slot also defaults to Lime, the same as slot 1. With unchanged colours a true
    ''' slot 2 looks exactly like a true slot 1, and only a changed colour tells the slots apart on
    ''' screen.
    ''' </summary>
    Public Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean

        If m_BackColorV02True.Equals(Color.Lime) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Chosen only when slot 1 is blank, or good and false, and slot 2 is good and true.
    ''' </summary>
    <Category("OPC Systems"), _
     Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property [BackColorV02OPCSystemsTrue]() As Color
        Get
            Return m_BackColorV02True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV02True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Slot 3 is consulted only when slots 1 and 2 are each blank, or good and false.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority"), _
     DefaultValue("")> _
     Public Property [BackColorV03OPCSystems_Tag]() As String
        Get
            Return m_BackColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_BackColorV03TagPath) Then
                If Not (IsDesignerHosted) Then
                    Me.BackColor = m_BackColorBadQualityColor
                    ' Slot 3's flag is cleared while slots 1 and 2 keep theirs. The placeholder
                    ' colour holds until the next BackColor update recomputes the cascade.
                    m_BackgroundTagV03Quality = False
                End If
            End If
            m_BackColorV03TagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Lime again, matching the initializer of m_BackColorV03True.
    ''' </summary>
    Public Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean

        If m_BackColorV03True.Equals(Color.Lime) Then
            Return False
        Else
            Return True
        End If

    End Function

    <Category("OPC Systems"), _
     Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property [BackColorV03OPCSystemsTrue]() As Color
        Get
            Return m_BackColorV03True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV03True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Slot 4 is consulted only when slots 1 to 3 are each blank, or good and false.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority"), _
     DefaultValue("")> _
     Public Property [BackColorV04OPCSystems_Tag]() As String
        Get
            Return m_BackColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_BackColorV04TagPath) Then
                If Not (IsDesignerHosted) Then
                    Me.BackColor = m_BackColorBadQualityColor
                    ' Slot 4's flag is cleared while slots 1 to 3 keep theirs.
                    m_BackgroundTagV04Quality = False
                End If
            End If
            m_BackColorV04TagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Lime, matching the initializer of m_BackColorV04True.
    ''' </summary>
    Public Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean

        If m_BackColorV04True.Equals(Color.Lime) Then
            Return False
        Else
            Return True
        End If

    End Function

    <Category("OPC Systems"), _
     Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property [BackColorV04OPCSystemsTrue]() As Color
        Get
            Return m_BackColorV04True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV04True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Slot 5 is consulted only when slots 1 to 4 are each blank, or good and false.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority"), _
     DefaultValue("")> _
     Public Property [BackColorV05OPCSystems_Tag]() As String
        Get
            Return m_BackColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_BackColorV05TagPath) Then
                If Not (IsDesignerHosted) Then
                    Me.BackColor = m_BackColorBadQualityColor
                    ' Slot 5's flag is cleared while slots 1 to 4 keep theirs. Slot 5 is the last
                    ' slot the cascade can reach before it falls back to the False colour.
                    m_BackgroundTagV05Quality = False
                End If
            End If
            m_BackColorV05TagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Lime, matching the initializer of m_BackColorV05True.
    ''' </summary>
    Public Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean

        If m_BackColorV05True.Equals(Color.Lime) Then
            Return False
        Else
            Return True
        End If

    End Function

    <Category("OPC Systems"), _
     Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property [BackColorV05OPCSystemsTrue]() As Color
        Get
            Return m_BackColorV05True
        End Get
        Set(ByVal Value As Color)
            m_BackColorV05True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A change at runtime applies the bad-quality Enabled state until the new path reports.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for Enabled Property"), _
     DefaultValue("")> _
     Public Property [EnabledOPCSystems_Tag]() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_EnabledTagPath) Then
                ' Applied at once at runtime. With the default True, a path change enables the
                ' button until the new path reports.
                If Not (IsDesignerHosted) Then Me.Enabled = m_EnabledBadQualityEnabled
            End If
            m_EnabledTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Also applied when the value cannot be read as true or false.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(True), _
     Description("Enabled when EnabledOPCSystems_Tag Quality is Bad")> _
    Public Property [EnabledOPCSystemsBadQualityEnabled]() As Boolean
        Get
            Return m_EnabledBadQualityEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledBadQualityEnabled = Value
            ' The current Enabled state is not changed here. The new setting applies at the next
            ' bad or unreadable update of the Enabled path, or at the next path change.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Example: with False, a reading of 1 disables the button and 0 enables it.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(True), _
     Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable Button when EnabledOPCSystems_Tag is False.")> _
    Public Property [EnabledOPCSystemsOnTrue]() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledOnTrue = Value
            ' Takes effect at the next update of the Enabled path; the current state is left as it
            ' is.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Slot 1 of the ForeColor cascade. A change at runtime paints the bad-quality fore colour and
    ''' marks slot 1 bad until it reports.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for ForeColor Property"), _
     DefaultValue("")> _
     Public Property [ForeColorOPCSystems_Tag]() As String
        Get
            Return m_ForeColorTagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_ForeColorTagPath) Then
                If Not (IsDesignerHosted) Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    ' Clearing slot 1's ForeColor flag stops another ForeColor slot's update from
                    ' bringing back the old path's reading. Slot 1 counts as bad until the new
                    ' path sends a good value.
                    m_ForeColorTagV01Quality = False
                End If
            End If
            m_ForeColorTagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' DarkGreen must match the initializer of m_ForeColorTrue; the same applies to the other
    ''' ForeColor defaults below.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsTrue() As Boolean

        If m_ForeColorTrue.Equals(Color.DarkGreen) Then
            Return False
        Else
            Return True
        End If

    End Function

    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorOPCSystems_Tag value is True")> _
    Public Property [ForeColorOPCSystemsTrue]() As Color
        Get
            Return m_ForeColorTrue
        End Get
        Set(ByVal Value As Color)
            m_ForeColorTrue = Value
            ' Not repainted here. The ForeColor cascade uses the new colour when an update for any
            ' of the five ForeColor paths next arrives.
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorOPCSystemsFalse() As Boolean

        If m_ForeColorFalse.Equals(Color.DarkRed) Then
            Return False
        Else
            Return True
        End If

    End Function

    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorOPCSystems_Tag value is False")> _
    Public Property [ForeColorOPCSystemsFalse]() As Color
        Get
            Return m_ForeColorFalse
        End Get
        Set(ByVal Value As Color)
            m_ForeColorFalse = Value
            ' Reached only when every configured ForeColor slot the cascade reaches is good and
            ' false. With all ForeColor paths blank, the designed ForeColor stays.
            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorOPCSystemsBadQualityColor() As Boolean

        If m_ForeColorBadQualityColor.Equals(Color.Gray) Then
            Return False
        Else
            Return True
        End If

    End Function

    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorOPCSystems_Tag Quality is Bad")> _
    Public Property [ForeColorOPCSystemsBadQualityColor]() As Color
        Get
            Return m_ForeColorBadQualityColor
        End Get
        Set(ByVal Value As Color)
            m_ForeColorBadQualityColor = Value
            ' Each ForeColor path setter also paints this colour at once at runtime.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' ForeColor slot 2 is consulted only when slot 1 is blank, or good and false.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for ForeColor Property 2nd Priority"), _
     DefaultValue("")> _
     Public Property [ForeColorV02OPCSystems_Tag]() As String
        Get
            Return m_ForeColorV02TagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_ForeColorV02TagPath) Then
                If Not (IsDesignerHosted) Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    ' Only slot 2's ForeColor flag is cleared, but the whole ForeColor takes the
                    ' bad-quality colour until the next ForeColor update recomputes the cascade.
                    m_ForeColorTagV02Quality = False
                End If
            End If
            m_ForeColorV02TagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' DarkGreen, the same default as slot 1. Unchanged lower slots therefore look identical to
    ''' slot 1 when true.
    ''' </summary>
    Public Function ShouldSerializeForeColorV02OPCSystemsTrue() As Boolean

        If m_ForeColorV02True.Equals(Color.DarkGreen) Then
            Return False
        Else
            Return True
        End If

    End Function

    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property [ForeColorV02OPCSystemsTrue]() As Color
        Get
            Return m_ForeColorV02True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV02True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' ForeColor slot 3 is consulted only when slots 1 and 2 are each blank, or good and false.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for ForeColor Property 3rd Priority"), _
     DefaultValue("")> _
     Public Property [ForeColorV03OPCSystems_Tag]() As String
        Get
            Return m_ForeColorV03TagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_ForeColorV03TagPath) Then
                If Not (IsDesignerHosted) Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    ' Only slot 3's ForeColor flag is cleared; slots 1 and 2 keep theirs.
                    m_ForeColorTagV03Quality = False
                End If
            End If
            m_ForeColorV03TagPath = Value

            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorV03OPCSystemsTrue() As Boolean

        If m_ForeColorV03True.Equals(Color.DarkGreen) Then
            Return False
        Else
            Return True
        End If

    End Function

    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property [ForeColorV03OPCSystemsTrue]() As Color
        Get
            Return m_ForeColorV03True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV03True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' ForeColor slot 4 is consulted only when slots 1 to 3 are each blank, or good and false.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for ForeColor Property 4th Priority"), _
     DefaultValue("")> _
     Public Property [ForeColorV04OPCSystems_Tag]() As String
        Get
            Return m_ForeColorV04TagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_ForeColorV04TagPath) Then
                If Not (IsDesignerHosted) Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    ' Only slot 4's ForeColor flag is cleared; slots 1 to 3 keep theirs.
                    m_ForeColorTagV04Quality = False
                End If
            End If
            m_ForeColorV04TagPath = Value

            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorV04OPCSystemsTrue() As Boolean

        If m_ForeColorV04True.Equals(Color.DarkGreen) Then
            Return False
        Else
            Return True
        End If

    End Function

    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property [ForeColorV04OPCSystemsTrue]() As Color
        Get
            Return m_ForeColorV04True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV04True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' ForeColor slot 5 is consulted only when slots 1 to 4 are each blank, or good and false.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for ForeColor Property 5th Priority"), _
     DefaultValue("")> _
     Public Property [ForeColorV05OPCSystems_Tag]() As String
        Get
            Return m_ForeColorV05TagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_ForeColorV05TagPath) Then
                If Not (IsDesignerHosted) Then
                    Me.ForeColor = m_ForeColorBadQualityColor
                    ' Only slot 5's ForeColor flag is cleared; slots 1 to 4 keep theirs.
                    m_ForeColorTagV05Quality = False
                End If
            End If
            m_ForeColorV05TagPath = Value

            StartRuntime()
        End Set
    End Property

    Public Function ShouldSerializeForeColorV05OPCSystemsTrue() As Boolean

        If m_ForeColorV05True.Equals(Color.DarkGreen) Then
            Return False
        Else
            Return True
        End If

    End Function

    <Category("OPC Systems"), _
     Description("ForeColor when ForeColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property [ForeColorV05OPCSystemsTrue]() As Color
        Get
            Return m_ForeColorV05True
        End Get
        Set(ByVal Value As Color)
            m_ForeColorV05True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A change at runtime shows the bad-quality image index until the new path reports.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for ImageIndex Property"), _
     DefaultValue("")> _
     Public Property [ImageIndexOPCSystems_Tag]() As String
        Get
            Return m_ImageIndexTagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_ImageIndexTagPath) Then
                If Not (IsDesignerHosted) Then Me.ImageIndex = m_ImageIndexBadQualityIndex
            End If
            m_ImageIndexTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' -1 shows no image on a button.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(-1), _
     Description("ImageIndex when ImageIndexOPCSystems_TagPath Quality is Bad")> _
    Public Property [ImageIndexOPCSystemsBadQualityIndex]() As Integer
        Get
            Return m_ImageIndexBadQualityIndex
        End Get
        Set(ByVal Value As Integer)
            m_ImageIndexBadQualityIndex = Value
            ' Not applied to the image shown now. It is used at the next bad or failed update, or
            ' at the next path change.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Example with gain 0.1 and offset 0: a reading of 37 gives Int(3.7) = 3.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(1.0#), _
     Description("Gain Multiplied to ImageIndexOPCSystems_TagPath for final ImageIndex.  ImageIndex = Int(Gain * Value) + Offset")> _
    Public Property [ImageIndexOPCSystemsGain]() As Double
        Get
            Return m_ImageIndexGain
        End Get
        Set(ByVal Value As Double)
            ' Gain multiplies before Int, so a fractional gain groups readings. With gain 0.5,
            ' readings 0 to 9 give indexes 0, 0, 1, 1, 2, 2, 3, 3, 4, 4.
            m_ImageIndexGain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Added after Int, so it is never scaled.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(0), _
     Description("Offset Added to ImageIndexOPCSystems_Tag for final ImageIndex.  ImageIndex = Int(Gain * Value) + Offset")> _
    Public Property [ImageIndexOPCSystemsOffset]() As Integer
        Get
            Return m_ImageIndexOffset
        End Get
        Set(ByVal Value As Integer)
            ' Added as a whole number after Int. Example: offset -1 with gain 1 maps readings 1,
            ' 2, 3 to indexes 0, 1, 2.
            m_ImageIndexOffset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A change at runtime moves the button to the bad-quality X position until the new path
    ''' reports.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for Location.X Property"), _
     DefaultValue("")> _
     Public Property [Location_X_OPCSystems_Tag]() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_Location_X_TagPath) Then
                ' Left is set at once at runtime. The button jumps to the bad-quality X position
                ' when the path changes and stays there until the new path delivers a good value.
                If Not (IsDesignerHosted) Then Me.Left = m_Location_X_BadQualityPosition
            End If
            m_Location_X_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used on bad quality, on any conversion or range failure, and at a runtime path change. The
    ''' default 0 puts the button against the parent's left client edge.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(0), _
     Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad")> _
    Public Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_X_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            m_Location_X_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Example with gain 0.5 and offset 100: a reading of 301 gives Int(150.5) + 100 = 250.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(1.0#), _
     Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
     Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            ' A negative gain mirrors the motion. Gain -1 and offset 300 map a reading of 100 to
            ' Int(-100) + 300 = 200, and a reading of 50 to 250.
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Added after Int. Offset 50 with gain 1 maps a reading of 0 to Left 50.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(0), _
     Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
    Public Property Location_X_OPCSystemsOffset() As Integer
        Get
            Return m_Location_X_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Location_X_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A change at runtime moves the button to the bad-quality Y position until the new path
    ''' reports.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for Location.Y Property"), _
     DefaultValue("")> _
     Public Property [Location_Y_OPCSystems_Tag]() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_Location_Y_TagPath) Then
                ' Top is set at once at runtime, in the parent's client coordinates.
                If Not (IsDesignerHosted) Then Me.Top = m_Location_Y_BadQualityPosition
            End If
            m_Location_Y_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The default 0 puts the button at the parent's top client edge while the Y path is bad or
    ''' unreadable.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(0), _
     Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad")> _
    Public Property Location_Y_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_Y_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            m_Location_Y_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Example: gain 2.5, offset 0 and reading 7 give Int(17.5) = 17 for Top.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(1.0#), _
     Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
     Public Property Location_Y_OPCSystemsGain() As Double
        Get
            Return m_Location_Y_Gain
        End Get
        Set(ByVal Value As Double)
            m_Location_Y_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Added after Int, so it shifts the whole range. Offset 40 moves every computed Top down by 40
    ''' pixels.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(0), _
     Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
    Public Property Location_Y_OPCSystemsOffset() As Integer
        Get
            Return m_Location_Y_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Location_Y_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A change at runtime applies the bad-quality width until the new path reports.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for Size Width Property"), _
     DefaultValue("")> _
     Public Property [Size_Width_OPCSystems_Tag]() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_Size_Width_TagPath) Then
                ' The placeholder width comes from Size_Width_OPCSystemsBadQualityWidth, default
                ' 100, not from the width drawn in the designer. A wider button therefore shrinks
                ' to 100 until the new path reports.
                If Not (IsDesignerHosted) Then Me.Width = m_Size_Width_BadQualityWidth
            End If
            m_Size_Width_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used on bad quality, on failed conversion and at runtime path changes.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(100), _
     Description("Width when Size_Width_OPCSystems_Tag Quality is Bad")> _
    Public Property [Size_Width_OPCSystemsBadQualityWidth]() As Integer
        Get
            Return m_Size_Width_BadQualityWidth
        End Get
        Set(ByVal Value As Integer)
            m_Size_Width_BadQualityWidth = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Example: gain 0.5, offset 10 and reading 99 give Int(49.5) + 10 = 59.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(1.0#), _
     Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
     Public Property Size_Width_OPCSystemsGain() As Double
        Get
            Return m_Size_Width_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Width_Gain = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems"), _
     DefaultValue(0), _
     Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
    Public Property Size_Width_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Width_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Size_Width_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A change at runtime applies the bad-quality height until the new path reports.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for Size Height Property"), _
     DefaultValue("")> _
     Public Property [Size_Height_OPCSystems_Tag]() As String
        Get
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_Size_Height_TagPath) Then
                ' The placeholder height defaults to 16, independent of the designer height. A
                ' taller button therefore shrinks to 16 until the new path reports.
                If Not (IsDesignerHosted) Then Me.Height = m_Size_Height_BadQualityHeight
            End If
            m_Size_Height_TagPath = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems"), _
     DefaultValue(16), _
     Description("Height when Size_Height_OPCSystems_Tag Quality is Bad")> _
    Public Property [Size_Height_OPCSystemsBadQualityHeight]() As Integer
        Get
            Return m_Size_Height_BadQualityHeight
        End Get
        Set(ByVal Value As Integer)
            m_Size_Height_BadQualityHeight = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Example: gain 3, offset 0 and reading 7.9 give Int(23.7) = 23.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(1.0#), _
     Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
     Public Property Size_Height_OPCSystemsGain() As Double
        Get
            Return m_Size_Height_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Height_Gain = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems"), _
     DefaultValue(0), _
     Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
    Public Property Size_Height_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Height_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Size_Height_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The Tag property receives only strings. Numbers are formatted with the Tag format
    ''' properties, not the Text ones.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for Tag Property"), _
     DefaultValue("")> _
     Public Property [TagOPCSystems_Tag]() As String
        Get
            Return m_TagTagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_TagTagPath) Then
                ' Tag is an Object property, but every value this control writes into it,
                ' placeholder included, is a String.
                If Not (IsDesignerHosted) Then Me.Tag = m_TagBadQualityText
            End If
            m_TagTagPath = Value

            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Five question marks by default, the same as the Text placeholder. Applied on bad quality and
    ''' on failed formatting.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue("?????"), _
     Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality")> _
    Public Property [TagOPCSystemsBadQualityText]() As String
        Get
            Return m_TagBadQualityText
        End Get
        Set(ByVal Value As String)
            m_TagBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Separate from TextOPCSystemsFormatFloat. When both properties follow the same path, Text can
    ''' show "3.1" while Tag holds "3.142" for one reading.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue("0.000"), _
     Description("Format Tag to display when TagOPCSystems_Tag value is a Float number")> _
    Public Property [TagOPCSystemsFormatFloat]() As String
        Get
            Return m_TagFormatFloat
        End Get
        Set(ByVal Value As String)
            m_TagFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Shared by every integer width, as for Text.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue("0"), _
     Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number")> _
    Public Property [TagOPCSystemsFormatInteger]() As String
        Get
            Return m_TagFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TagFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems"), _
     DefaultValue("True"), _
     Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True")> _
    Public Property [TagOPCSystemsFormatBooleanTrue]() As String
        Get
            Return m_TagFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems"), _
     DefaultValue("False"), _
     Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False")> _
    Public Property [TagOPCSystemsFormatBooleanFalse]() As String
        Get
            Return m_TagFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' With it True, quality and value are ignored for Tag and the update's TimeStamp is formatted
    ''' instead. A format that throws leaves the previous Tag.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(False), _
     Description("Show Date and Time of value instead of value in Tag property")> _
    Public Property [TagShowTimeStamp]() As Boolean
        Get
            Return m_TagShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TagShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems"), _
     DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), _
     Description("Format of Date and Time of value when TagShowTimeStamp is set to True")> _
    Public Property [TagShowTimeStampFormat]() As String
        Get
            Return m_TagShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TagShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A change at runtime applies the bad-quality visibility until the new path reports.
    ''' </summary>
    <Category("OPC Systems"), _
     Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     Description("OPC Systems Tag and Parameter for Visible Property"), _
     DefaultValue("")> _
     Public Property [VisibleOPCSystems_Tag]() As String
        Get
            Return m_VisibleTagPath
        End Get
        Set(ByVal Value As String)
            If Not (Value = m_VisibleTagPath) Then
                ' Visible is applied at once at runtime. With the default True, a hidden button
                ' reappears on a path change until the new path reports.
                If Not (IsDesignerHosted) Then Me.Visible = m_VisibleBadQualityVisible
            End If
            m_VisibleTagPath = Value
            StartRuntime()
        End Set
    End Property

    <Category("OPC Systems"), _
     DefaultValue(True), _
     Description("Visible when VisibleOPCSystems_Tag Quality is Bad")> _
    Public Property [VisibleOPCSystemsBadQualityVisible]() As Boolean
        Get
            Return m_VisibleBadQualityVisible
        End Get
        Set(ByVal Value As Boolean)
            m_VisibleBadQualityVisible = Value
            ' Applied at the next bad or unreadable update of the Visible path, not to the current
            ' visibility.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Example: with False, a reading of 0 shows the button and 1 hides it.
    ''' </summary>
    <Category("OPC Systems"), _
     DefaultValue(True), _
     Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show Button when VisibleOPCSystems_Tag is False.")> _
    Public Property [VisibleOPCSystemsOnTrue]() As Boolean
        Get
            Return m_VisibleOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_VisibleOnTrue = Value
            ' Takes effect at the next update of the Visible path.
            StartRuntime()
        End Set
    End Property

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Runs once, from the constructor. The GUID must exist before StartRuntime, which exits while
    ''' it is empty.
    ''' </summary>
    Private Sub Init()
        ' A fresh instance holds Nothing here, so a key is created. Once made it is kept, and
        ' every later StartRuntime call registers under that same key.
        If m_InstanceGUID = "" Then
            CreateNewGUID()
        End If
        ' Every path field still holds its initializer "" at this point. ListOfTagPaths therefore
        ' returns an empty array and nothing is registered yet.
        StartRuntime()
    End Sub

    ''' <summary>
    ''' Registers the current path list with ModuleOPCSystems under this instance's GUID. It is
    ''' called from Init and from every setter that changes a path or display option, each time with
    ''' the full list under the same GUID, so runtime changes take effect through this call.
    ''' </summary>
    Private Sub StartRuntime()
        ' In the designer nothing is registered and the design-time property values stay on
        ' screen.
        If IsDesignerHosted() Then
            Exit Sub
        End If

        ' VB string equality treats Nothing as "", so this also catches a GUID that was never
        ' assigned.
        If m_InstanceGUID = "" Then Exit Sub

        Dim TagPaths As String()
        ' The list is rebuilt from the fields at every call, so it always reflects the current
        ' paths. A path cleared since the last call is simply absent.
        TagPaths = ListOfTagPaths()

        ' With no paths, nothing is registered and m_InRuntime keeps its previous value.
        If TagPaths.GetLength(0) > 0 Then
            ' The delegate passed here refers to this control. Dispose removes the registration by
            ' the same GUID.
            ModuleOPCSystems.AddControlGUID(TagPaths, m_InstanceGUID, ControlUpdateDelegate)
            m_InRuntime = True
        End If
    End Sub

    ''' <summary>
    ''' Wrapper used by the setters and StartRuntime, so they all share the cached answer of
    ''' IsInDesignMode.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function

    ''' <summary>
    ''' LicenseManager.UsageMode reports Designtime while a designer creates the component. This
    ''' works inside the constructor, where the DesignMode property is not yet reliable. The first
    ''' successful answer is cached for the life of the control.
    ''' </summary>
    Friend Function IsInDesignMode() As Boolean

        If m_DesignModeHasBeenChecked Then
            Return m_InDesignMode
        End If

        Try

            ' Outside a designer, UsageMode reports Runtime and the Else branch stores False.
            If System.ComponentModel.LicenseManager.UsageMode = _
            System.ComponentModel.LicenseUsageMode.Designtime Then

                m_InDesignMode = True

            Else

                m_InDesignMode = False

            End If

        Catch InDesignModeException As Exception

            ' On an exception the answer is True but is not cached, so the next call checks again.
            Return True

        End Try

        ' Set only after one branch above has stored a value, so the cache is never read before
        ' m_InDesignMode was assigned.
        m_DesignModeHasBeenChecked = True

        Return m_InDesignMode

    End Function

    ''' <summary>
    ''' Creates a random identifier per instance, used as the registration key. Dim bytes(15)
    ''' declares 16 elements, the only length New Guid(Byte()) accepts; any other length throws.
    ''' </summary>
    Private Sub CreateNewGUID()
        Dim rng As RNGCryptoServiceProvider
        Dim bytes(15) As Byte
        Dim guid As System.Guid
        ' A cryptographic random source makes a clash between two instances' keys very unlikely.
        ' That matters because the key is the identity under which each control's paths and
        ' delegate are registered.
        rng = New RNGCryptoServiceProvider()
        rng.GetBytes(bytes)
        ' The generator is not needed after GetBytes and is released at once.
        rng.Dispose()
        ' The 16 random bytes are used as given, with no version or variant bits set. The value is
        ' random but not marked as a version-4 GUID.
        guid = New Guid(bytes)
        ' ToString with no format gives 32 hex digits in five hyphen-separated groups, 36
        ' characters in all.
        m_InstanceGUID = guid.ToString
    End Sub

    ''' <summary>
    ''' Called through ControlUpdateDelegate, which StartRuntime hands to AddControlGUID. Its
    ''' parameters must stay in step with ModuleOPCSystems.DelegateControlUpdateValues.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        ' m_InRuntime becomes True only after StartRuntime has registered at least one path.
        ' Updates that arrive earlier, or in the designer, are dropped here.
        If Not (m_InRuntime) Then Exit Sub
        ' Runs on the caller's thread; SetValues moves the work onto the UI thread.
        SetValues(FullTagPath, Value, Quality, TimeStamp)
    End Sub

    ''' <summary>
    ''' Moves one tag update onto the UI thread. The four arguments are passed through unchanged, in
    ''' the order SetValuesCallback declares.
    ''' </summary>
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        Try
            ' Invoke runs SetFinalValues on the thread that owns this control's handle and blocks
            ' until it returns. Every property write in SetFinalValues therefore happens on the UI
            ' thread, whatever thread delivered the update. Invoke throws when no handle exists
            ' yet or the control is disposed, and that case goes to the Catch.
            Me.Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
        Catch ex As Exception
            ' If the update cannot run here, the path is handed to AddRefreshTag and nothing on
            ' the control changes for this value.
            ModuleOPCSystems.AddRefreshTag(FullTagPath)
        End Try
    End Sub

    ''' <summary>
    ''' Classification of an incoming value inside SetFinalValues. DoubleFloat is the zero member,
    ''' so it is what UpdateDataType holds when no branch assigned it.
    ''' </summary>
    Private Enum UpdateDataTypes
        ''' <summary>
        ''' Each member pairs with one ValueAs local in SetFinalValues. Every Select there lists the
        ''' same twelve members.
        ''' </summary>
        DoubleFloat
        SingleFloat
        SByteInteger
        ByteInteger
        ShortInteger
        UShortInteger
        IntegerNumber
        UIntegerNumber
        LongInteger
        ULongInteger
        LogicalDiscrete
        TextString
    End Enum

    ''' <summary>
    ''' Applies one tag update to every display property whose path equals FullTagPath. Each call
    ''' carries a single path, so results that depend on several tags (the two colour cascades) rely
    ''' on per-slot state kept in fields between calls. Quality is ByVal, so lowering it below
    ''' affects only this call.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        'Convert Value to Double or Boolean or String Based on Value.Type
        Dim UpdateDataType As UpdateDataTypes
        ' One local per supported type. Only the one matching UpdateDataType is assigned. The
        ' others keep their zero defaults, and no branch below reads them for this update.
        Dim ValueAsLogicalDiscrete As Boolean
        Dim ValueAsByteInteger As Byte
        Dim ValueAsDoubleFloat As Double
        Dim ValueAsShortInteger As Short
        Dim ValueAsIntegerNumber As Integer
        Dim ValueAsLongInteger As Long
        Dim ValueAsSByteInteger As SByte
        Dim ValueAsSingleFloat As Single
        Dim ValueAsTextString As String
        Dim ValueAsUShortInteger As UShort
        Dim ValueAsUIntegerNumber As UInteger
        Dim ValueAsULongInteger As ULong
        ' The raw value is classified by its exact runtime type. Nothing, and any type not listed
        ' (Decimal, Date, arrays), counts as bad quality for display. When the incoming quality is
        ' already False, no conversion runs and UpdateDataType keeps its zero value, DoubleFloat.
        ' Every reader below tests Quality before using it.
        If Quality Then 'Read Raw Value into Data Types if Quality is True
            ' Type tests use Is on exact Type objects. A boxed enum value has the enum as its
            ' type, not Int32, so it ends in the Else and counts as bad quality.
            Try
                ' Nothing with good quality leaves no type to dispatch on, so it is downgraded to
                ' bad quality.
                If Value Is Nothing Then
                    Quality = False
                ElseIf Value.GetType() Is GetType(System.Double) Then
                    ' The exact-type tests exclude one another. Their order only decides how many
                    ' comparisons a value passes before it matches.
                    UpdateDataType = UpdateDataTypes.DoubleFloat
                    ValueAsDoubleFloat = CType(Value, System.Double)
                ElseIf Value.GetType() Is GetType(System.Int32) Then
                    UpdateDataType = UpdateDataTypes.IntegerNumber
                    ValueAsIntegerNumber = CType(Value, System.Int32)
                ElseIf Value.GetType() Is GetType(System.Boolean) Then
                    UpdateDataType = UpdateDataTypes.LogicalDiscrete
                    ValueAsLogicalDiscrete = CType(Value, System.Boolean)
                ElseIf Value.GetType() Is GetType(System.String) Then
                    UpdateDataType = UpdateDataTypes.TextString
                    ValueAsTextString = CType(Value, System.String)
                ElseIf Value.GetType() Is GetType(System.Int64) Then
                    UpdateDataType = UpdateDataTypes.LongInteger
                    ValueAsLongInteger = CType(Value, System.Int64)
                ElseIf Value.GetType() Is GetType(System.UInt64) Then
                    UpdateDataType = UpdateDataTypes.ULongInteger
                    ValueAsULongInteger = CType(Value, System.UInt64)
                ElseIf Value.GetType() Is GetType(System.UInt32) Then
                    UpdateDataType = UpdateDataTypes.UIntegerNumber
                    ValueAsUIntegerNumber = CType(Value, System.UInt32)
                ElseIf Value.GetType() Is GetType(System.Int16) Then
                    UpdateDataType = UpdateDataTypes.ShortInteger
                    ValueAsShortInteger = CType(Value, System.Int16)
                ElseIf Value.GetType() Is GetType(System.UInt16) Then
                    UpdateDataType = UpdateDataTypes.UShortInteger
                    ValueAsUShortInteger = CType(Value, System.UInt16)
                ElseIf Value.GetType() Is GetType(System.SByte) Then
                    UpdateDataType = UpdateDataTypes.SByteInteger
                    ValueAsSByteInteger = CType(Value, System.SByte)
                ElseIf Value.GetType() Is GetType(System.Byte) Then
                    UpdateDataType = UpdateDataTypes.ByteInteger
                    ValueAsByteInteger = CType(Value, System.Byte)
                ElseIf Value.GetType() Is GetType(System.Single) Then
                    UpdateDataType = UpdateDataTypes.SingleFloat
                    ValueAsSingleFloat = CType(Value, System.Single)
                Else
                    Quality = False
                End If
            Catch ex As Exception
                ' Each cast matches the type just tested. Any failure here becomes bad quality
                ' instead of propagating back through Invoke.
                Quality = False
            End Try
        End If

        ' The raw Value is stored even when quality was forced False, together with that quality.
        ' The toggle modes in the Click handler read both: nothing is written while the quality is
        ' False, otherwise CType(m_LastSetValue, Boolean) is inverted.
        If m_SetValueTagPath = FullTagPath Then
            m_LastSetValue = Value
            m_LastSetValueQuality = Quality
        End If

        If m_TextTagPath = FullTagPath Then
            ' With TextShowTimeStamp, the value and its quality are ignored, and the timestamp is
            ' shown even for bad-quality updates. In the custom format, "HH" is the 24-hour clock
            ' and "/" becomes the current culture's date separator. A format that throws leaves
            ' the previous Text in place.
            If m_TextShowTimeStamp Then
                Try
                    Me.Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception
                End Try
            Else
                'if quality is false then tag assigned m_TextBadQualityText
                If Quality Then
                    Try
                        'Select Case mText Formats Based on Values
                        Select Case UpdateDataType
                            Case UpdateDataTypes.DoubleFloat
                                ' Custom numeric format in the current culture: 3.14159 with
                                ' "0.000" gives "3.142", with the culture's decimal separator in
                                ' place of the period.
                                Me.Text = ValueAsDoubleFloat.ToString(m_TextFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                ' Every integer width shares m_TextFormatInteger. With "0", 42
                                ' shows as "42"; with "000", it shows as "042".
                                Me.Text = ValueAsIntegerNumber.ToString(m_TextFormatInteger)
                            ' The true and false words are shown as given, not passed through
                            ' String.Format, so braces in them appear literally.
                            Case UpdateDataTypes.LogicalDiscrete
                                If ValueAsLogicalDiscrete Then
                                    Me.Text = m_TextFormatBooleanTrue
                                Else
                                    Me.Text = m_TextFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                ' The text value is inserted at {0}: "Level {0} m" with "12" gives
                                ' "Level 12 m". A format with unbalanced braces or an index above
                                ' 0 throws, and the Catch shows the bad-quality text. A format
                                ' with no {0} shows only its fixed text.
                                Me.Text = String.Format(m_TextFormatString, ValueAsTextString)
                            ' A custom format with sections works for every integer width. "0;(0)"
                            ' shows -5 as "(5)" and 5 as "5".
                            Case UpdateDataTypes.LongInteger
                                Me.Text = ValueAsLongInteger.ToString(m_TextFormatInteger)
                            ' The format is applied to the ULong itself, so values above Long
                            ' range still format exactly. 18446744073709551615 with "0" shows all
                            ' twenty digits.
                            Case UpdateDataTypes.ULongInteger
                                Me.Text = ValueAsULongInteger.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Me.Text = ValueAsUIntegerNumber.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Me.Text = ValueAsShortInteger.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Me.Text = ValueAsUShortInteger.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                Me.Text = ValueAsSByteInteger.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                Me.Text = ValueAsByteInteger.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                ' Single NaN and infinities are not formatted as digits. A custom
                                ' format returns the culture's NaN or infinity symbol for them,
                                ' with no exception, and the same holds for Double.
                                Me.Text = ValueAsSingleFloat.ToString(m_TextFormatFloat)
                        End Select
                    Catch ex As Exception
                        ' A format that throws shows the same text as bad quality.
                        Me.Text = m_TextBadQualityText
                    End Try
                Else
                    Me.Text = m_TextBadQualityText
                End If
            End If
        End If

        ' BackColorUpdated covers the five BackColor slots and ForeColorUpdated the five ForeColor
        ' slots. Each cascade is recomputed only when this update matched one of its own paths.
        Dim BackColorUpdated, ForeColorUpdated As Boolean
        BackColorUpdated = False
        ' Each matching slot records its last truth value and its quality in fields. A number is
        ' true when non-zero, a string when non-empty, a Boolean as is. The same path may sit in
        ' several slots, and every matching block runs for this one update.
        If m_BackColorTagPath = FullTagPath Then
            ' Set even when quality is bad, so a slot going bad repaints BackColor in this same
            ' call.
            BackColorUpdated = True
            If Quality Then
                ' Raised before the conversion, so the Catch below can lower it again if the
                ' Select throws.
                m_BackgroundTagV01Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' NaN <> 0.0 is True, so a NaN reading counts as true.
                            If ValueAsDoubleFloat <> 0.0# Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' Text "0" is non-empty and therefore true, unlike the number 0. Text
                            ' is never parsed for the colour slots.
                            If ValueAsTextString <> "" Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            ' A Single NaN also compares unequal to 0 and counts as true.
                            If ValueAsSingleFloat <> 0 Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' A failure here marks slot 1 bad, which the cascade below turns into the
                    ' bad-quality colour.
                    m_BackgroundTagV01Quality = False
                End Try
            Else
                ' Bad quality changes only the flag. The stored value stays as it was, and the
                ' cascade ignores it while the flag is False.
                m_BackgroundTagV01Quality = False
            End If
        End If
        ' Slot 2 state, kept by the same rules as slot 1.
        If m_BackColorV02TagPath = FullTagPath Then
            BackColorUpdated = True
            If Quality Then
                m_BackgroundTagV02Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueAsDoubleFloat <> 0.0# Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueAsTextString <> "" Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueAsSingleFloat <> 0 Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' A failure marks slot 2 bad. The cascade then shows the bad-quality colour
                    ' whenever it reaches slot 2, which happens when slot 1 is blank, or good and
                    ' false.
                    m_BackgroundTagV02Quality = False
                End Try
            Else
                ' Only the flag is lowered. A later good update raises the flag and overwrites the
                ' value in the same step, so the stale value is never used.
                m_BackgroundTagV02Quality = False
            End If
        End If

        ' Slot 3 state, kept by the same rules as slot 1.
        If m_BackColorV03TagPath = FullTagPath Then
            BackColorUpdated = True
            If Quality Then
                m_BackgroundTagV03Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueAsDoubleFloat <> 0.0# Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueAsTextString <> "" Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueAsSingleFloat <> 0 Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' A failure marks slot 3 bad, giving the bad-quality colour whenever slots 1
                    ' and 2 are each blank, or good and false.
                    m_BackgroundTagV03Quality = False
                End Try
            Else
                m_BackgroundTagV03Quality = False
            End If
        End If

        ' Slot 4 state, kept by the same rules as slot 1.
        If m_BackColorV04TagPath = FullTagPath Then
            BackColorUpdated = True
            If Quality Then
                m_BackgroundTagV04Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueAsDoubleFloat <> 0.0# Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueAsTextString <> "" Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueAsSingleFloat <> 0 Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' A failure marks slot 4 bad, which matters only when slots 1 to 3 let the
                    ' cascade reach it.
                    m_BackgroundTagV04Quality = False
                End Try
            Else
                m_BackgroundTagV04Quality = False
            End If
        End If

        ' Slot 5 state, kept by the same rules as slot 1.
        If m_BackColorV05TagPath = FullTagPath Then
            BackColorUpdated = True
            If Quality Then
                m_BackgroundTagV05Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueAsDoubleFloat <> 0.0# Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueAsTextString <> "" Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueAsSingleFloat <> 0 Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' A failure marks slot 5 bad, which shows only when slots 1 to 4 are each
                    ' blank, or good and false.
                    m_BackgroundTagV05Quality = False
                End Try
            Else
                m_BackgroundTagV05Quality = False
            End If
        End If

        ' Walks the five BackColor slots in priority order and skips blank paths. The first
        ' configured slot with bad quality ends the walk with the bad-quality colour, even if a
        ' lower slot is true. The first good true slot gives its own colour. If neither occurs,
        ' the False colour applies. Example: slot 1 good and false, slot 2 bad, slot 3 true gives
        ' the bad-quality colour. With slot 2 blank instead, it gives BackColorV03OPCSystemsTrue.
        If BackColorUpdated Then
            ' Declared inside this If, so they start False on every run. The ForeColor block below
            ' declares its own locals with the same names.
            Dim IsTrue, IsTrueV02, IsTrueV03, IsTrueV04, IsTrueV05 As Boolean
            IsTrue = False
            IsTrueV02 = False
            IsTrueV03 = False
            IsTrueV04 = False
            IsTrueV05 = False
            Dim IsBadQuality As Boolean
            IsBadQuality = False
            'Loop Through Each Background Priority Tag
            'Exit at First Priority Tag Found with Bad Quality or is True
            If m_BackColorTagPath <> "" Then
                'Priority 1 Tag is Not Blank
                If m_BackgroundTagV01Quality Then
                    'Priority 1 Tag Has Good Quality
                    If m_BackgroundTagV01Value Then
                        'Priority 1 Tag is True
                        IsTrue = True
                    End If
                Else
                    'Priority 1 Tag Has Bad Quality
                    IsBadQuality = True
                End If
            End If
            ' Quality flags start False. A configured slot that has not reported yet therefore
            ' counts as bad, and the bad-quality colour holds until every slot reached has sent a
            ' good value.
            If Not (IsBadQuality) And Not (IsTrue) Then
                If m_BackColorV02TagPath <> "" Then
                    'Priority 2 Tag is Not Blank
                    If m_BackgroundTagV02Quality Then
                        'Priority 2 Tag Has Good Quality
                        If m_BackgroundTagV02Value Then
                            'Priority 2 Tag is True
                            IsTrueV02 = True
                        End If
                    Else
                        'Priority 2 Tag Has Bad Quality
                        IsBadQuality = True
                    End If
                End If
                ' IsTrue is always False when this line runs. Only slot 2's result and the bad
                ' flag decide whether slot 3 is reached.
                If Not (IsBadQuality) And Not (IsTrueV02) Then
                    If m_BackColorV03TagPath <> "" Then
                        'Priority 3 Tag is Not Blank
                        If m_BackgroundTagV03Quality Then
                            'Priority 3 Tag Has Good Quality
                            If m_BackgroundTagV03Value Then
                                'Priority 3 Tag is True
                                IsTrueV03 = True
                            End If
                        Else
                            'Priority 3 Tag Has Bad Quality
                            IsBadQuality = True
                        End If
                    End If
                    If Not (IsBadQuality) And Not (IsTrueV03) Then
                        If m_BackColorV04TagPath <> "" Then
                            'Priority 4 Tag is Not Blank
                            If m_BackgroundTagV04Quality Then
                                'Priority 4 Tag Has Good Quality
                                If m_BackgroundTagV04Value Then
                                    'Priority 4 Tag is True
                                    IsTrueV04 = True
                                End If
                            Else
                                'Priority 4 Tag Has Bad Quality
                                IsBadQuality = True
                            End If
                        End If
                        If Not (IsBadQuality) And Not (IsTrueV04) Then
                            If m_BackColorV05TagPath <> "" Then
                                'Priority 5 Tag is Not Blank
                                If m_BackgroundTagV05Quality Then
                                    'Priority 5 Tag Has Good Quality
                                    If m_BackgroundTagV05Value Then
                                        'Priority 5 Tag is True
                                        IsTrueV05 = True
                                    End If
                                Else
                                    'Priority 5 Tag Has Bad Quality
                                    IsBadQuality = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            'Assign Proper Color Based on IsBadQuality or Highest Priority Tag that is True
            If IsBadQuality Then
                ' A bad slot above the first true slot wins. A bad slot below it is never reached,
                ' so it does not affect the colour.
                Me.BackColor = m_BackColorBadQualityColor
            ElseIf IsTrue Then
                Me.BackColor = m_BackColorTrue
            ElseIf IsTrueV02 Then
                Me.BackColor = m_BackColorV02True
            ElseIf IsTrueV03 Then
                Me.BackColor = m_BackColorV03True
            ElseIf IsTrueV04 Then
                Me.BackColor = m_BackColorV04True
            ElseIf IsTrueV05 Then
                Me.BackColor = m_BackColorV05True
            Else
                ' Reached when every configured slot has good quality and a false value.
                Me.BackColor = m_BackColorFalse
            End If
        End If

        ' Enabled uses the same truth rule. EnabledOPCSystemsOnTrue flips its sense: with it
        ' False, a reading of 0 enables the button and 5 disables it. Bad quality and conversion
        ' failures both apply EnabledOPCSystemsBadQualityEnabled.
        If m_EnabledTagPath = FullTagPath Then
            ' Unlike the colour slots, no per-path state is kept. Each update of the Enabled path
            ' decides Enabled on its own, with no cascade.
            If Quality Then
                'Boolean expected.  If Value is zero then False else if Value is anything other than zero then True
                'if quality is false then tag assigned m_EnabledBadQualityEnabled
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueAsDoubleFloat <> 0.0# Then
                                ' Example with the defaults: a reading of 2.5 enables the button
                                ' and 0.0 disables it.
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                        Case UpdateDataTypes.TextString
                            ' Text is tested for emptiness, not parsed. With the default settings
                            ' "0" enables the button, and only "" disables it.
                            If ValueAsTextString <> "" Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueAsSingleFloat <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not (m_EnabledOnTrue)
                            End If
                    End Select
                Catch ex As Exception
                    Me.Enabled = m_EnabledBadQualityEnabled
                End Try
            Else
                Me.Enabled = m_EnabledBadQualityEnabled
            End If
        End If

        ' ForeColor slots follow the same state rules as the BackColor slots above.
        ForeColorUpdated = False
        If m_ForeColorTagPath = FullTagPath Then
            ForeColorUpdated = True
            If Quality Then
                ' Raised before the conversion, so the Catch can lower it again.
                m_ForeColorTagV01Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueAsDoubleFloat <> 0.0# Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueAsTextString <> "" Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueAsSingleFloat <> 0 Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    ' A failure marks ForeColor slot 1 bad. Slot 1 is always the first slot the
                    ' cascade reaches, so the ForeColor bad-quality colour then shows.
                    m_ForeColorTagV01Quality = False
                End Try
            Else
                m_ForeColorTagV01Quality = False
            End If
        End If

        ' ForeColor slot 2 state, same rules as slot 1.
        If m_ForeColorV02TagPath = FullTagPath Then
            ForeColorUpdated = True
            If Quality Then
                m_ForeColorTagV02Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueAsDoubleFloat <> 0.0# Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueAsTextString <> "" Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueAsSingleFloat <> 0 Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV02Quality = False
                End Try
            Else
                m_ForeColorTagV02Quality = False
            End If
        End If

        ' ForeColor slot 3 state, same rules as slot 1.
        If m_ForeColorV03TagPath = FullTagPath Then
            ForeColorUpdated = True
            If Quality Then
                m_ForeColorTagV03Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueAsDoubleFloat <> 0.0# Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueAsTextString <> "" Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueAsSingleFloat <> 0 Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV03Quality = False
                End Try
            Else
                m_ForeColorTagV03Quality = False
            End If
        End If

        ' ForeColor slot 4 state, same rules as slot 1.
        If m_ForeColorV04TagPath = FullTagPath Then
            ForeColorUpdated = True
            If Quality Then
                m_ForeColorTagV04Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueAsDoubleFloat <> 0.0# Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueAsTextString <> "" Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueAsSingleFloat <> 0 Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV04Quality = False
                End Try
            Else
                m_ForeColorTagV04Quality = False
            End If
        End If

        ' ForeColor slot 5 state, same rules as slot 1.
        If m_ForeColorV05TagPath = FullTagPath Then
            ForeColorUpdated = True
            If Quality Then
                m_ForeColorTagV05Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueAsDoubleFloat <> 0.0# Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueAsTextString <> "" Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueAsSingleFloat <> 0 Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV05Quality = False
                End Try
            Else
                m_ForeColorTagV05Quality = False
            End If
        End If

        ' Same cascade as for BackColor, using the ForeColor slots and colours. A configured slot
        ' with no good update yet counts as bad quality and shows the bad-quality fore colour.
        If ForeColorUpdated Then
            ' The two cascades are independent. BackColor can show its bad-quality colour while
            ' ForeColor shows a true colour on the same button.
            Dim IsTrue, IsTrueV02, IsTrueV03, IsTrueV04, IsTrueV05 As Boolean
            IsTrue = False
            IsTrueV02 = False
            IsTrueV03 = False
            IsTrueV04 = False
            IsTrueV05 = False
            Dim IsBadQuality As Boolean
            IsBadQuality = False
            'Loop Through Each ForeColor Priority Tag
            'Exit at First Priority Tag Found with Bad Quality or is True
            If m_ForeColorTagPath <> "" Then
                'Priority 1 Tag is Not Blank
                If m_ForeColorTagV01Quality Then
                    'Priority 1 Tag Has Good Quality
                    If m_ForeColorTagV01Value Then
                        'Priority 1 Tag is True
                        IsTrue = True
                    End If
                Else
                    'Priority 1 Tag Has Bad Quality
                    IsBadQuality = True
                End If
            End If
            If Not (IsBadQuality) And Not (IsTrue) Then
                If m_ForeColorV02TagPath <> "" Then
                    'Priority 2 Tag is Not Blank
                    If m_ForeColorTagV02Quality Then
                        'Priority 2 Tag Has Good Quality
                        If m_ForeColorTagV02Value Then
                            'Priority 2 Tag is True
                            IsTrueV02 = True
                        End If
                    Else
                        'Priority 2 Tag Has Bad Quality
                        IsBadQuality = True
                    End If
                End If
                If Not (IsBadQuality) And Not (IsTrueV02) Then
                    If m_ForeColorV03TagPath <> "" Then
                        'Priority 3 Tag is Not Blank
                        If m_ForeColorTagV03Quality Then
                            'Priority 3 Tag Has Good Quality
                            If m_ForeColorTagV03Value Then
                                'Priority 3 Tag is True
                                IsTrueV03 = True
                            End If
                        Else
                            'Priority 3 Tag Has Bad Quality
                            IsBadQuality = True
                        End If
                    End If
                    If Not (IsBadQuality) And Not (IsTrueV03) Then
                        If m_ForeColorV04TagPath <> "" Then
                            'Priority 4 Tag is Not Blank
                            If m_ForeColorTagV04Quality Then
                                'Priority 4 Tag Has Good Quality
                                If m_ForeColorTagV04Value Then
                                    'Priority 4 Tag is True
                                    IsTrueV04 = True
                                End If
                            Else
                                'Priority 4 Tag Has Bad Quality
                                IsBadQuality = True
                            End If
                        End If
                        If Not (IsBadQuality) And Not (IsTrueV04) Then
                            If m_ForeColorV05TagPath <> "" Then
                                'Priority 5 Tag is Not Blank
                                If m_ForeColorTagV05Quality Then
                                    'Priority 5 Tag Has Good Quality
                                    If m_ForeColorTagV05Value Then
                                        'Priority 5 Tag is True
                                        IsTrueV05 = True
                                    End If
                                Else
                                    'Priority 5 Tag Has Bad Quality
                                    IsBadQuality = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            'Assign Proper Color Based on IsBadQuality or Highest Priority Tag that is True
            If IsBadQuality Then
                Me.ForeColor = m_ForeColorBadQualityColor
            ElseIf IsTrue Then
                Me.ForeColor = m_ForeColorTrue
            ElseIf IsTrueV02 Then
                Me.ForeColor = m_ForeColorV02True
            ElseIf IsTrueV03 Then
                Me.ForeColor = m_ForeColorV03True
            ElseIf IsTrueV04 Then
                Me.ForeColor = m_ForeColorV04True
            ElseIf IsTrueV05 Then
                Me.ForeColor = m_ForeColorV05True
            Else
                Me.ForeColor = m_ForeColorFalse
            End If
        End If

        ' ImageIndex = Int(Gain * Value) + Offset. Int rounds toward negative infinity: 2.7 with
        ' gain 2 and offset 1 gives Int(5.4) + 1 = 6, and -0.5 with gain 1 gives -1. Booleans
        ' become 1 and 0 before scaling.
        If m_ImageIndexTagPath = FullTagPath Then
            If Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' The Double result is narrowed to Integer on assignment. NaN, a
                            ' result outside Integer range, or an index the property rejects all
                            ' throw, and the Catch applies the bad-quality index.
                            Me.ImageIndex = Int(ValueAsDoubleFloat * m_ImageIndexGain) + m_ImageIndexOffset
                        Case UpdateDataTypes.IntegerNumber
                            ' Widening to Double is exact for every Int32, so the gain is applied
                            ' in floating point before Int.
                            Dim Temp As Double
                            Temp = ValueAsIntegerNumber
                            Me.ImageIndex = Int(Temp * m_ImageIndexGain) + m_ImageIndexOffset
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim Temp As Double
                            If ValueAsLogicalDiscrete Then
                                ' True maps to 1 and False to 0. With gain 1 and offset 0, a true
                                ' reading selects image 1 and a false one image 0.
                                Temp = 1.0#
                            Else
                                Temp = 0.0#
                            End If
                            Me.ImageIndex = Int(Temp * m_ImageIndexGain) + m_ImageIndexOffset
                        Case UpdateDataTypes.TextString
                            Dim Temp As Double
                            ' Numeric text is parsed, so "12.5" is 12.5 where the culture uses "."
                            ' as decimal separator. Other non-empty text counts as 1 and empty
                            ' text as 0, so "abc" with gain 3 and offset 2 gives index 5.
                            If IsNumeric(ValueAsTextString) Then
                                Temp = Convert.ToDouble(ValueAsTextString)
                            ElseIf ValueAsTextString <> "" Then
                                Temp = 1.0#
                            Else
                                Temp = 0.0#
                            End If
                            Me.ImageIndex = Int(Temp * m_ImageIndexGain) + m_ImageIndexOffset
                        Case UpdateDataTypes.LongInteger
                            Dim Temp As Double
                            ' Long values beyond 2^53 in magnitude are rounded when widened, in
                            ' the same way as ULong.
                            Temp = ValueAsLongInteger
                            Me.ImageIndex = Int(Temp * m_ImageIndexGain) + m_ImageIndexOffset
                        Case UpdateDataTypes.ULongInteger
                            Dim Temp As Double
                            ' ULong values above 2^53 are rounded when widened to Double, so their
                            ' low digits are lost before scaling.
                            Temp = ValueAsULongInteger
                            Me.ImageIndex = Int(Temp * m_ImageIndexGain) + m_ImageIndexOffset
                        Case UpdateDataTypes.UIntegerNumber
                            Dim Temp As Double
                            Temp = ValueAsUIntegerNumber
                            Me.ImageIndex = Int(Temp * m_ImageIndexGain) + m_ImageIndexOffset
                        Case UpdateDataTypes.ShortInteger
                            Dim Temp As Double
                            Temp = ValueAsShortInteger
                            Me.ImageIndex = Int(Temp * m_ImageIndexGain) + m_ImageIndexOffset
                        Case UpdateDataTypes.UShortInteger
                            Dim Temp As Double
                            Temp = ValueAsUShortInteger
                            Me.ImageIndex = Int(Temp * m_ImageIndexGain) + m_ImageIndexOffset
                        Case UpdateDataTypes.SByteInteger
                            Dim Temp As Double
                            Temp = ValueAsSByteInteger
                            Me.ImageIndex = Int(Temp * m_ImageIndexGain) + m_ImageIndexOffset
                        Case UpdateDataTypes.ByteInteger
                            Dim Temp As Double
                            Temp = ValueAsByteInteger
                            Me.ImageIndex = Int(Temp * m_ImageIndexGain) + m_ImageIndexOffset
                        Case UpdateDataTypes.SingleFloat
                            ' Single times Double is computed in Double, so the Single's binary
                            ' error carries through. 0.7F with gain 10 gives 6.99999988..., and
                            ' Int makes it 6, not 7.
                            Me.ImageIndex = Int(ValueAsSingleFloat * m_ImageIndexGain) + m_ImageIndexOffset
                    End Select
                Catch ex As Exception
                    Me.ImageIndex = m_ImageIndexBadQualityIndex
                End Try
            Else
                Me.ImageIndex = m_ImageIndexBadQualityIndex
            End If
        End If

        ' Location.X uses the same Int(Gain * Value) + Offset mapping and text rules. Left is
        ' measured in the parent's client area. Example: 150.9 with gain 1 and offset 10 gives
        ' 160.
        If m_Location_X_TagPath = FullTagPath Then
            If Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Left is changed through the Control setter, which moves the button
                            ' inside its parent at once.
                            Me.Left = Int(ValueAsDoubleFloat * m_Location_X_Gain) + m_Location_X_Offset
                        Case UpdateDataTypes.IntegerNumber
                            Dim Temp As Double
                            Temp = ValueAsIntegerNumber
                            Me.Left = Int(Temp * m_Location_X_Gain) + m_Location_X_Offset
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim Temp As Double
                            If ValueAsLogicalDiscrete Then
                                Temp = 1.0#
                            Else
                                Temp = 0.0#
                            End If
                            Me.Left = Int(Temp * m_Location_X_Gain) + m_Location_X_Offset
                        Case UpdateDataTypes.TextString
                            Dim Temp As Double
                            If IsNumeric(ValueAsTextString) Then
                                ' Same text rule as ImageIndex: numeric text is parsed, other
                                ' non-empty text counts as 1, and empty text as 0. With gain 100
                                ' and offset 0, "abc" moves the button to Left 100.
                                Temp = Convert.ToDouble(ValueAsTextString)
                            ElseIf ValueAsTextString <> "" Then
                                Temp = 1.0#
                            Else
                                Temp = 0.0#
                            End If
                            Me.Left = Int(Temp * m_Location_X_Gain) + m_Location_X_Offset
                        Case UpdateDataTypes.LongInteger
                            Dim Temp As Double
                            Temp = ValueAsLongInteger
                            Me.Left = Int(Temp * m_Location_X_Gain) + m_Location_X_Offset
                        Case UpdateDataTypes.ULongInteger
                            Dim Temp As Double
                            Temp = ValueAsULongInteger
                            Me.Left = Int(Temp * m_Location_X_Gain) + m_Location_X_Offset
                        Case UpdateDataTypes.UIntegerNumber
                            Dim Temp As Double
                            Temp = ValueAsUIntegerNumber
                            Me.Left = Int(Temp * m_Location_X_Gain) + m_Location_X_Offset
                        Case UpdateDataTypes.ShortInteger
                            Dim Temp As Double
                            Temp = ValueAsShortInteger
                            Me.Left = Int(Temp * m_Location_X_Gain) + m_Location_X_Offset
                        Case UpdateDataTypes.UShortInteger
                            Dim Temp As Double
                            Temp = ValueAsUShortInteger
                            Me.Left = Int(Temp * m_Location_X_Gain) + m_Location_X_Offset
                        Case UpdateDataTypes.SByteInteger
                            Dim Temp As Double
                            Temp = ValueAsSByteInteger
                            Me.Left = Int(Temp * m_Location_X_Gain) + m_Location_X_Offset
                        Case UpdateDataTypes.ByteInteger
                            Dim Temp As Double
                            Temp = ValueAsByteInteger
                            Me.Left = Int(Temp * m_Location_X_Gain) + m_Location_X_Offset
                        Case UpdateDataTypes.SingleFloat
                            Me.Left = Int(ValueAsSingleFloat * m_Location_X_Gain) + m_Location_X_Offset
                    End Select
                Catch ex As Exception
                    ' Any conversion or range failure moves the button to the bad-quality
                    ' position.
                    Me.Left = m_Location_X_BadQualityPosition
                End Try
            Else
                Me.Left = m_Location_X_BadQualityPosition
            End If
        End If

        ' Location.Y uses the mapping of Location.X, applied to Top.
        If m_Location_Y_TagPath = FullTagPath Then
            If Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Same mapping as Left. Example: gain 1, offset 0 and reading -20.5
                            ' give Int(-20.5) = -21, which places the button above the parent's
                            ' top edge.
                            Me.Top = Int(ValueAsDoubleFloat * m_Location_Y_Gain) + m_Location_Y_Offset
                        Case UpdateDataTypes.IntegerNumber
                            Dim Temp As Double
                            Temp = ValueAsIntegerNumber
                            Me.Top = Int(Temp * m_Location_Y_Gain) + m_Location_Y_Offset
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim Temp As Double
                            If ValueAsLogicalDiscrete Then
                                Temp = 1.0#
                            Else
                                Temp = 0.0#
                            End If
                            Me.Top = Int(Temp * m_Location_Y_Gain) + m_Location_Y_Offset
                        Case UpdateDataTypes.TextString
                            Dim Temp As Double
                            If IsNumeric(ValueAsTextString) Then
                                Temp = Convert.ToDouble(ValueAsTextString)
                            ElseIf ValueAsTextString <> "" Then
                                Temp = 1.0#
                            Else
                                Temp = 0.0#
                            End If
                            Me.Top = Int(Temp * m_Location_Y_Gain) + m_Location_Y_Offset
                        Case UpdateDataTypes.LongInteger
                            Dim Temp As Double
                            Temp = ValueAsLongInteger
                            Me.Top = Int(Temp * m_Location_Y_Gain) + m_Location_Y_Offset
                        Case UpdateDataTypes.ULongInteger
                            Dim Temp As Double
                            Temp = ValueAsULongInteger
                            Me.Top = Int(Temp * m_Location_Y_Gain) + m_Location_Y_Offset
                        Case UpdateDataTypes.UIntegerNumber
                            Dim Temp As Double
                            Temp = ValueAsUIntegerNumber
                            Me.Top = Int(Temp * m_Location_Y_Gain) + m_Location_Y_Offset
                        Case UpdateDataTypes.ShortInteger
                            Dim Temp As Double
                            Temp = ValueAsShortInteger
                            Me.Top = Int(Temp * m_Location_Y_Gain) + m_Location_Y_Offset
                        Case UpdateDataTypes.UShortInteger
                            Dim Temp As Double
                            Temp = ValueAsUShortInteger
                            Me.Top = Int(Temp * m_Location_Y_Gain) + m_Location_Y_Offset
                        Case UpdateDataTypes.SByteInteger
                            Dim Temp As Double
                            Temp = ValueAsSByteInteger
                            Me.Top = Int(Temp * m_Location_Y_Gain) + m_Location_Y_Offset
                        Case UpdateDataTypes.ByteInteger
                            Dim Temp As Double
                            Temp = ValueAsByteInteger
                            Me.Top = Int(Temp * m_Location_Y_Gain) + m_Location_Y_Offset
                        Case UpdateDataTypes.SingleFloat
                            Me.Top = Int(ValueAsSingleFloat * m_Location_Y_Gain) + m_Location_Y_Offset
                    End Select
                Catch ex As Exception
                    Me.Top = m_Location_Y_BadQualityPosition
                End Try
            Else
                Me.Top = m_Location_Y_BadQualityPosition
            End If
        End If

        ' Width uses the same mapping. Example: a 0 to 100 reading with gain 2 and offset 20 gives
        ' widths 20 to 220.
        If m_Size_Width_TagPath = FullTagPath Then
            If Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            Me.Width = Int(ValueAsDoubleFloat * m_Size_Width_Gain) + m_Size_Width_Offset
                        Case UpdateDataTypes.IntegerNumber
                            Dim Temp As Double
                            Temp = ValueAsIntegerNumber
                            ' Example: reading 37 with gain 2 and offset 20 gives Int(74.0) + 20 =
                            ' 94.
                            Me.Width = Int(Temp * m_Size_Width_Gain) + m_Size_Width_Offset
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim Temp As Double
                            If ValueAsLogicalDiscrete Then
                                Temp = 1.0#
                            Else
                                Temp = 0.0#
                            End If
                            Me.Width = Int(Temp * m_Size_Width_Gain) + m_Size_Width_Offset
                        Case UpdateDataTypes.TextString
                            Dim Temp As Double
                            If IsNumeric(ValueAsTextString) Then
                                Temp = Convert.ToDouble(ValueAsTextString)
                            ElseIf ValueAsTextString <> "" Then
                                Temp = 1.0#
                            Else
                                Temp = 0.0#
                            End If
                            Me.Width = Int(Temp * m_Size_Width_Gain) + m_Size_Width_Offset
                        Case UpdateDataTypes.LongInteger
                            Dim Temp As Double
                            Temp = ValueAsLongInteger
                            Me.Width = Int(Temp * m_Size_Width_Gain) + m_Size_Width_Offset
                        Case UpdateDataTypes.ULongInteger
                            Dim Temp As Double
                            Temp = ValueAsULongInteger
                            Me.Width = Int(Temp * m_Size_Width_Gain) + m_Size_Width_Offset
                        Case UpdateDataTypes.UIntegerNumber
                            Dim Temp As Double
                            Temp = ValueAsUIntegerNumber
                            Me.Width = Int(Temp * m_Size_Width_Gain) + m_Size_Width_Offset
                        Case UpdateDataTypes.ShortInteger
                            Dim Temp As Double
                            Temp = ValueAsShortInteger
                            Me.Width = Int(Temp * m_Size_Width_Gain) + m_Size_Width_Offset
                        Case UpdateDataTypes.UShortInteger
                            Dim Temp As Double
                            Temp = ValueAsUShortInteger
                            Me.Width = Int(Temp * m_Size_Width_Gain) + m_Size_Width_Offset
                        Case UpdateDataTypes.SByteInteger
                            Dim Temp As Double
                            Temp = ValueAsSByteInteger
                            Me.Width = Int(Temp * m_Size_Width_Gain) + m_Size_Width_Offset
                        Case UpdateDataTypes.ByteInteger
                            Dim Temp As Double
                            Temp = ValueAsByteInteger
                            Me.Width = Int(Temp * m_Size_Width_Gain) + m_Size_Width_Offset
                        Case UpdateDataTypes.SingleFloat
                            Me.Width = Int(ValueAsSingleFloat * m_Size_Width_Gain) + m_Size_Width_Offset
                    End Select
                Catch ex As Exception
                    Me.Width = m_Size_Width_BadQualityWidth
                End Try
            Else
                ' The default 100 applies, independent of the designed width.
                Me.Width = m_Size_Width_BadQualityWidth
            End If
        End If

        ' Height uses the same mapping as Width.
        If m_Size_Height_TagPath = FullTagPath Then
            If Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: gain 0.25, offset 16 and reading 100.0 give Int(25.0) + 16
                            ' = 41.
                            Me.Height = Int(ValueAsDoubleFloat * m_Size_Height_Gain) + m_Size_Height_Offset
                        Case UpdateDataTypes.IntegerNumber
                            Dim Temp As Double
                            Temp = ValueAsIntegerNumber
                            Me.Height = Int(Temp * m_Size_Height_Gain) + m_Size_Height_Offset
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim Temp As Double
                            If ValueAsLogicalDiscrete Then
                                Temp = 1.0#
                            Else
                                Temp = 0.0#
                            End If
                            Me.Height = Int(Temp * m_Size_Height_Gain) + m_Size_Height_Offset
                        Case UpdateDataTypes.TextString
                            Dim Temp As Double
                            If IsNumeric(ValueAsTextString) Then
                                Temp = Convert.ToDouble(ValueAsTextString)
                            ElseIf ValueAsTextString <> "" Then
                                Temp = 1.0#
                            Else
                                Temp = 0.0#
                            End If
                            Me.Height = Int(Temp * m_Size_Height_Gain) + m_Size_Height_Offset
                        Case UpdateDataTypes.LongInteger
                            Dim Temp As Double
                            Temp = ValueAsLongInteger
                            Me.Height = Int(Temp * m_Size_Height_Gain) + m_Size_Height_Offset
                        Case UpdateDataTypes.ULongInteger
                            Dim Temp As Double
                            Temp = ValueAsULongInteger
                            Me.Height = Int(Temp * m_Size_Height_Gain) + m_Size_Height_Offset
                        Case UpdateDataTypes.UIntegerNumber
                            Dim Temp As Double
                            Temp = ValueAsUIntegerNumber
                            Me.Height = Int(Temp * m_Size_Height_Gain) + m_Size_Height_Offset
                        Case UpdateDataTypes.ShortInteger
                            Dim Temp As Double
                            Temp = ValueAsShortInteger
                            Me.Height = Int(Temp * m_Size_Height_Gain) + m_Size_Height_Offset
                        Case UpdateDataTypes.UShortInteger
                            Dim Temp As Double
                            Temp = ValueAsUShortInteger
                            Me.Height = Int(Temp * m_Size_Height_Gain) + m_Size_Height_Offset
                        Case UpdateDataTypes.SByteInteger
                            Dim Temp As Double
                            Temp = ValueAsSByteInteger
                            Me.Height = Int(Temp * m_Size_Height_Gain) + m_Size_Height_Offset
                        Case UpdateDataTypes.ByteInteger
                            Dim Temp As Double
                            Temp = ValueAsByteInteger
                            Me.Height = Int(Temp * m_Size_Height_Gain) + m_Size_Height_Offset
                        Case UpdateDataTypes.SingleFloat
                            Me.Height = Int(ValueAsSingleFloat * m_Size_Height_Gain) + m_Size_Height_Offset
                    End Select
                Catch ex As Exception
                    Me.Height = m_Size_Height_BadQualityHeight
                End Try
            Else
                ' The default 16 applies, independent of the designed height.
                Me.Height = m_Size_Height_BadQualityHeight
            End If
        End If

        ' Follows the Text rules, except that string values are stored as they arrive, with no
        ' format string.
        If m_TagTagPath = FullTagPath Then
            ' As for Text, timestamp mode ignores value and quality. If Tag has timestamps on and
            ' Text does not, the same bad update puts a valid time in Tag and the placeholder in
            ' Text.
            If m_TagShowTimeStamp Then
                Try
                    Me.Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception
                End Try
            Else
                'if quality is false then tag assigned m_TagBadQualityText
                If Quality Then
                    Try
                        'Select Case mTag Formats Based on Values
                        Select Case UpdateDataType
                            Case UpdateDataTypes.DoubleFloat
                                ' Uses the Tag float format, independent of the Text one.
                                Me.Tag = ValueAsDoubleFloat.ToString(m_TagFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                Me.Tag = ValueAsIntegerNumber.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.LogicalDiscrete
                                If ValueAsLogicalDiscrete Then
                                    Me.Tag = m_TagFormatBooleanTrue
                                Else
                                    Me.Tag = m_TagFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                Me.Tag = ValueAsTextString
                            Case UpdateDataTypes.LongInteger
                                Me.Tag = ValueAsLongInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ULongInteger
                                Me.Tag = ValueAsULongInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Me.Tag = ValueAsUIntegerNumber.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Me.Tag = ValueAsShortInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Me.Tag = ValueAsUShortInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                Me.Tag = ValueAsSByteInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                Me.Tag = ValueAsByteInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                Me.Tag = ValueAsSingleFloat.ToString(m_TagFormatFloat)
                        End Select
                    Catch ex As Exception
                        Me.Tag = m_TagBadQualityText
                    End Try
                Else
                    Me.Tag = m_TagBadQualityText
                End If
            End If
        End If

        ' Visible follows the Enabled rules, using VisibleOPCSystemsOnTrue and
        ' VisibleOPCSystemsBadQualityVisible. A hidden button still receives updates, so a later
        ' reading can show it again.
        If m_VisibleTagPath = FullTagPath Then
            If Quality Then
                'Boolean expected.  If Value is zero then False else if Value is anything other than zero then True
                'if quality is false then tag assigned m_VisibleBadQualityVisible
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueAsDoubleFloat <> 0.0# Then
                                ' Example with the defaults: a reading of 1 shows the button and 0
                                ' hides it.
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueAsIntegerNumber <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueAsLogicalDiscrete Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueAsTextString <> "" Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueAsLongInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueAsULongInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueAsUIntegerNumber <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueAsShortInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueAsUShortInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueAsSByteInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueAsByteInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueAsSingleFloat <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not (m_VisibleOnTrue)
                            End If
                    End Select
                Catch ex As Exception
                    ' A failed conversion applies the bad-quality visibility, the same as bad
                    ' quality does.
                    Me.Visible = m_VisibleBadQualityVisible
                End Try
            Else
                Me.Visible = m_VisibleBadQualityVisible
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the subscription list from every non-blank path. ReDim (-1) makes an empty array, and
    ''' each ReDim Preserve grows it by one. Duplicates are kept, so a path used by two properties
    ''' appears twice. Order does not affect dispatch, because SetFinalValues compares each update
    ''' against every path field.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        Dim TagArray() As String
        ReDim TagArray(-1)
        ' The set-value path is subscribed so that the Click handler has m_LastSetValue for the
        ' toggle modes.
        If m_SetValueTagPath <> "" Then
            ' ReDim Preserve with an upper bound equal to the current length adds one element.
            ' From the empty array, TagArray(0) gives one element, and index Length - 1 = 0
            ' receives the path.
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_SetValueTagPath
        End If
        ' With only the set-value and Text paths set, the array ends as {set-value path, text
        ' path}.
        If m_TextTagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_TextTagPath
        End If
        If m_BackColorTagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_BackColorTagPath
        End If
        If m_BackColorV02TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_BackColorV02TagPath
        End If
        If m_BackColorV03TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_BackColorV03TagPath
        End If
        If m_BackColorV04TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_BackColorV04TagPath
        End If
        If m_BackColorV05TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_BackColorV05TagPath
        End If
        ' ForeColor slots 2 to 5 are appended here, before Enabled; ForeColor slot 1 comes after
        ' Enabled.
        If m_ForeColorV02TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_ForeColorV02TagPath
        End If
        If m_ForeColorV03TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_ForeColorV03TagPath
        End If
        If m_ForeColorV04TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_ForeColorV04TagPath
        End If
        If m_ForeColorV05TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_ForeColorV05TagPath
        End If
        If m_EnabledTagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_EnabledTagPath
        End If
        If m_ForeColorTagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_ForeColorTagPath
        End If
        If m_ImageIndexTagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_ImageIndexTagPath
        End If
        If m_Location_X_TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_Location_X_TagPath
        End If
        If m_Location_Y_TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_Location_Y_TagPath
        End If
        If m_Size_Width_TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_Size_Width_TagPath
        End If
        If m_Size_Height_TagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_Size_Height_TagPath
        End If
        If m_TagTagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_TagTagPath
        End If
        If m_VisibleTagPath <> "" Then
            ReDim Preserve TagArray(TagArray.GetLength(0))
            TagArray(TagArray.GetLength(0) - 1) = m_VisibleTagPath
        End If
        ' Returns an empty array, not Nothing, when no path is set, so StartRuntime can call
        ' GetLength(0) on the result.
        Return TagArray
    End Function

    ''' <summary>
    ''' Writes at most one value per click, chosen by SetValueOPCSystemsDataType. The Select sets at
    ''' most one Perform flag, and that value goes into TagValuesArray boxed as Boolean, Double,
    ''' Int32 or String.
    ''' </summary>
    Private Sub OPCControlsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' Exceptions from dialogs or writes end in the empty Catch blocks. Apart from the number
        ' error form, the operator gets no message.
        Try
            ' And evaluates both operands, which here are plain field reads. Writing needs both
            ' the switch and a non-empty path, and a path of Nothing compares equal to "" and also
            ' blocks it.
            If m_SetValue And (m_SetValueTagPath <> "") Then
                Dim PerformSetDiscreteValue As Boolean
                Dim SetDiscreteValue As Boolean
                Dim PerformSetFloatValue As Boolean
                Dim SetFloatValue As Double
                Dim PerformSetIntegerValue As Boolean
                Dim SetIntegerValue As Int32
                Dim PerformSetStringValue As Boolean
                Dim SetStringValue As String
                PerformSetDiscreteValue = False
                PerformSetFloatValue = False
                PerformSetIntegerValue = False
                PerformSetStringValue = False
                Dim CurrentSetValueTagPath As String
                ' Captured before any modal dialog, so the write goes to the path in force at the
                ' click even if the property is set while a dialog is open.
                CurrentSetValueTagPath = m_SetValueTagPath
                Try
                    ' The data type is read once here. Changing it while a dialog is open does not
                    ' change the branch already taken.
                    Select Case m_SetValueDataType
                        Case DataTypeTypes.KeyPadEntryFloat
                            Dim TempSetFloatValue As Double
                            ' ShowDialog blocks this handler until the form closes, while the UI
                            ' message loop keeps running. Tag updates and repaints therefore
                            ' continue behind the dialog.
                            Dim FloatDialog As New FormDataEntryOPCControls
                            FloatDialog.ShowDialog()
                            ' Any result other than OK writes nothing and shows no error.
                            If FloatDialog.DialogResult = DialogResult.OK Then
                                ' IsNumeric screens the text first, so plain text such as "abc"
                                ' goes straight to the error form without an exception.
                                If IsNumeric(FloatDialog.TextBoxValue.Text) Then
                                    Try
                                        ' Parsed with the current culture: "1,5" is 1.5 where the
                                        ' comma is the decimal separator.
                                        TempSetFloatValue = Convert.ToDouble(FloatDialog.TextBoxValue.Text)
                                        SetFloatValue = TempSetFloatValue
                                        PerformSetFloatValue = True
                                    Catch ex As Exception
                                        Dim FormNumberError As New FormNumberErrorOPCControls
                                        FormNumberError.ShowDialog()
                                        FormNumberError.Dispose()
                                    End Try
                                Else
                                    Dim FormNumberError As New FormNumberErrorOPCControls
                                    FormNumberError.ShowDialog()
                                    FormNumberError.Dispose()
                                End If
                            End If
                            ' Disposed after its text has been read in the OK branch.
                            FloatDialog.Dispose()
                        ' Convert.ToInt32 rejects "2.5" and anything above 2147483647, although
                        ' IsNumeric accepts both. Either reaches the number error form.
                        Case DataTypeTypes.KeyPadEntryInteger
                            Dim TempSetIntegerValue As Int32
                            Dim IntDialog As New FormDataEntryOPCControls
                            ' Hiding the period key stops the keypad from offering a decimal point
                            ' for whole-number entry.
                            IntDialog.ButtonPeriod.Visible = False
                            IntDialog.ShowDialog()
                            If IntDialog.DialogResult = DialogResult.OK Then
                                If IsNumeric(IntDialog.TextBoxValue.Text) Then
                                    Try
                                        ' Examples: "42" gives 42 and "-7" gives -7. "2147483648"
                                        ' is out of range and shows the error form.
                                        TempSetIntegerValue = Convert.ToInt32(IntDialog.TextBoxValue.Text)
                                        SetIntegerValue = TempSetIntegerValue
                                        PerformSetIntegerValue = True
                                    Catch ex As Exception
                                        Dim FormNumberError As New FormNumberErrorOPCControls
                                        FormNumberError.ShowDialog()
                                        FormNumberError.Dispose()
                                    End Try
                                Else
                                    Dim FormNumberError As New FormNumberErrorOPCControls
                                    FormNumberError.ShowDialog()
                                    FormNumberError.Dispose()
                                End If
                            End If
                            IntDialog.Dispose()
                        ' Convert.ToBoolean accepts "True" or "False" in any letter case. Only
                        ' after it throws, "1" or "-1" becomes True and "0" becomes False. "2" or
                        ' any other text shows the number error form.
                        Case DataTypeTypes.KeyPadEntryDiscrete
                            Dim TempSetDiscreteValue As Boolean
                            Dim DiscreteDialog As New FormDataEntryOPCControls
                            ' Hidden for discrete entry too, since only True, False, 1, -1 and 0
                            ' are accepted.
                            DiscreteDialog.ButtonPeriod.Visible = False
                            DiscreteDialog.ShowDialog()
                            If DiscreteDialog.DialogResult = DialogResult.OK Then
                                Try
                                    TempSetDiscreteValue = Convert.ToBoolean(DiscreteDialog.TextBoxValue.Text)
                                    SetDiscreteValue = TempSetDiscreteValue
                                    PerformSetDiscreteValue = True
                                Catch ex As Exception
                                    Try
                                        ' Reached only after Convert.ToBoolean threw, so "True"
                                        ' and "False" never get here. The comparisons are exact: "
                                        ' 1" with a space, or "+1", shows the error form.
                                        If (DiscreteDialog.TextBoxValue.Text = "1") Or (DiscreteDialog.TextBoxValue.Text = "-1") Then
                                            SetDiscreteValue = True
                                            PerformSetDiscreteValue = True
                                        ElseIf DiscreteDialog.TextBoxValue.Text = "0" Then
                                            SetDiscreteValue = False
                                            PerformSetDiscreteValue = True
                                        Else
                                            Dim FormNumberError As New FormNumberErrorOPCControls
                                            FormNumberError.ShowDialog()
                                            FormNumberError.Dispose()
                                        End If
                                    Catch e1 As Exception
                                        Dim FormNumberError As New FormNumberErrorOPCControls
                                        FormNumberError.ShowDialog()
                                        FormNumberError.Dispose()
                                    End Try
                                End Try
                            End If
                            DiscreteDialog.Dispose()
                        ' Text is written as entered, empty included.
                        Case DataTypeTypes.KeyPadEntryText
                            Dim TempSetStringValue As String
                            Dim TextDialog As New FormDataEntryOPCControls
                            ' The period key stays visible here, since the text may contain a
                            ' period.
                            TextDialog.ShowDialog()
                            If TextDialog.DialogResult = DialogResult.OK Then
                                Try
                                    TempSetStringValue = TextDialog.TextBoxValue.Text
                                    SetStringValue = TempSetStringValue
                                    PerformSetStringValue = True
                                Catch ex As Exception
                                    Dim FormNumberError As New FormNumberErrorOPCControls
                                    FormNumberError.ShowDialog()
                                    FormNumberError.Dispose()
                                End Try
                            End If
                            TextDialog.Dispose()
                        ' Same rules as KeyPadEntryFloat, using the smaller entry form.
                        Case DataTypeTypes.KeyPadEntrySmallFloat
                            Dim TempSetFloatValue As Double
                            ' Read through the same member names as FormDataEntryOPCControls,
                            ' TextBoxValue and ButtonPeriod.
                            Dim FloatDialog As New FormDataEntrySmall
                            FloatDialog.ShowDialog()
                            If FloatDialog.DialogResult = DialogResult.OK Then
                                If IsNumeric(FloatDialog.TextBoxValue.Text) Then
                                    Try
                                        TempSetFloatValue = Convert.ToDouble(FloatDialog.TextBoxValue.Text)
                                        SetFloatValue = TempSetFloatValue
                                        PerformSetFloatValue = True
                                    Catch ex As Exception
                                        Dim FormNumberError As New FormNumberErrorOPCControls
                                        FormNumberError.ShowDialog()
                                        FormNumberError.Dispose()
                                    End Try
                                Else
                                    Dim FormNumberError As New FormNumberErrorOPCControls
                                    FormNumberError.ShowDialog()
                                    FormNumberError.Dispose()
                                End If
                            End If
                            FloatDialog.Dispose()
                        ' Same rules as KeyPadEntryInteger, using the smaller entry form.
                        Case DataTypeTypes.KeyPadEntrySmallInteger
                            Dim TempSetIntegerValue As Int32
                            Dim IntDialog As New FormDataEntrySmall
                            IntDialog.ButtonPeriod.Visible = False
                            IntDialog.ShowDialog()
                            If IntDialog.DialogResult = DialogResult.OK Then
                                If IsNumeric(IntDialog.TextBoxValue.Text) Then
                                    Try
                                        ' Same conversion as the larger keypad: "12" gives 12, and
                                        ' "12.0" fails and shows the error form.
                                        TempSetIntegerValue = Convert.ToInt32(IntDialog.TextBoxValue.Text)
                                        SetIntegerValue = TempSetIntegerValue
                                        PerformSetIntegerValue = True
                                    Catch ex As Exception
                                        Dim FormNumberError As New FormNumberErrorOPCControls
                                        FormNumberError.ShowDialog()
                                        FormNumberError.Dispose()
                                    End Try
                                Else
                                    Dim FormNumberError As New FormNumberErrorOPCControls
                                    FormNumberError.ShowDialog()
                                    FormNumberError.Dispose()
                                End If
                            End If
                            IntDialog.Dispose()
                        ' Same rules as KeyPadEntryDiscrete, using the smaller entry form.
                        Case DataTypeTypes.KeyPadEntrySmallDiscrete
                            Dim TempSetDiscreteValue As Boolean
                            Dim DiscreteDialog As New FormDataEntrySmall
                            ' The period key is hidden for the small discrete form as well.
                            DiscreteDialog.ButtonPeriod.Visible = False
                            DiscreteDialog.ShowDialog()
                            If DiscreteDialog.DialogResult = DialogResult.OK Then
                                Try
                                    TempSetDiscreteValue = Convert.ToBoolean(DiscreteDialog.TextBoxValue.Text)
                                    SetDiscreteValue = TempSetDiscreteValue
                                    PerformSetDiscreteValue = True
                                Catch ex As Exception
                                    Try
                                        If (DiscreteDialog.TextBoxValue.Text = "1") Or (DiscreteDialog.TextBoxValue.Text = "-1") Then
                                            SetDiscreteValue = True
                                            PerformSetDiscreteValue = True
                                        ElseIf DiscreteDialog.TextBoxValue.Text = "0" Then
                                            SetDiscreteValue = False
                                            PerformSetDiscreteValue = True
                                        Else
                                            Dim FormNumberError As New FormNumberErrorOPCControls
                                            FormNumberError.ShowDialog()
                                            FormNumberError.Dispose()
                                        End If
                                    Catch e2 As Exception
                                        Dim FormNumberError As New FormNumberErrorOPCControls
                                        FormNumberError.ShowDialog()
                                        FormNumberError.Dispose()
                                    End Try
                                End Try
                            End If
                            DiscreteDialog.Dispose()
                        Case DataTypeTypes.KeyPadEntrySmallText
                            Dim TempSetStringValue As String
                            Dim TextDialog As New FormDataEntrySmall
                            TextDialog.ShowDialog()
                            If TextDialog.DialogResult = DialogResult.OK Then
                                Try
                                    TempSetStringValue = TextDialog.TextBoxValue.Text
                                    SetStringValue = TempSetStringValue
                                    PerformSetStringValue = True
                                Catch ex As Exception
                                    Dim FormNumberError As New FormNumberErrorOPCControls
                                    FormNumberError.ShowDialog()
                                    FormNumberError.Dispose()
                                End Try
                            End If
                            TextDialog.Dispose()
                        ' The keyboard forms return free text, written as entered.
                        Case DataTypeTypes.KeyBoardTextSmall
                            ' FormKeyboard is read through TextBoxValue, like the keypad forms.
                            Dim SmallKeyBoardDialog As New FormKeyboard
                            SmallKeyBoardDialog.ShowDialog()
                            If SmallKeyBoardDialog.DialogResult = DialogResult.OK Then
                                Try
                                    ' The text is taken with no IsNumeric check and no conversion.
                                    SetStringValue = SmallKeyBoardDialog.TextBoxValue.Text
                                    PerformSetStringValue = True
                                Catch ex As Exception
                                    Dim FormNumberError As New FormNumberErrorOPCControls
                                    FormNumberError.ShowDialog()
                                    FormNumberError.Dispose()
                                End Try
                            End If
                            SmallKeyBoardDialog.Dispose()
                        Case DataTypeTypes.KeyBoardTextMedium
                            ' The medium keyboard is read the same way as the small one.
                            Dim MediumKeyBoardDialog As New FormKeyboardMedium
                            MediumKeyBoardDialog.ShowDialog()
                            If MediumKeyBoardDialog.DialogResult = DialogResult.OK Then
                                Try
                                    SetStringValue = MediumKeyBoardDialog.TextBoxValue.Text
                                    PerformSetStringValue = True
                                Catch ex As Exception
                                    Dim FormNumberError As New FormNumberErrorOPCControls
                                    FormNumberError.ShowDialog()
                                    FormNumberError.Dispose()
                                End Try
                            End If
                            MediumKeyBoardDialog.Dispose()
                        Case DataTypeTypes.FloatNumber
                            ' A fixed value from the property, with no dialog or validation. Every
                            ' click writes it again, even if the tag already holds it.
                            SetFloatValue = m_SetValueFloatValue
                            PerformSetFloatValue = True
                        ' The confirm text uses the plain ToString of the Double, not
                        ' TextOPCSystemsFormatFloat, so 2.5 shows as "Change Value to 2.5".
                        Case DataTypeTypes.FloatNumberConfirm
                            Dim FloatConfirmDialog As New FormConfirm
                            ' Double.ToString with no format uses the current culture, so 2.5
                            ' shows as "2,5" where the comma is the decimal separator.
                            FloatConfirmDialog.TextBoxChangeValue.Text = _
                                "Change Value to " & m_SetValueFloatValue.ToString
                            FloatConfirmDialog.ShowDialog()
                            If FloatConfirmDialog.DialogResult = DialogResult.OK Then
                                ' The fixed value is read again after the dialog closes. A
                                ' property change made while the dialog is open is written, not
                                ' the value shown in the prompt.
                                SetFloatValue = m_SetValueFloatValue
                                PerformSetFloatValue = True
                            End If
                            FloatConfirmDialog.Dispose()
                        ' The yes/no modes show no value. An OK result from the dialog is taken as
                        ' Yes.
                        Case DataTypeTypes.FloatNumberYesNo
                            Dim FloatYesNoDialog As New FormYesNo
                            FloatYesNoDialog.ShowDialog()
                            If FloatYesNoDialog.DialogResult = DialogResult.OK Then
                                SetFloatValue = m_SetValueFloatValue
                                PerformSetFloatValue = True
                            End If
                            FloatYesNoDialog.Dispose()
                        Case DataTypeTypes.IntegerNumber
                            ' A fixed integer, boxed as Int32 when written.
                            SetIntegerValue = m_SetValueIntegerValue
                            PerformSetIntegerValue = True
                        Case DataTypeTypes.IntegerNumberConfirm
                            Dim IntegerConfirmDialog As New FormConfirm
                            IntegerConfirmDialog.TextBoxChangeValue.Text = _
                                "Change Value to " & m_SetValueIntegerValue.ToString
                            IntegerConfirmDialog.ShowDialog()
                            If IntegerConfirmDialog.DialogResult = DialogResult.OK Then
                                ' As for the float confirm, the value is read again after the
                                ' dialog closes.
                                SetIntegerValue = m_SetValueIntegerValue
                                PerformSetIntegerValue = True
                            End If
                            IntegerConfirmDialog.Dispose()
                        Case DataTypeTypes.IntegerNumberYesNo
                            Dim IntegerYesNoDialog As New FormYesNo
                            IntegerYesNoDialog.ShowDialog()
                            If IntegerYesNoDialog.DialogResult = DialogResult.OK Then
                                SetIntegerValue = m_SetValueIntegerValue
                                PerformSetIntegerValue = True
                            End If
                            IntegerYesNoDialog.Dispose()
                        Case DataTypeTypes.LogicalDiscrete
                            'Discrete type selected is As reguired by control
                            Select Case m_SetValueBooleanValue
                                Case SetDiscreteTypes.SetToFalse
                                    ' No dialog: every click writes False, whatever the tag
                                    ' currently holds.
                                    SetDiscreteValue = False
                                    PerformSetDiscreteValue = True
                                Case SetDiscreteTypes.SetToFalseConfirm
                                    Dim FalseConfirmDialog As New FormConfirm
                                    ' Labels come from the Text format strings, so the dialog uses
                                    ' the same true/false words as the button text.
                                    FalseConfirmDialog.TextBoxChangeValue.Text = _
                                        "Change Value to " & m_TextFormatBooleanFalse
                                    ' The prompt reads, for example, "Change Value to OFF" when
                                    ' TextOPCSystemsFormatBooleanFalse is "OFF".
                                    FalseConfirmDialog.ShowDialog()
                                    If FalseConfirmDialog.DialogResult = DialogResult.OK Then
                                        SetDiscreteValue = False
                                        PerformSetDiscreteValue = True
                                    End If
                                    FalseConfirmDialog.Dispose()
                                Case SetDiscreteTypes.SetToFalseYesNo
                                    Dim FalseYesNoDialog As New FormYesNo
                                    FalseYesNoDialog.ShowDialog()
                                    If FalseYesNoDialog.DialogResult = DialogResult.OK Then
                                        SetDiscreteValue = False
                                        PerformSetDiscreteValue = True
                                    End If
                                    FalseYesNoDialog.Dispose()
                                Case SetDiscreteTypes.SetToTrue
                                    ' No dialog: every click writes True.
                                    SetDiscreteValue = True
                                    PerformSetDiscreteValue = True
                                Case SetDiscreteTypes.SetToTrueConfirm
                                    Dim TrueConfirmDialog As New FormConfirm
                                    TrueConfirmDialog.TextBoxChangeValue.Text = _
                                        "Change Value to " & m_TextFormatBooleanTrue
                                    TrueConfirmDialog.ShowDialog()
                                    If TrueConfirmDialog.DialogResult = DialogResult.OK Then
                                        SetDiscreteValue = True
                                        PerformSetDiscreteValue = True
                                    End If
                                    TrueConfirmDialog.Dispose()
                                Case SetDiscreteTypes.SetToTrueYesNo
                                    Dim TrueYesNoDialog As New FormYesNo
                                    TrueYesNoDialog.ShowDialog()
                                    If TrueYesNoDialog.DialogResult = DialogResult.OK Then
                                        SetDiscreteValue = True
                                        PerformSetDiscreteValue = True
                                    End If
                                    TrueYesNoDialog.Dispose()
                                ' Toggles using the last update of the set-value path. CType
                                ' follows VB rules: a non-zero number or "True" reads as True, so
                                ' False is written, and 0 or "False" leads to True. A value that
                                ' cannot convert throws, the inner Catch ends it, and nothing is
                                ' written. With bad quality, or no update yet (the flag starts
                                ' False), nothing is written.
                                Case SetDiscreteTypes.ToggleValue
                                    If m_LastSetValueQuality Then
                                        'No Operator Dialog, Toggle State of Tag Set Directly
                                        If CType(m_LastSetValue, Boolean) Then
                                            SetDiscreteValue = False
                                            PerformSetDiscreteValue = True
                                        Else
                                            ' Here the quality gate passed and CType gave False,
                                            ' so True is written. Example: a last reading of 0
                                            ' writes True, and a last reading of 5 writes False.
                                            SetDiscreteValue = True
                                            PerformSetDiscreteValue = True
                                        End If
                                    Else
                                        'Last Value has Bad Quality, Do Nothing
                                    End If
                                ' The label is chosen before the dialog opens, but the written
                                ' value reads m_LastSetValue again after it closes. Updates
                                ' delivered by Invoke while the modal dialog runs can change that
                                ' value in between.
                                Case SetDiscreteTypes.ToggleValueConfirm
                                    If m_LastSetValueQuality Then
                                        'Use Operator Yes No Dialog Box to Toggle State of Tag
                                        Dim YesNoDialogConfirm As New FormConfirm
                                        If CType(m_LastSetValue, Boolean) Then
                                            YesNoDialogConfirm.TextBoxChangeValue.Text = _
                                                "Change Value to " & m_TextFormatBooleanFalse
                                        Else
                                            YesNoDialogConfirm.TextBoxChangeValue.Text = _
                                                "Change Value to " & m_TextFormatBooleanTrue
                                        End If

                                        YesNoDialogConfirm.ShowDialog()
                                        If YesNoDialogConfirm.DialogResult = DialogResult.OK Then
                                            'User Pressed Yes
                                            If CType(m_LastSetValue, Boolean) Then
                                                SetDiscreteValue = False
                                                PerformSetDiscreteValue = True
                                            Else
                                                SetDiscreteValue = True
                                                PerformSetDiscreteValue = True
                                            End If
                                        Else
                                            'User Pressed No
                                        End If
                                        YesNoDialogConfirm.Dispose()
                                    Else
                                        'Last Value has Bad Quality, Do Nothing
                                    End If
                                Case SetDiscreteTypes.ToggleValueYesNo
                                    ' Same quality gate as the other toggles. Before the first
                                    ' good update, or while quality is bad, no dialog opens and
                                    ' nothing is written.
                                    If m_LastSetValueQuality Then
                                        Dim YesNoDialogYesNo As New FormYesNo
                                        YesNoDialogYesNo.ShowDialog()
                                        If YesNoDialogYesNo.DialogResult = DialogResult.OK Then
                                            'User Pressed Yes
                                            If CType(m_LastSetValue, Boolean) Then
                                                SetDiscreteValue = False
                                                PerformSetDiscreteValue = True
                                            Else
                                                SetDiscreteValue = True
                                                PerformSetDiscreteValue = True
                                            End If
                                        Else
                                            'User Pressed No
                                        End If
                                        YesNoDialogYesNo.Dispose()
                                    Else
                                        'Last Value has Bad Quality, Do Nothing
                                    End If
                                ' WhileDown modes write only on MouseDown and MouseUp, so a click
                                ' adds no write of its own.
                                Case SetDiscreteTypes.WhileDownFalse
                                    'Do Nothing for Click Event
                                    PerformSetDiscreteValue = False
                                Case SetDiscreteTypes.WhileDownTrue
                                    'Do Nothing for Click Event
                                    PerformSetDiscreteValue = False
                            End Select
                        Case DataTypeTypes.TextString
                            ' Written as a boxed String. With the default "", each click writes an
                            ' empty string.
                            SetStringValue = m_SetValueStringValue
                            PerformSetStringValue = True
                        Case DataTypeTypes.TextStringConfirm
                            Dim StringConfirmDialog As New FormConfirm
                            ' A value of "Pump On" gives the prompt "Change Value to Pump On". An
                            ' empty value leaves the prompt ending after "to ".
                            StringConfirmDialog.TextBoxChangeValue.Text = _
                                "Change Value to " & m_SetValueStringValue
                            StringConfirmDialog.ShowDialog()
                            If StringConfirmDialog.DialogResult = DialogResult.OK Then
                                ' Read again after the dialog closes, as in the numeric confirm
                                ' modes.
                                SetStringValue = m_SetValueStringValue
                                PerformSetStringValue = True
                            End If
                            StringConfirmDialog.Dispose()
                        Case DataTypeTypes.TextStringYesNo
                            Dim StringYesNoDialog As New FormYesNo
                            StringYesNoDialog.ShowDialog()
                            If StringYesNoDialog.DialogResult = DialogResult.OK Then
                                SetStringValue = m_SetValueStringValue
                                PerformSetStringValue = True
                            End If
                            StringYesNoDialog.Dispose()
                    End Select
                    ' Dim x(0) holds one element. The path, value and event arrays are parallel,
                    ' with index 0 for this single write.
                    If PerformSetDiscreteValue Then
                        Dim TagPathArray(0) As String
                        Dim TagValuesArray(0) As Object
                        TagPathArray(0) = CurrentSetValueTagPath
                        TagValuesArray(0) = SetDiscreteValue

                        ' The longer overload with the event arrays is used only when operator
                        ' events are on. Otherwise the short overload with two empty strings is
                        ' used.
                        If m_SetValueOperatorEvent Then
                            Dim EventDescriptionArray(0) As String
                            Dim EventPriorityArray(0) As Integer
                            Dim EventGroupArray(0) As String
                            Dim EventTimeStampArray(0) As Date
                            EventDescriptionArray(0) = m_SetValueOperatorEventDescription
                            EventPriorityArray(0) = m_SetValueOperatorEventPriority
                            EventGroupArray(0) = m_SetValueOperatorEventGroup
                            ' The event time is the local clock at the moment of writing, after
                            ' any dialog has closed.
                            EventTimeStampArray(0) = Now

                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, False, EventTimeStampArray, True, EventDescriptionArray, EventPriorityArray, EventGroupArray, "", "")
                        Else
                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, "", "")
                        End If
                    End If
                    If PerformSetFloatValue Then
                        Dim TagPathArray(0) As String
                        Dim TagValuesArray(0) As Object
                        TagPathArray(0) = CurrentSetValueTagPath
                        ' Boxed as Double, so a fixed value of 5 is sent as the Double 5.0, not as
                        ' an Integer.
                        TagValuesArray(0) = SetFloatValue

                        If m_SetValueOperatorEvent Then
                            Dim EventDescriptionArray(0) As String
                            Dim EventPriorityArray(0) As Integer
                            Dim EventGroupArray(0) As String
                            Dim EventTimeStampArray(0) As Date
                            EventDescriptionArray(0) = m_SetValueOperatorEventDescription
                            EventPriorityArray(0) = m_SetValueOperatorEventPriority
                            EventGroupArray(0) = m_SetValueOperatorEventGroup
                            EventTimeStampArray(0) = Now

                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, False, EventTimeStampArray, True, EventDescriptionArray, EventPriorityArray, EventGroupArray, "", "")
                        Else
                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, "", "")
                        End If
                    End If
                    If PerformSetIntegerValue Then
                        Dim TagPathArray(0) As String
                        Dim TagValuesArray(0) As Object
                        TagPathArray(0) = CurrentSetValueTagPath
                        ' Boxed as Int32 in every integer mode, fixed or entered.
                        TagValuesArray(0) = SetIntegerValue

                        If m_SetValueOperatorEvent Then
                            Dim EventDescriptionArray(0) As String
                            Dim EventPriorityArray(0) As Integer
                            Dim EventGroupArray(0) As String
                            Dim EventTimeStampArray(0) As Date
                            EventDescriptionArray(0) = m_SetValueOperatorEventDescription
                            EventPriorityArray(0) = m_SetValueOperatorEventPriority
                            EventGroupArray(0) = m_SetValueOperatorEventGroup
                            EventTimeStampArray(0) = Now

                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, False, EventTimeStampArray, True, EventDescriptionArray, EventPriorityArray, EventGroupArray, "", "")
                        Else
                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, "", "")
                        End If
                    End If
                    If PerformSetStringValue Then
                        Dim TagPathArray(0) As String
                        Dim TagValuesArray(0) As Object
                        TagPathArray(0) = CurrentSetValueTagPath
                        ' Boxed as String, possibly empty.
                        TagValuesArray(0) = SetStringValue

                        If m_SetValueOperatorEvent Then
                            Dim EventDescriptionArray(0) As String
                            Dim EventPriorityArray(0) As Integer
                            Dim EventGroupArray(0) As String
                            Dim EventTimeStampArray(0) As Date
                            EventDescriptionArray(0) = m_SetValueOperatorEventDescription
                            EventPriorityArray(0) = m_SetValueOperatorEventPriority
                            EventGroupArray(0) = m_SetValueOperatorEventGroup
                            EventTimeStampArray(0) = Now

                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, False, EventTimeStampArray, True, EventDescriptionArray, EventPriorityArray, EventGroupArray, "", "")
                        Else
                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, "", "")
                        End If
                    End If
                Catch e2 As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    'Used for Mouse Up and Mouse Down Set Value.  Click Set Value Processed on Click Event
    Private Sub OPCControlsButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' In the WhileDown modes, pressing writes the held value and MouseUp writes the opposite:
        ' WhileDownTrue writes True on press and False on release, WhileDownFalse the reverse.
        ' e.Button is not checked, so any mouse button triggers it. Data types not listed in the
        ' Select pass through with nothing written.
        Try
            ' Same guard as Click: with writing off or no path, press and release do nothing.
            If m_SetValue And (m_SetValueTagPath <> "") Then
                Dim PerformSetDiscreteValue As Boolean
                Dim SetDiscreteValue As Boolean
                Dim CurrentSetValueTagPath As String
                PerformSetDiscreteValue = False
                ' Captured at the press. MouseUp captures its own copy, so a path change between
                ' press and release sends the two writes to different paths.
                CurrentSetValueTagPath = m_SetValueTagPath
                Try
                    Select Case m_SetValueDataType
                        Case DataTypeTypes.FloatNumber
                            'MouseDown and MouseUp Event for Setting Values ignored if Not Boolean
                            PerformSetDiscreteValue = False
                        Case DataTypeTypes.IntegerNumber
                            'MouseDown and MouseUp Event for Setting Values ignored if Not Boolean
                            PerformSetDiscreteValue = False
                        ' Only LogicalDiscrete can lead to a write. The Confirm and YesNo discrete
                        ' modes have no Case in the inner Select, so a press in those modes writes
                        ' nothing.
                        Case DataTypeTypes.LogicalDiscrete
                            'Discrete type selected is As reguired by control
                            Select Case m_SetValueBooleanValue
                                Case SetDiscreteTypes.SetToFalse
                                    'Click Event Only for Setting Values
                                    PerformSetDiscreteValue = False
                                Case SetDiscreteTypes.SetToTrue
                                    'Click Event Only for Setting Values
                                    PerformSetDiscreteValue = False
                                Case SetDiscreteTypes.ToggleValue
                                    'Click Event Only for Setting Values
                                    PerformSetDiscreteValue = False
                                ' Press writes False; the matching release in MouseUp writes True.
                                Case SetDiscreteTypes.WhileDownFalse
                                    SetDiscreteValue = False
                                    PerformSetDiscreteValue = True
                                Case SetDiscreteTypes.WhileDownTrue
                                    SetDiscreteValue = True
                                    PerformSetDiscreteValue = True
                            End Select
                        Case DataTypeTypes.TextString
                            'MouseDown and MouseUp Event for Setting Values ignored if Not Boolean
                            PerformSetDiscreteValue = False
                    End Select
                    If PerformSetDiscreteValue Then
                        Dim TagPathArray(0) As String
                        Dim TagValuesArray(0) As Object
                        TagPathArray(0) = CurrentSetValueTagPath
                        TagValuesArray(0) = SetDiscreteValue

                        If m_SetValueOperatorEvent Then
                            Dim EventDescriptionArray(0) As String
                            Dim EventPriorityArray(0) As Integer
                            Dim EventGroupArray(0) As String
                            EventDescriptionArray(0) = m_SetValueOperatorEventDescription
                            EventPriorityArray(0) = m_SetValueOperatorEventPriority
                            EventGroupArray(0) = m_SetValueOperatorEventGroup

                            ' Nothing is passed where Click passes a one-element array holding
                            ' Now, so press and release writes carry no event timestamp array.
                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, False, Nothing, True, EventDescriptionArray, EventPriorityArray, EventGroupArray, "", "")
                        Else
                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, "", "")
                        End If
                    End If
                Catch e2 As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    'Used for Mouse Up and Mouse Down Set Value.  Click Set Value Processed on Click Event
    Private Sub OPCControlsButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Mirror of MouseDown for the release, with the same guards and data-type handling.
        Try
            If m_SetValue And (m_SetValueTagPath <> "") Then
                Dim PerformSetDiscreteValue As Boolean
                Dim SetDiscreteValue As Boolean
                Dim CurrentSetValueTagPath As String
                PerformSetDiscreteValue = False
                ' The path in force at release, which may differ from the one captured at the
                ' press.
                CurrentSetValueTagPath = m_SetValueTagPath
                Try
                    Select Case m_SetValueDataType
                        Case DataTypeTypes.FloatNumber
                            'MouseDown and MouseUp Event for Setting Values ignored if Not Boolean
                            PerformSetDiscreteValue = False
                        Case DataTypeTypes.IntegerNumber
                            'MouseDown and MouseUp Event for Setting Values ignored if Not Boolean
                            PerformSetDiscreteValue = False
                        ' Same inner Select as MouseDown. The Confirm, YesNo and ToggleValue modes
                        ' write nothing on release.
                        Case DataTypeTypes.LogicalDiscrete
                            'Discrete type selected is As reguired by control
                            Select Case m_SetValueBooleanValue
                                Case SetDiscreteTypes.SetToFalse
                                    'Click Event Only for Setting Values
                                    PerformSetDiscreteValue = False
                                Case SetDiscreteTypes.SetToTrue
                                    'Click Event Only for Setting Values
                                    PerformSetDiscreteValue = False
                                Case SetDiscreteTypes.ToggleValue
                                    'Click Event Only for Setting Values
                                    PerformSetDiscreteValue = False
                                ' Release writes the opposite of the press value.
                                Case SetDiscreteTypes.WhileDownFalse
                                    SetDiscreteValue = True
                                    PerformSetDiscreteValue = True
                                Case SetDiscreteTypes.WhileDownTrue
                                    SetDiscreteValue = False
                                    PerformSetDiscreteValue = True
                            End Select
                        Case DataTypeTypes.TextString
                            'MouseDown and MouseUp Event for Setting Values ignored if Not Boolean
                            PerformSetDiscreteValue = False
                    End Select
                    If PerformSetDiscreteValue Then
                        Dim TagPathArray(0) As String
                        Dim TagValuesArray(0) As Object
                        TagPathArray(0) = CurrentSetValueTagPath
                        TagValuesArray(0) = SetDiscreteValue

                        If m_SetValueOperatorEvent Then
                            Dim EventDescriptionArray(0) As String
                            Dim EventPriorityArray(0) As Integer
                            Dim EventGroupArray(0) As String
                            EventDescriptionArray(0) = m_SetValueOperatorEventDescription
                            EventPriorityArray(0) = m_SetValueOperatorEventPriority
                            EventGroupArray(0) = m_SetValueOperatorEventGroup

                            ' As at the press, Nothing is passed for the event timestamps.
                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, False, Nothing, True, EventDescriptionArray, EventPriorityArray, EventGroupArray, "", "")
                        Else
                            ModuleOPCSystems.WriteTags(TagPathArray, TagValuesArray, "", "")
                        End If
                    End If
                Catch e2 As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Public Fields"

    ''' <summary>
    ''' The Select in the Click handler has a branch for every member; MouseDown and MouseUp handle
    ''' only FloatNumber, IntegerNumber, LogicalDiscrete and TextString.
    ''' </summary>
    Public Enum DataTypeTypes
        ''' <summary>
        ''' Members are numbered from 0 in declaration order, so FloatNumber is 0. The field default
        ''' is LogicalDiscrete, set by its initializer, not this zero.
        ''' </summary>
        FloatNumber
        IntegerNumber
        LogicalDiscrete
        TextString
        KeyPadEntryFloat
        KeyPadEntryInteger
        KeyPadEntryDiscrete
        KeyPadEntryText
        KeyBoardTextSmall
        KeyBoardTextMedium
        FloatNumberConfirm
        IntegerNumberConfirm
        TextStringConfirm
        FloatNumberYesNo
        IntegerNumberYesNo
        TextStringYesNo
        ''' <summary>
        ''' The Small variants repeat the KeyPadEntry rules using FormDataEntrySmall.
        ''' </summary>
        KeyPadEntrySmallFloat
        KeyPadEntrySmallInteger
        KeyPadEntrySmallDiscrete
        KeyPadEntrySmallText
    End Enum

    ''' <summary>
    ''' WhileDownTrue and WhileDownFalse act only through MouseDown and MouseUp. The Confirm and
    ''' YesNo variants act only through Click.
    ''' </summary>
    Public Enum SetDiscreteTypes
        ''' <summary>
        ''' SetToFalse is 0, so a SetDiscreteTypes variable without an initializer holds SetToFalse.
        ''' m_SetValueBooleanValue is initialized to ToggleValue instead.
        ''' </summary>
        SetToFalse
        SetToTrue
        ToggleValue
        WhileDownTrue
        WhileDownFalse
        SetToFalseConfirm
        SetToTrueConfirm
        ToggleValueConfirm
        SetToFalseYesNo
        SetToTrueYesNo
        ToggleValueYesNo
    End Enum

    ''' <summary>
    ''' Must match the parameters of SetFinalValues; Invoke passes its object array to them by
    ''' position.
    ''' </summary>
    Public Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)

#End Region

#Region "Private Fields"

    ''' <summary>
    ''' Stays unassigned until Init creates it. StartRuntime and Dispose both use it as the
    ''' registration key.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Set by StartRuntime and never cleared. Dispose removes the registration only when it is
    ''' True.
    ''' </summary>
    Private m_InRuntime As Boolean
    ''' <summary>
    ''' Off by default, so a newly placed button only displays values.
    ''' </summary>
    Private m_SetValue As Boolean = False
    Private m_SetValueTagPath As String = ""
    ''' <summary>
    ''' The LogicalDiscrete and ToggleValue defaults here must match the values tested in the
    ''' ShouldSerialize functions.
    ''' </summary>
    Private m_SetValueDataType As DataTypeTypes = DataTypeTypes.LogicalDiscrete
    ''' <summary>
    ''' No initializer, so it starts at 0.0. That matches DefaultValue(0.0) on its property, so it
    ''' is left out of designer code until changed.
    ''' </summary>
    Private m_SetValueFloatValue As Double
    Private m_SetValueIntegerValue As Integer
    Private m_SetValueBooleanValue As SetDiscreteTypes = SetDiscreteTypes.ToggleValue
    ''' <summary>
    ''' Raw last value and quality of the set-value path. The quality starts False, so ToggleValue
    ''' and ToggleValueConfirm write nothing until the first good update.
    ''' </summary>
    Private m_LastSetValue As Object
    Private m_LastSetValueQuality As Boolean
    Private m_SetValueStringValue As String = ""
    Private m_SetValueOperatorEvent As Boolean = False
    Private m_SetValueOperatorEventDescription As String = ""
    Private m_SetValueOperatorEventPriority As Integer = 0
    ''' <summary>
    ''' Must match DefaultValue("Operator Events") on its property.
    ''' </summary>
    Private m_SetValueOperatorEventGroup As String = "Operator Events"
    Private m_TextTagPath As String = ""
    ''' <summary>
    ''' Five question marks, the same default as m_TagBadQualityText.
    ''' </summary>
    Private m_TextBadQualityText As String = "?????"
    Private m_TextFormatFloat As String = "0.000"
    Private m_TextFormatInteger As String = "0"
    Private m_TextFormatBooleanTrue As String = "True"
    Private m_TextFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' "{0}" shows the string unchanged.
    ''' </summary>
    Private m_TextFormatString As String = "{0}"
    ''' <summary>
    ''' Starts False, matching DefaultValue(False).
    ''' </summary>
    Private m_TextShowTimeStamp As Boolean
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    Private m_BackColorTagPath As String = ""
    ''' <summary>
    ''' Colours are held as Object and converted to Color by the property getters. The
    ''' ShouldSerialize functions compare against these initial values.
    ''' </summary>
    Private m_BackColorTrue As Object = Color.Lime
    Private m_BackColorFalse As Object = Color.Red
    Private m_BackColorBadQualityColor As Object = Color.Yellow
    Private m_EnabledTagPath As String = ""
    ''' <summary>
    ''' Enabled on bad quality by default, so clicks stay possible while the Enabled path is
    ''' unreadable.
    ''' </summary>
    Private m_EnabledBadQualityEnabled As Boolean = True
    Private m_EnabledOnTrue As Boolean = True
    Private m_ForeColorTagPath As String = ""
    Private m_ForeColorTrue As Object = Color.DarkGreen
    Private m_ForeColorFalse As Object = Color.DarkRed
    Private m_ForeColorBadQualityColor As Object = Color.Gray
    Private m_ImageIndexTagPath As String = ""
    ''' <summary>
    ''' -1 is the no-image index.
    ''' </summary>
    Private m_ImageIndexBadQualityIndex As Integer = -1
    Private m_ImageIndexGain As Double = 1.0#
    Private m_ImageIndexOffset As Integer = 0
    Private m_Location_X_TagPath As String = ""
    Private m_Location_X_BadQualityPosition As Integer = 0
    Private m_Location_X_Gain As Double = 1.0#
    Private m_Location_X_Offset As Integer = 0
    Private m_Location_Y_TagPath As String = ""
    Private m_Location_Y_BadQualityPosition As Integer = 0
    Private m_Location_Y_Gain As Double = 1.0#
    Private m_Location_Y_Offset As Integer = 0
    Private m_Size_Width_TagPath As String = ""
    ''' <summary>
    ''' The bad-quality width of 100 and height of 16 are fixed values, independent of the size
    ''' drawn in the designer.
    ''' </summary>
    Private m_Size_Width_BadQualityWidth As Integer = 100
    Private m_Size_Width_Gain As Double = 1.0#
    Private m_Size_Width_Offset As Integer = 0
    Private m_Size_Height_TagPath As String = ""
    Private m_Size_Height_BadQualityHeight As Integer = 16
    Private m_Size_Height_Gain As Double = 1.0#
    Private m_Size_Height_Offset As Integer = 0
    Private m_TagTagPath As String = ""
    Private m_TagBadQualityText As String = "?????"
    Private m_TagFormatFloat As String = "0.000"
    Private m_TagFormatInteger As String = "0"
    Private m_TagFormatBooleanTrue As String = "True"
    Private m_TagFormatBooleanFalse As String = "False"
    Private m_TagShowTimeStamp As Boolean
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    Private m_VisibleTagPath As String = ""
    Private m_VisibleBadQualityVisible As Boolean = True
    Private m_VisibleOnTrue As Boolean = True
    Private m_BackColorV02TagPath As String = ""
    ''' <summary>
    ''' Every lower BackColor slot defaults to Lime, like slot 1.
    ''' </summary>
    Private m_BackColorV02True As Object = Color.Lime
    Private m_BackColorV03TagPath As String = ""
    Private m_BackColorV03True As Object = Color.Lime
    Private m_BackColorV04TagPath As String = ""
    Private m_BackColorV04True As Object = Color.Lime
    Private m_BackColorV05TagPath As String = ""
    Private m_BackColorV05True As Object = Color.Lime
    ''' <summary>
    ''' Per-slot BackColor state. A False quality also stands for "not reported yet".
    ''' </summary>
    Private m_BackgroundTagV01Value As Boolean
    ''' <summary>
    ''' All ten BackColor fields start False, so a configured slot counts as bad until its first
    ''' good update.
    ''' </summary>
    Private m_BackgroundTagV01Quality As Boolean
    Private m_BackgroundTagV02Value As Boolean
    Private m_BackgroundTagV02Quality As Boolean
    Private m_BackgroundTagV03Value As Boolean
    Private m_BackgroundTagV03Quality As Boolean
    Private m_BackgroundTagV04Value As Boolean
    Private m_BackgroundTagV04Quality As Boolean
    Private m_BackgroundTagV05Value As Boolean
    Private m_BackgroundTagV05Quality As Boolean
    Private m_ForeColorV02TagPath As String = ""
    Private m_ForeColorV02True As Object = Color.DarkGreen
    Private m_ForeColorV03TagPath As String = ""
    Private m_ForeColorV03True As Object = Color.DarkGreen
    Private m_ForeColorV04TagPath As String = ""
    Private m_ForeColorV04True As Object = Color.DarkGreen
    Private m_ForeColorV05TagPath As String = ""
    Private m_ForeColorV05True As Object = Color.DarkGreen
    ''' <summary>
    ''' Per-slot ForeColor state, with the same meaning as the BackColor fields.
    ''' </summary>
    Private m_ForeColorTagV01Value As Boolean
    ''' <summary>
    ''' All ten ForeColor fields start False, with the same effect as for BackColor.
    ''' </summary>
    Private m_ForeColorTagV01Quality As Boolean
    Private m_ForeColorTagV02Value As Boolean
    Private m_ForeColorTagV02Quality As Boolean
    Private m_ForeColorTagV03Value As Boolean
    Private m_ForeColorTagV03Quality As Boolean
    Private m_ForeColorTagV04Value As Boolean
    Private m_ForeColorTagV04Quality As Boolean
    Private m_ForeColorTagV05Value As Boolean
    Private m_ForeColorTagV05Quality As Boolean
    ''' <summary>
    ''' Field initializers run right after MyBase.New, so both delegates exist before Init calls
    ''' StartRuntime.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)
    ''' <summary>
    ''' Held in a field, so the same delegate instance is passed to AddControlGUID at every
    ''' registration.
    ''' </summary>
    Private ControlUpdateDelegate As New ModuleOPCSystems.DelegateControlUpdateValues(AddressOf UpdateValues)

#End Region

#Region "In Design Mode"

    ''' <summary>
    ''' Cache for IsInDesignMode. Only a successful check sets m_DesignModeHasBeenChecked.
    ''' </summary>
    Private m_DesignModeHasBeenChecked As Boolean = False
    ''' <summary>
    ''' Meaningful only once m_DesignModeHasBeenChecked is True.
    ''' </summary>
    Private m_InDesignMode As Boolean = False

#End Region

End Class
