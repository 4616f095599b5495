' Shows a scrolling line of text built from the live values of a list of OPC tags, and drives
' Enabled, ForeColor, BackColor, ImageIndex, position, size, Tag and Visible from further tag
' paths. A System.Threading.Timer fires every 100 ms on a pool thread and rebuilds the visible
' window of text from m_Messages. Tag updates arrive through UpdateValues. Both routes pass
' through SetValues, which uses Invoke to move onto the UI thread, so SetFinalValues is the one
' place that writes to the control. Every property setter calls StartRuntime, which registers the
' whole current list of tag paths with ModuleOPCSystems under this instance's GUID, and
' ISerializable stores the settings under a version number so that older streams still load.
Imports System.ComponentModel
Imports System.Threading

''' <summary>
''' Label subclass whose Text is overwritten by the timer on every tick at runtime, so text assigned
''' directly to the control does not last there. The toolbox uses the standard Label bitmap for it.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(Label))> Public Class OPCControlsScrollingText

    Inherits Label
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Field initializers, including the timer, run before this body. Init must follow
    ''' InitializeComponent so that a GUID exists before StartRuntime tries to register. No tag
    ''' paths are set at this point, so registration normally happens later, each time a tag-path
    ''' property is assigned and its setter calls StartRuntime.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Init()
    End Sub

    ''' <summary>
    ''' Random identifier created once in Init and passed to ModuleOPCSystems with every
    ''' registration. While it is empty, StartRuntime returns without registering anything.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Becomes True only after a registration with at least one tag path, and nothing sets it back
    ''' to False. UpdateValues discards every update that arrives before then.
    ''' </summary>
    Private m_InRuntime As Boolean
    ''' <summary>
    ''' 1-based start of the visible window inside the joined message text, matching Mid's indexing.
    ''' It is a Double so that speeds below one character per tick add up across ticks. Setting a
    ''' new message list resets it to 0.
    ''' </summary>
    Private m_MessageCharIndex As Double = 0.0R
    ''' <summary>
    ''' Current display text for each message, at the same index as its entry in m_TagMessages. It
    ''' is resized whenever the list is replaced, written by SetFinalValues on the UI thread, and
    ''' read by the timer tick.
    ''' </summary>
    Private m_Messages() As String
    ''' <summary>
    ''' Per-message configuration: tag path, float and integer formats, Boolean texts, timestamp
    ''' option and format, and bad-quality text.
    ''' </summary>
    Private m_TagMessages() As ClassScrollingTextTag
    ''' <summary>
    ''' Width of the visible window in characters. The joined text is also padded with spaces to at
    ''' least this length.
    ''' </summary>
    Private m_TextMessageLength As Integer = 50
    ''' <summary>
    ''' Scroll speed. There are 600 ticks of 100 ms in a minute, so each tick moves the window
    ''' forward by CharsPerMinute / 600 characters.
    ''' </summary>
    Private m_CharsPerMinute As Integer = 600
    ''' <summary>
    ''' Added after every message, including the last one, so it also separates the last message
    ''' from the first when the text wraps around.
    ''' </summary>
    Private m_TextBetweenMessages As String = "  -  "

    ''' <summary>
    ''' An empty path means BackColor is not driven by a tag. Empty paths are never registered and
    ''' are skipped in the priority walk.
    ''' </summary>
    Private m_BackColorTagPath As String = ""
    ''' <summary>
    ''' Colors are stored boxed in Object fields. Every read casts them back with CType(..., Color),
    ''' and the ShouldSerialize methods compare them against these same initial colors.
    ''' </summary>
    Private m_BackColorTrue As Object = Color.Lime
    Private m_BackColorFalse As Object = Color.Red
    Private m_BackColorBadQualityColor As Object = Color.Yellow

    ''' <summary>
    ''' Path whose value, read as true or false, sets Enabled. The next two fields give the result
    ''' for bad quality and say whether True means enabled.
    ''' </summary>
    Private m_EnabledTagPath As String = ""
    Private m_EnabledBadQualityEnabled As Boolean = True
    ''' <summary>
    ''' When False the mapping is reversed, so a True tag value disables the label and a False one
    ''' enables it.
    ''' </summary>
    Private m_EnabledOnTrue As Boolean = True

    ''' <summary>
    ''' First and highest-priority ForeColor tag. Its False and bad-quality colors are also the ones
    ''' used when the lower-priority tags 2 to 5 decide the outcome.
    ''' </summary>
    Private m_ForeColorTagPath As String = ""
    Private m_ForeColorTrue As Object = Color.DarkGreen
    Private m_ForeColorFalse As Object = Color.DarkRed
    Private m_ForeColorBadQualityColor As Object = Color.Gray

    ''' <summary>
    ''' ImageIndex is computed as Int(Gain * value) + Offset. The bad-quality index of -1 is the
    ''' Label value for no image.
    ''' </summary>
    Private m_ImageIndexTagPath As String = ""
    Private m_ImageIndexBadQualityIndex As Integer = -1
    Private m_ImageIndexGain As Double = 1.0R
    Private m_ImageIndexOffset As Integer = 0

    ''' <summary>
    ''' The position and size groups follow one pattern: a tag path, a fixed fallback used on bad
    ''' quality, and Gain and Offset for Int(Gain * value) + Offset.
    ''' </summary>
    Private m_Location_X_TagPath As String = ""
    Private m_Location_X_BadQualityPosition As Integer = 0
    Private m_Location_X_Gain As Double = 1.0R
    Private m_Location_X_Offset As Integer = 0

    Private m_Location_Y_TagPath As String = ""
    Private m_Location_Y_BadQualityPosition As Integer = 0
    Private m_Location_Y_Gain As Double = 1.0R
    Private m_Location_Y_Offset As Integer = 0

    Private m_Size_Width_TagPath As String = ""
    Private m_Size_Width_BadQualityWidth As Integer = 100
    Private m_Size_Width_Gain As Double = 1.0R
    Private m_Size_Width_Offset As Integer = 0

    Private m_Size_Height_TagPath As String = ""
    Private m_Size_Height_BadQualityHeight As Integer = 16
    Private m_Size_Height_Gain As Double = 1.0R
    Private m_Size_Height_Offset As Integer = 0

    ''' <summary>
    ''' Settings for writing a formatted tag value into the control's Tag property. They match the
    ''' per-message options in ClassScrollingTextTag but apply to this single path.
    ''' </summary>
    Private m_TagTagPath As String = ""
    Private m_TagBadQualityText As String = "?????"
    Private m_TagFormatFloat As String = "0.000"
    Private m_TagFormatInteger As String = "0"
    Private m_TagFormatBooleanTrue As String = "True"
    Private m_TagFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' When True, Tag receives the update's time stamp in m_TagShowTimeStampFormat instead of the
    ''' value, whatever the quality.
    ''' </summary>
    Private m_TagShowTimeStamp As Boolean
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    ''' <summary>
    ''' Path whose value, read as true or false, sets Visible. The same bad-quality and OnTrue rules
    ''' as Enabled apply.
    ''' </summary>
    Private m_VisibleTagPath As String = ""
    Private m_VisibleBadQualityVisible As Boolean = True
    Private m_VisibleOnTrue As Boolean = True

    ''' <summary>
    ''' Lower-priority BackColor tags 2 to 5. Each has only a True color, because the False and
    ''' bad-quality colors are shared with the first tag.
    ''' </summary>
    Private m_BackColorV02TagPath As String = ""
    Private m_BackColorV02True As Object = Color.Lime
    Private m_BackColorV03TagPath As String = ""
    Private m_BackColorV03True As Object = Color.Lime
    Private m_BackColorV04TagPath As String = ""
    Private m_BackColorV04True As Object = Color.Lime
    Private m_BackColorV05TagPath As String = ""
    Private m_BackColorV05True As Object = Color.Lime

    ''' <summary>
    ''' Last known value (as true or false) and quality of each BackColor tag. The priority walk in
    ''' SetFinalValues reads all five whenever any one of them updates. Quality starts False, so a
    ''' configured tag that has not reported yet counts as bad.
    ''' </summary>
    Private m_BackgroundTagV01Value As Boolean
    Private m_BackgroundTagV01Quality As Boolean
    Private m_BackgroundTagV02Value As Boolean
    Private m_BackgroundTagV02Quality As Boolean
    Private m_BackgroundTagV03Value As Boolean
    Private m_BackgroundTagV03Quality As Boolean
    Private m_BackgroundTagV04Value As Boolean
    Private m_BackgroundTagV04Quality As Boolean
    Private m_BackgroundTagV05Value As Boolean
    Private m_BackgroundTagV05Quality As Boolean

    ''' <summary>
    ''' Lower-priority ForeColor tags 2 to 5, each with only its own True color. The False and
    ''' bad-quality colors come from the first ForeColor tag.
    ''' </summary>
    Private m_ForeColorV02TagPath As String = ""
    Private m_ForeColorV02True As Object = Color.DarkGreen
    Private m_ForeColorV03TagPath As String = ""
    Private m_ForeColorV03True As Object = Color.DarkGreen
    Private m_ForeColorV04TagPath As String = ""
    Private m_ForeColorV04True As Object = Color.DarkGreen
    Private m_ForeColorV05TagPath As String = ""
    Private m_ForeColorV05True As Object = Color.DarkGreen

    ''' <summary>
    ''' Stored value and quality of each ForeColor tag, read together by the ForeColor priority
    ''' walk. Quality starts False until the first good update for that path.
    ''' </summary>
    Private m_ForeColorTagV01Value As Boolean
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
    ''' Set while a tick is running, so a tick that fires before the previous one has finished
    ''' returns at once instead of rebuilding the text alongside it.
    ''' </summary>
    Private m_InProcessValuesMaster As Boolean
    ''' <summary>
    ''' First fires 100 ms after construction, then every 100 ms on a thread-pool thread. It also
    ''' runs in the designer, where ProcessValuesMaster returns at once. The 100 ms period is what
    ''' makes CharsPerMinute / 600 the step per tick.
    ''' </summary>
    Private ProcessValuesTimer As System.Threading.Timer = New System.Threading.Timer(AddressOf ProcessValuesMaster, Nothing, 100, 100)

    ''' <summary>
    ''' Created once and reused by SetValues for every Invoke onto the UI thread.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)
    ''' <summary>
    ''' Passed to ModuleOPCSystems.AddControlGUID as the callback for tag updates, and it points at
    ''' UpdateValues.
    ''' </summary>
    Private ControlUpdateDelegate As ModuleOPCSystems.DelegateControlUpdateValues = AddressOf UpdateValues

#Region " Properties "

    ''' <summary>
    ''' Fixed at True. The getter ignores all state and the setter throws away whatever is assigned,
    ''' so with DefaultValue(True) the designer never writes this property.
    ''' </summary>
    <Category("OPC Systems"), _
    DefaultValue(True), _
    Description("SyncConnection property always enabled.")> Public Property SyncConnection() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the message list, restarts the scroll from the beginning and registers
    ''' again with the new message paths included. The property grid edits it through
    ''' OPCControlsTagMessageEditor.
    ''' </summary>
    <Category("OPC Systems"), Description("List of Tags defined for scrolling message"), Editor(GetType(OPCControlsTagMessageEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Text_TagMessages() As ClassScrollingTextTag()
        Get
            ' Returns the stored array itself, so changes a caller makes to its entries are not
            ' seen until the property is set again.
            Return m_TagMessages
        End Get
        Set(ByVal Value As ClassScrollingTextTag())
            ' Nothing clears only m_TagMessages and leaves before m_Messages is resized or
            ' StartRuntime runs.
            If Value Is Nothing Then
                m_TagMessages = Nothing
                Exit Property
            End If
            Try
                ' Only an array whose runtime type is exactly ClassScrollingTextTag() is accepted.
                ' Anything else leaves the current list and text unchanged.
                If Not (Value.GetType Is GetType(ClassScrollingTextTag())) Then Exit Property
            Catch ex As Exception
                Exit Property
            End Try
            m_TagMessages = Value
            ' Start the scroll again at the beginning of the new joined text.
            m_MessageCharIndex = 0.0R
            ' One display slot per entry. An empty array gives a zero-length m_Messages, and each
            ' tick then clears the label.
            ReDim m_Messages(m_TagMessages.GetLength(0) - 1)
            ' At runtime each slot starts with its entry's bad-quality text until a value for that
            ' path arrives. In the designer the slots stay Nothing, and the tick never reads them
            ' there.
            If Not IsDesignerHosted() Then
                If m_Messages.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To m_Messages.Length - 1
                        m_Messages(i) = m_TagMessages(i).BadQualityText
                    Next
                End If
            End If
            ' Registers again so the paths of the new messages start receiving updates.
            StartRuntime()
        End Set
    End Property

#Region " BackColor Properties: V01 - OPCSystems_Tag, True, False, Else BadQuality "

    ''' <summary>
    ''' Top-priority BackColor path. The property grid picks it through OPCControlsTagPathEditor,
    ''' and DefaultValue("") keeps an unset path out of the designer code.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for BackColor Property"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property BackColorOPCSystems_Tag() As String
        Get
            Return m_BackColorTagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the display. Assigning the same path again changes
            ' nothing visible but still registers again.
            If (Not Value = m_BackColorTagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Shows the bad-quality color at once at runtime, so the old path's last value
                    ' cannot set the color while the new path has not reported yet.
                    MyBase.BackColor = CType(m_BackColorBadQualityColor, Color)
                    ' Marks tag 1 as unknown, so the next BackColor recalculation also gives the
                    ' bad-quality color until the new path sends a good value.
                    m_BackgroundTagV01Quality = False
                End If
            End If
            m_BackColorTagPath = Value
            ' StartRuntime sends the full path list again, including the new path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Color shown when tag 1 is good and True. It takes priority over every lower BackColor tag.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("BackColor when BackColorOPCSystems_Tag value is True")> _
    Public Property BackColorOPCSystemsTrue() As Color
        Get
            Return CType(m_BackColorTrue, Color)
        End Get
        Set(ByVal Value As Color)
            ' The new color appears only at the next update of a BackColor tag, because colors are
            ' applied in SetFinalValues. StartRuntime here only registers the same path list
            ' again.
            m_BackColorTrue = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Designer serialization hook: the color is written only when it differs from the initial
    ''' Lime. Color.Equals also compares whether a color is a named one, so an unnamed color with
    ''' Lime's ARGB value still counts as different.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean
        Return (Not m_BackColorTrue.Equals(Color.Lime))
    End Function

    ''' <summary>
    ''' Color used when every configured BackColor tag is good and False, for example tag 1 False
    ''' with tags 2 to 5 left empty.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("BackColor when BackColorOPCSystems_Tag value is False")> _
    Public Property BackColorOPCSystemsFalse() As Color
        Get
            Return CType(m_BackColorFalse, Color)
        End Get
        Set(ByVal Value As Color)
            ' Takes effect at the next BackColor update, like the other color settings.
            m_BackColorFalse = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial Red.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean
        Return (Not m_BackColorFalse.Equals(Color.Red))
    End Function

    ''' <summary>
    ''' Color used when any configured BackColor tag, checked in priority order before a True one is
    ''' found, has bad quality. It is also shown at once when any BackColor path changes at runtime.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("BackColor when BackColorOPCSystems_Tag Quality is Bad")> _
    Public Property BackColorOPCSystemsBadQualityColor() As Color
        Get
            Return CType(m_BackColorBadQualityColor, Color)
        End Get
        Set(ByVal Value As Color)
            ' Takes effect at the next path change or BackColor update. A label already showing
            ' the old bad-quality color keeps it until then.
            m_BackColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial Yellow.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean
        Return (Not m_BackColorBadQualityColor.Equals(Color.Yellow))
    End Function

#End Region

#Region " Enabled Properties: V01 - OPCSystems_Tag, True/False, Else BadQuality "

    ''' <summary>
    ''' Path whose value, read as true or false, sets Enabled. An empty path leaves Enabled alone.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for Enabled Property"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            ' On a real path change at runtime, Enabled falls back to the bad-quality setting
            ' until the new path reports.
            If (Not Value = m_EnabledTagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Uses Me.Enabled, the same property the Enabled section of SetFinalValues
                    ' writes.
                    Me.Enabled = m_EnabledBadQualityEnabled
                End If
            End If
            m_EnabledTagPath = Value
            ' Registers again so the new path starts delivering values.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Enabled state for bad quality, Nothing, an unsupported value type, or an exception while
    ''' converting. The default True keeps the label usable while values are missing.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(True), _
    Description("Enabled when EnabledOPCSystems_Tag Quality is Bad")> _
    Public Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get
            Return m_EnabledBadQualityEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' Applied at the next bad update or path change. StartRuntime only registers the
            ' unchanged list again.
            m_EnabledBadQualityEnabled = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Chooses which truth value enables the label. With True, a nonzero number or non-empty string
    ''' enables it. With False, those same values disable it.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(True), _
    Description("Enabled when EnabledOPCSystems_Tag is True.  " & _
    "Set to False to Enable Label when EnabledOPCSystems_Tag is False.")> _
    Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' The current Enabled state is not recomputed here, only at the next update of the
            ' Enabled path.
            m_EnabledOnTrue = Value
            StartRuntime()
        End Set
    End Property

#End Region

#Region " ForeColor Properties: V01 - OPCSystems_Tag, True, False, Else BadQuality "

    ''' <summary>
    ''' Top-priority ForeColor path. It works like the BackColor tag 1 path but sets
    ''' MyBase.ForeColor.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for ForeColor Property"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property ForeColorOPCSystems_Tag() As String
        Get
            Return m_ForeColorTagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change resets the display. The same path assigned again still registers
            ' again.
            If (Not Value = m_ForeColorTagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Shows the ForeColor bad-quality color at once, so the old path's last value
                    ' does not linger while the new one has not reported.
                    MyBase.ForeColor = CType(m_ForeColorBadQualityColor, Color)
                    ' Marks ForeColor tag 1 unknown. Until the new path reports, every ForeColor
                    ' recalculation stops at this tag with the bad-quality color.
                    m_ForeColorTagV01Quality = False
                End If
            End If
            m_ForeColorTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Color when ForeColor tag 1 is good and True. No lower ForeColor tag is examined in that
    ''' case.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorOPCSystems_Tag value is True")> _
    Public Property ForeColorOPCSystemsTrue() As Color
        Get
            Return CType(m_ForeColorTrue, Color)
        End Get
        Set(ByVal Value As Color)
            ' Applied at the next update of any ForeColor tag.
            m_ForeColorTrue = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial DarkGreen. The comparison also
    ''' includes whether the color is named.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsTrue() As Boolean
        Return (Not m_ForeColorTrue.Equals(Color.DarkGreen))
    End Function

    ''' <summary>
    ''' Color when every configured ForeColor tag is good and False.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorOPCSystems_Tag value is False")> _
    Public Property ForeColorOPCSystemsFalse() As Color
        Get
            Return CType(m_ForeColorFalse, Color)
        End Get
        Set(ByVal Value As Color)
            ' Applied at the next update of any ForeColor tag.
            m_ForeColorFalse = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial DarkRed.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsFalse() As Boolean
        Return (Not m_ForeColorFalse.Equals(Color.DarkRed))
    End Function

    ''' <summary>
    ''' Color when the priority walk reaches a configured ForeColor tag with bad quality, and the
    ''' color shown at once when any ForeColor path changes at runtime.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorOPCSystems_Tag Quality is Bad")> _
    Public Property ForeColorOPCSystemsBadQualityColor() As Color
        Get
            Return CType(m_ForeColorBadQualityColor, Color)
        End Get
        Set(ByVal Value As Color)
            ' Takes effect at the next ForeColor path change or update.
            m_ForeColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial Gray.
    ''' </summary>
    Public Function ShouldSerializeForeColorOPCSystemsBadQualityColor() As Boolean
        Return (Not m_ForeColorBadQualityColor.Equals(Color.Gray))
    End Function

#End Region

#Region " BackColor Properties V02, 03, 04, 05: OPCSystems_Tag, True, False, Else BadQuality "

    ''' <summary>
    ''' Second-priority BackColor path. It decides the color only when tag 1 is empty or good and
    ''' False.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property BackColorV02OPCSystems_Tag() As String
        Get
            Return m_BackColorV02TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the display.
            If (Not Value = m_BackColorV02TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Shows the shared bad-quality color at once, even if tag 1 is currently True.
                    ' The next update of any BackColor tag recomputes the color from all five
                    ' stored states.
                    MyBase.BackColor = CType(m_BackColorBadQualityColor, Color)
                    ' Marks tag 2 as unknown, so the priority walk treats it as bad until the new
                    ' path reports, unless tag 1 is True first.
                    m_BackgroundTagV02Quality = False
                End If
            End If
            m_BackColorV02TagPath = Value
            ' Registers the updated list, which now includes the new tag 2 path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Color for tag 2 being good and True while tag 1 is empty or good and False.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV02OPCSystemsTrue() As Color
        Get
            Return CType(m_BackColorV02True, Color)
        End Get
        Set(ByVal Value As Color)
            ' Applied at the next update of any BackColor tag.
            m_BackColorV02True = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial Lime.
    ''' </summary>
    Public Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean
        Return (Not m_BackColorV02True.Equals(Color.Lime))
    End Function

    ''' <summary>
    ''' Third-priority BackColor path. It is consulted only when tags 1 and 2 are each empty or good
    ''' and False.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property BackColorV03OPCSystems_Tag() As String
        Get
            Return m_BackColorV03TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the display.
            If (Not Value = m_BackColorV03TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Shows the shared bad-quality color at once and clears tag 3's quality.
                    MyBase.BackColor = CType(m_BackColorBadQualityColor, Color)
                    m_BackgroundTagV03Quality = False
                End If
            End If
            m_BackColorV03TagPath = Value
            ' Registers the path list again with the new tag 3 path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Color for tag 3 being good and True while every higher configured tag is good and False.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV03OPCSystemsTrue() As Color
        Get
            Return CType(m_BackColorV03True, Color)
        End Get
        Set(ByVal Value As Color)
            ' Applied at the next BackColor update.
            m_BackColorV03True = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial Lime.
    ''' </summary>
    Public Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean
        Return (Not m_BackColorV03True.Equals(Color.Lime))
    End Function

    ''' <summary>
    ''' Fourth-priority BackColor path, consulted only after tags 1 to 3 are each empty or good and
    ''' False.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property BackColorV04OPCSystems_Tag() As String
        Get
            Return m_BackColorV04TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the display.
            If (Not Value = m_BackColorV04TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Shows the bad-quality color at once and marks tag 4 unknown until its new
                    ' path reports.
                    MyBase.BackColor = CType(m_BackColorBadQualityColor, Color)
                    m_BackgroundTagV04Quality = False
                End If
            End If
            m_BackColorV04TagPath = Value
            ' Registers the list again, now including tag 4's path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Color for tag 4 being good and True while tags 1 to 3 are each empty or good and False.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV04OPCSystemsTrue() As Color
        Get
            Return CType(m_BackColorV04True, Color)
        End Get
        Set(ByVal Value As Color)
            ' Applied at the next BackColor update.
            m_BackColorV04True = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial Lime.
    ''' </summary>
    Public Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean
        Return (Not m_BackColorV04True.Equals(Color.Lime))
    End Function

    ''' <summary>
    ''' Lowest-priority BackColor path, reached only when tags 1 to 4 are each empty or good and
    ''' False.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property BackColorV05OPCSystems_Tag() As String
        Get
            Return m_BackColorV05TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the display.
            If (Not Value = m_BackColorV05TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Shows the bad-quality color at once and clears tag 5's quality.
                    MyBase.BackColor = CType(m_BackColorBadQualityColor, Color)
                    m_BackgroundTagV05Quality = False
                End If
            End If
            m_BackColorV05TagPath = Value
            ' Registers the list again, now including tag 5's path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Color for tag 5 being good and True while every higher configured tag is good and False.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property BackColorV05OPCSystemsTrue() As Color
        Get
            Return CType(m_BackColorV05True, Color)
        End Get
        Set(ByVal Value As Color)
            ' Applied at the next BackColor update.
            m_BackColorV05True = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial Lime.
    ''' </summary>
    Public Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean
        Return (Not m_BackColorV05True.Equals(Color.Lime))
    End Function

#End Region

#Region " ForeColor Properties V02, 03, 04, 05: OPCSystems_Tag, True, False, Else BadQuality "

    ''' <summary>
    ''' Second-priority ForeColor path, consulted only when ForeColor tag 1 is empty or good and
    ''' False.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for ForeColor Property 2nd Priority"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property ForeColorV02OPCSystems_Tag() As String
        Get
            Return m_ForeColorV02TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the display.
            If (Not Value = m_ForeColorV02TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Shows the ForeColor bad-quality color at once, even if tag 1 is currently
                    ' True. The next ForeColor update recomputes the color from the stored states.
                    MyBase.ForeColor = CType(m_ForeColorBadQualityColor, Color)
                    ' Marks ForeColor tag 2 unknown until the new path reports.
                    m_ForeColorTagV02Quality = False
                End If
            End If
            m_ForeColorV02TagPath = Value
            ' Registers the list again with the new tag 2 path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Color for ForeColor tag 2 being good and True while tag 1 is empty or good and False.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV02OPCSystemsTrue() As Color
        Get
            Return CType(m_ForeColorV02True, Color)
        End Get
        Set(ByVal Value As Color)
            ' Applied at the next ForeColor update.
            m_ForeColorV02True = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial DarkGreen.
    ''' </summary>
    Public Function ShouldSerializeForeColorV02OPCSystemsTrue() As Boolean
        Return (Not m_ForeColorV02True.Equals(Color.DarkGreen))
    End Function

    ''' <summary>
    ''' Third-priority ForeColor path.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for ForeColor Property 3rd Priority"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property ForeColorV03OPCSystems_Tag() As String
        Get
            Return m_ForeColorV03TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the display.
            If (Not Value = m_ForeColorV03TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Shows the bad-quality color at once and clears tag 3's quality.
                    MyBase.ForeColor = CType(m_ForeColorBadQualityColor, Color)
                    m_ForeColorTagV03Quality = False
                End If
            End If
            m_ForeColorV03TagPath = Value
            ' Registers the path list again.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Color for ForeColor tag 3 being good and True while higher configured tags are good and
    ''' False.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV03OPCSystemsTrue() As Color
        Get
            Return CType(m_ForeColorV03True, Color)
        End Get
        Set(ByVal Value As Color)
            ' Applied at the next ForeColor update.
            m_ForeColorV03True = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial DarkGreen.
    ''' </summary>
    Public Function ShouldSerializeForeColorV03OPCSystemsTrue() As Boolean
        Return (Not m_ForeColorV03True.Equals(Color.DarkGreen))
    End Function

    ''' <summary>
    ''' Fourth-priority ForeColor path.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for ForeColor Property 4th Priority"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property ForeColorV04OPCSystems_Tag() As String
        Get
            Return m_ForeColorV04TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the display.
            If (Not Value = m_ForeColorV04TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Shows the bad-quality color at once and clears tag 4's quality.
                    MyBase.ForeColor = CType(m_ForeColorBadQualityColor, Color)
                    m_ForeColorTagV04Quality = False
                End If
            End If
            m_ForeColorV04TagPath = Value
            ' Registers the path list again.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Color for ForeColor tag 4 being good and True while tags 1 to 3 are each empty or good and
    ''' False.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV04OPCSystemsTrue() As Color
        Get
            Return CType(m_ForeColorV04True, Color)
        End Get
        Set(ByVal Value As Color)
            ' Applied at the next ForeColor update.
            m_ForeColorV04True = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial DarkGreen.
    ''' </summary>
    Public Function ShouldSerializeForeColorV04OPCSystemsTrue() As Boolean
        Return (Not m_ForeColorV04True.Equals(Color.DarkGreen))
    End Function

    ''' <summary>
    ''' Lowest-priority ForeColor path.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for ForeColor Property 5th Priority"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property ForeColorV05OPCSystems_Tag() As String
        Get
            Return m_ForeColorV05TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the display.
            If (Not Value = m_ForeColorV05TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Shows the bad-quality color at once and clears tag 5's quality.
                    MyBase.ForeColor = CType(m_ForeColorBadQualityColor, Color)
                    m_ForeColorTagV05Quality = False
                End If
            End If
            m_ForeColorV05TagPath = Value
            ' Registers the path list again.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Color for ForeColor tag 5 being good and True while every higher configured tag is good and
    ''' False.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("ForeColor when ForeColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> _
    Public Property ForeColorV05OPCSystemsTrue() As Color
        Get
            Return CType(m_ForeColorV05True, Color)
        End Get
        Set(ByVal Value As Color)
            ' Applied at the next ForeColor update.
            m_ForeColorV05True = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Written by the designer only when it differs from the initial DarkGreen.
    ''' </summary>
    Public Function ShouldSerializeForeColorV05OPCSystemsTrue() As Boolean
        Return (Not m_ForeColorV05True.Equals(Color.DarkGreen))
    End Function

#End Region

#Region " ImageIndex Properties: OPCSystems_Tag, BadQualityIndex, Gain, Offset "

    ''' <summary>
    ''' Path whose value is scaled into ImageIndex.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for ImageIndex Property"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property ImageIndexOPCSystems_Tag() As String
        Get
            Return m_ImageIndexTagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the display.
            If (Not Value = m_ImageIndexTagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Shows the bad-quality index at once on a path change. With the default -1
                    ' the label shows no image.
                    MyBase.ImageIndex = m_ImageIndexBadQualityIndex
                End If
            End If
            m_ImageIndexTagPath = Value
            ' Registers the list again, including the ImageIndex path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Index used for bad quality, an unsupported type, or an exception while computing or
    ''' assigning the index.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(-1), _
    Description("ImageIndex when ImageIndexOPCSystems_TagPath Quality is Bad")> _
    Public Property ImageIndexOPCSystemsBadQualityIndex() As Integer
        Get
            Return m_ImageIndexBadQualityIndex
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next bad update or path change.
            m_ImageIndexBadQualityIndex = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Multiplier applied before truncation. For example, with Gain 2 and Offset 1, a value of 2.7
    ''' gives Int(5.4) + 1 = 6. A Gain of 0 makes the index equal to Offset whatever the value.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(1.0R), _
    Description("Gain Multiplied to ImageIndexOPCSystems_TagPath for final ImageIndex.  " & _
    "ImageIndex = Int(Gain * Value) + Offset")> _
    Public Property ImageIndexOPCSystemsGain() As Double
        Get
            Return m_ImageIndexGain
        End Get
        Set(ByVal Value As Double)
            ' The index is recomputed only at the next value for the path.
            m_ImageIndexGain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Added after truncation, so it shifts whole image positions. For example, Offset 3 with value
    ''' 1 and Gain 1 gives index 4.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(0), _
    Description("Offset Added to ImageIndexOPCSystems_Tag for final ImageIndex.  " & _
    "ImageIndex = Int(Gain * Value) + Offset")> _
    Public Property ImageIndexOPCSystemsOffset() As Integer
        Get
            Return m_ImageIndexOffset
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next value update.
            m_ImageIndexOffset = Value
            StartRuntime()
        End Set
    End Property

#End Region

#Region " Location.X Properties: OPCSystems_Tag, BadQualityPosition, Gain, Offset "

    ''' <summary>
    ''' Path whose value is scaled into the control's Left coordinate.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for Location.X Property"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the position.
            If (Not Value = m_Location_X_TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Moves the control to the fallback X at once. With the default 0 that is the
                    ' container's left edge.
                    MyBase.Left = m_Location_X_BadQualityPosition
                End If
            End If
            m_Location_X_TagPath = Value
            ' Registers the list again, including the Location.X path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Left coordinate for bad quality, an unsupported type, or a failed conversion.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(0), _
    Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad")> _
    Public Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_X_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next bad update or path change.
            m_Location_X_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' For example, value 120 with Gain 0.5 and Offset 10 gives Int(60) + 10 = 70 pixels.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(1.0R), _
    Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  " & _
    "Location.X = Int(Gain * Value) + Offset")> _
    Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            ' The position changes only at the next value for the path.
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Whole-pixel shift added after Int. A value of 0 with Offset 25 puts the label at Left 25.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(0), _
    Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  " & _
    "Location.X = Int(Gain * Value) + Offset")> _
    Public Property Location_X_OPCSystemsOffset() As Integer
        Get
            Return m_Location_X_Offset
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next value update.
            m_Location_X_Offset = Value
            StartRuntime()
        End Set
    End Property

#End Region

#Region " Location.Y Properties: OPCSystems_Tag, BadQualityPosition, Gain, Offset "

    ''' <summary>
    ''' Path whose value is scaled into the control's Top coordinate.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for Location.Y Property"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the position.
            If (Not Value = m_Location_Y_TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Moves the control to the fallback Y at once.
                    MyBase.Top = m_Location_Y_BadQualityPosition
                End If
            End If
            m_Location_Y_TagPath = Value
            ' Registers the list again, including the Location.Y path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Top coordinate for bad quality or a failed conversion.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(0), _
    Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad")> _
    Public Property Location_Y_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_Y_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next bad update or path change.
            m_Location_Y_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' For example, value -3.2 with Gain 10 gives Int(-32) = -32, placing the label above its
    ''' container's top when Offset is 0.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(1.0R), _
    Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  " & _
    "Location.Y = Int(Gain * Value) + Offset")> _
    Public Property Location_Y_OPCSystemsGain() As Double
        Get
            Return m_Location_Y_Gain
        End Get
        Set(ByVal Value As Double)
            ' The position changes only at the next value for the path.
            m_Location_Y_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Whole-pixel shift added after Int.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(0), _
    Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  " & _
    "Location.Y = Int(Gain * Value) + Offset")> _
    Public Property Location_Y_OPCSystemsOffset() As Integer
        Get
            Return m_Location_Y_Offset
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next value update.
            m_Location_Y_Offset = Value
            StartRuntime()
        End Set
    End Property

#End Region

#Region " Size.Width Properties: OPCSystems_Tag, BadQualityWidth, Gain, Offset "

    ''' <summary>
    ''' Path whose value is scaled into the control's Width.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for Size Width Property"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the size.
            If (Not Value = m_Size_Width_TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Resizes to the fallback width, 100 by default, at once.
                    MyBase.Width = m_Size_Width_BadQualityWidth
                End If
            End If
            m_Size_Width_TagPath = Value
            ' Registers the list again, including the Width path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Width for bad quality or a failed conversion.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(100), _
    Description("Width when Size_Width_OPCSystems_Tag Quality is Bad")> _
    Public Property Size_Width_OPCSystemsBadQualityWidth() As Integer
        Get
            Return m_Size_Width_BadQualityWidth
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next bad update or path change.
            m_Size_Width_BadQualityWidth = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' For example, a level of 75.6 with Gain 2 and Offset 0 gives Int(151.2) = 151 pixels wide.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(1.0R), _
    Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  " & _
    "Width = Int(Gain * Value) + Offset")> _
    Public Property Size_Width_OPCSystemsGain() As Double
        Get
            Return m_Size_Width_Gain
        End Get
        Set(ByVal Value As Double)
            ' The width changes only at the next value for the path.
            m_Size_Width_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Whole-pixel amount added after Int, for example a minimum visible width when the value is 0.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(0), _
    Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  " & _
    "Width = Int(Gain * Value) + Offset")> _
    Public Property Size_Width_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Width_Offset
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next value update.
            m_Size_Width_Offset = Value
            StartRuntime()
        End Set
    End Property

#End Region

#Region " Size.Height Properties: OPCSystems_Tag, BadQualityHeight, Gain, Offset "

    ''' <summary>
    ''' Path whose value is scaled into the control's Height.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for Size Height Property"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property Size_Height_OPCSystems_Tag() As String
        Get
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets the size.
            If (Not Value = m_Size_Height_TagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Resizes to the fallback height, 16 by default, at once.
                    MyBase.Height = m_Size_Height_BadQualityHeight
                End If
            End If
            m_Size_Height_TagPath = Value
            ' Registers the list again, including the Height path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Height for bad quality or a failed conversion.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(16), _
    Description("Height when Size_Height_OPCSystems_Tag Quality is Bad")> _
    Public Property Size_Height_OPCSystemsBadQualityHeight() As Integer
        Get
            Return m_Size_Height_BadQualityHeight
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next bad update or path change.
            m_Size_Height_BadQualityHeight = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' For example, value 4 with Gain 8 and Offset 2 gives Int(32) + 2 = 34 pixels tall.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(1.0R), _
    Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  " & _
    "Height = Int(Gain * Value) + Offset")> _
    Public Property Size_Height_OPCSystemsGain() As Double
        Get
            Return m_Size_Height_Gain
        End Get
        Set(ByVal Value As Double)
            ' The height changes only at the next value for the path.
            m_Size_Height_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Whole-pixel amount added after Int.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(0), _
    Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  " & _
    "Height = Int(Gain * Value) + Offset")> _
    Public Property Size_Height_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Height_Offset
        End Get
        Set(ByVal Value As Integer)
            ' Applied at the next value update.
            m_Size_Height_Offset = Value
            StartRuntime()
        End Set
    End Property

#End Region

#Region " Tag Properties: OPCSystems_Tag, BadQualityText, Float, Integer, Boolean ShowTimeStamp ShowTimeStampFormat "

    ''' <summary>
    ''' Path whose formatted value is written to the control's Tag property, not to the scrolling
    ''' text.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for Tag Property"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property TagOPCSystems_Tag() As String
        Get
            Return m_TagTagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets Tag.
            If (Not Value = m_TagTagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Tag holds the bad-quality text until the new path reports.
                    MyBase.Tag = m_TagBadQualityText
                End If
            End If
            m_TagTagPath = Value
            ' Registers the list again, including the Tag path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Text stored in Tag for bad quality, an unsupported type, or a format that throws.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue("?????"), _
    Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality")> _
    Public Property TagOPCSystemsBadQualityText() As String
        Get
            Return m_TagBadQualityText
        End Get
        Set(ByVal Value As String)
            ' Applied at the next bad update or path change. The current Tag keeps the old text
            ' until then.
            m_TagBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' .NET custom numeric format for Double and Single values. For example, 3.14159 with "0.000"
    ''' gives "3.142".
    ''' </summary>
    <Category("OPC Systems"), DefaultValue("0.000"), _
    Description("Format Tag to display when TagOPCSystems_Tag value is a Float number")> _
    Public Property TagOPCSystemsFormatFloat() As String
        Get
            Return m_TagFormatFloat
        End Get
        Set(ByVal Value As String)
            ' Used from the next update on.
            m_TagFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Format for every integer type, signed and unsigned. For example, 42 with "000" gives "042".
    ''' </summary>
    <Category("OPC Systems"), DefaultValue("0"), _
    Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number")> _
    Public Property TagOPCSystemsFormatInteger() As String
        Get
            Return m_TagFormatInteger
        End Get
        Set(ByVal Value As String)
            ' Used from the next update on.
            m_TagFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Text written for a Boolean True. It is used as given, not as a format string.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue("True"), _
    Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True")> _
    Public Property TagOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TagFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            ' Used from the next update on.
            m_TagFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Text written for a Boolean False.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue("False"), _
    Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False")> _
    Public Property TagOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TagFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            ' Used from the next update on.
            m_TagFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' When on, the time stamp replaces the value even for bad quality, so a stale value still
    ''' shows when it was stamped.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(False), _
    Description("Show Date and Time of value instead of value in Tag property")> _
    Public Property TagShowTimeStamp() As Boolean
        Get
            Return m_TagShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            ' Takes effect at the next update of the Tag path.
            m_TagShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' .NET date and time format applied to the update's TimeStamp. A format that throws leaves the
    ''' previous Tag unchanged.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), _
    Description("Format of Date and Time of value when TagShowTimeStamp is set to True")> _
    Public Property TagShowTimeStampFormat() As String
        Get
            Return m_TagShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            ' Used from the next update on.
            m_TagShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

#End Region

#Region " Visible Properties: OPCSystems_Tag, BadQualityVisible, True "

    ''' <summary>
    ''' Path whose value, read as true or false, sets Visible.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(""), _
    Description("OPC Systems Tag and Parameter for Visible Property"), _
    Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
            Public Property VisibleOPCSystems_Tag() As String
        Get
            Return m_VisibleTagPath
        End Get
        Set(ByVal Value As String)
            ' Only a real change of path resets visibility.
            If (Not Value = m_VisibleTagPath) Then
                If (Not IsDesignerHosted()) Then
                    ' Visibility follows the bad-quality setting until the new path reports. With
                    ' the default True the label stays shown.
                    MyBase.Visible = m_VisibleBadQualityVisible
                End If
            End If
            m_VisibleTagPath = Value
            ' Registers the list again, including the Visible path.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Visible state for bad quality, an unsupported type, or an exception while converting.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(True), _
    Description("Visible when VisibleOPCSystems_Tag Quality is Bad")> _
    Public Property VisibleOPCSystemsBadQualityVisible() As Boolean
        Get
            Return m_VisibleBadQualityVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Applied at the next bad update or path change.
            m_VisibleBadQualityVisible = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' With False the mapping is reversed: a nonzero or non-empty value hides the label and zero or
    ''' an empty string shows it.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(True), _
    Description("Visible when VisibleOPCSystems_Tag is True.  " & _
    "Set to False to Show Label when VisibleOPCSystems_Tag is False.")> _
    Public Property VisibleOPCSystemsOnTrue() As Boolean
        Get
            Return m_VisibleOnTrue
        End Get
        Set(ByVal Value As Boolean)
            ' Visibility is recomputed only at the next update of the Visible path.
            m_VisibleOnTrue = Value
            StartRuntime()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Number of characters shown at once, and the minimum length the joined text is padded to.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(50), _
    Description("Length of Message")> Public Property TextMessageLength() As Integer
        Get
            Return m_TextMessageLength
        End Get
        Set(ByVal Value As Integer)
            ' Values below 1 become 1, so the padding count and the Mid length stay positive.
            If Value < 1 Then Value = 1
            Dim txtSb As New System.Text.StringBuilder
            ' Character code 32, the space.
            Dim txtChar As Char = Convert.ToChar(32)
            txtSb.Append(txtChar, Value)
            ' Fills the base Text with spaces of the window width, so the label holds blank text
            ' of that length until the next tick writes the real window.
            MyBase.Text = txtSb.ToString
            m_TextMessageLength = Value
            ' The tick reads the field directly, so the new width applies on the next 100 ms
            ' rebuild.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Characters scrolled per minute. 600 moves the window one character on each 100 ms tick.
    ''' </summary>
    <Category("OPC Systems"), DefaultValue(600), _
    Description("Scroll speed of message")> Public Property TextCharsPerMinute() As Integer
        Get
            Return m_CharsPerMinute
        End Get
        Set(ByVal Value As Integer)
            ' Values below 1 become 1, so the window always moves. At 1 the index gains 1/600 per
            ' tick, about one character a minute. This setter does not register again, because
            ' ProcessValuesMaster reads the field on each tick.
            If Value < 1 Then Value = 1
            m_CharsPerMinute = Value
        End Set
    End Property

    <Category("OPC Systems"), DefaultValue("  -  "), _
    Description("Text between messages")> Public Property TextBetweenMessages() As String
        Get
            ' Text placed after each message in the joined loop.
            Return m_TextBetweenMessages
        End Get
        Set(ByVal Value As String)
            ' Read on each tick, so a change shows on the next rebuild. Nothing joins as empty.
            m_TextBetweenMessages = Value
        End Set
    End Property

#End Region

#Region " Methods"

    ''' <summary>
    ''' Marks the exact runtime type of an incoming value. SetFinalValues sets it once so that each
    ''' property section can read the matching typed local.
    ''' </summary>
    Private Enum UpdateDataTypes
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
    ''' A GUID is created only when none exists, so repeated calls keep the same registration
    ''' identity.
    ''' </summary>
    Private Sub Init()
        If m_InstanceGUID = "" Then
            CreateNewGUID()
        End If
        StartRuntime()
    End Sub

    ''' <summary>
    ''' Skipped in the designer and before a GUID exists. When no path is configured, nothing is
    ''' registered and m_InRuntime stays as it was. Every setter calls this, and each call passes
    ''' the complete current path list with the same GUID.
    ''' </summary>
    Private Sub StartRuntime()
        If IsDesignerHosted() Then Exit Sub
        If (m_InstanceGUID = "") Then Exit Sub
        Dim AllTagPaths() As String = ListOfTagPaths()
        ' An empty list is never sent to ModuleOPCSystems.
        If (AllTagPaths.GetLength(0) > 0) Then
            'EXECUTE THIS AT RUNTIME
            ModuleOPCSystems.AddControlGUID(AllTagPaths, m_InstanceGUID, ControlUpdateDelegate)
            ' From here on UpdateValues passes updates through.
            m_InRuntime = True
        End If
    End Sub

#Region " Design Time Events / Methods "

    'Used to check for DesignMode
    Private m_DesignModeHasBeenChecked As Boolean = False
    ''' <summary>
    ''' Cached design-mode result, valid only once m_DesignModeHasBeenChecked is True.
    ''' </summary>
    Private m_InDesignMode As Boolean = False

    ''' <summary>
    ''' Single entry point for the design-mode test used throughout the class.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function

    Friend Function IsInDesignMode() As Boolean
        'If the Design Mode value has already been 
        'determined, don't recalculate it. Simply
        'return the existing value.
        If m_DesignModeHasBeenChecked Then Return m_InDesignMode
        Try
            'The UsageMode property will return Designtime
            'when VS .NET is open. The m_DesignModeHasBeenChecked value
            'serves as a cache so this property is checked
            'only once.
            If LicenseManager.UsageMode = _
                LicenseUsageMode.Designtime Then
                m_InDesignMode = True
            Else
                m_InDesignMode = False
            End If
        Catch ex As Exception
            'When a user control is instantiated far beyond
            'the scope of a control contained on a form
            'that's opened within VS .NET, an exception
            'occurs with the UsageMode call. This is
            'to let you know you're in design mode and
            'the code is being called by a control at
            'a higher scope.
            Return True
        End Try
        ' Only the LicenseManager result is cached. The exception path returns True without
        ' setting the flag, so the check runs again on the next call.
        m_DesignModeHasBeenChecked = True
        Return m_InDesignMode
    End Function

#End Region

    'OPC Code

    Private Sub ProcessValuesMaster(ByVal state As Object)
        ' Skip this tick if the previous one has not finished. Invoke blocks this pool thread
        ' until the UI thread has run SetFinalValues, so a busy UI thread can make ticks overlap.
        If m_InProcessValuesMaster Then Exit Sub
        ' The timer also fires in the designer, but nothing is drawn there.
        If IsDesignerHosted() Then Exit Sub

        ' The flag is cleared on every exit path below, so later ticks are not blocked.
        m_InProcessValuesMaster = True

        ' Without a message array the label is cleared on every tick.
        If m_Messages Is Nothing Then
            SetValues("SetText", "", True, Now)
            m_InProcessValuesMaster = False
            Exit Sub
        End If

        ' An empty list also clears the label on every tick.
        If m_Messages.Length < 1 Then
            SetValues("SetText", "", True, Now)
            m_InProcessValuesMaster = False
            Exit Sub
        End If

        ' bigTextSb holds the whole loop of text, and tmpTextSb holds the window that will be
        ' shown.
        Dim bigTextSb As New System.Text.StringBuilder
        Dim tmpTextSb As New System.Text.StringBuilder
        Dim txtChar As Char = Convert.ToChar(" ")

        ' Each message followed by the separator. For example, messages "AB" and "CD" with
        ' separator "  -  " give "AB  -  CD  -  ", which is 14 characters.
        For n As Integer = 0 To m_Messages.Length - 1
            bigTextSb.Append(m_Messages(n) & m_TextBetweenMessages)
        Next
        ' Pad with spaces to at least the window width, so a short loop still fills the label. The
        ' 14-character example becomes 50 characters at the default width.
        If bigTextSb.Length < m_TextMessageLength Then
            bigTextSb.Append(txtChar, m_TextMessageLength - bigTextSb.Length)
        End If
        ' Move forward by CharsPerMinute / 600 each tick. 600 gives 1 character per tick, while
        ' 300 gives 0.5, so the window moves on every second tick.
        m_MessageCharIndex += CDbl(m_CharsPerMinute) / 600
        ' Wrap once the whole part passes the end of the text. With a 50-character loop the index
        ' runs from 1 to 50 and goes back to 1 on the step that would reach 51.
        If (Int(m_MessageCharIndex) > bigTextSb.Length) Then
            m_MessageCharIndex = 1
        End If

        Try
            ' Mid is 1-based and returns fewer characters near the end. While the index is still
            ' below 1, which happens at slow speeds after a reset, Mid throws. The catch then
            ' leaves the window empty, and the next step fills it from the start.
            tmpTextSb.Append(Mid(bigTextSb.ToString, CInt(Int(m_MessageCharIndex)), m_TextMessageLength))
        Catch ex As Exception
        End Try

        ' Wrap around: if the window ran past the end, fill the rest from the beginning. For
        ' example, with a 50-character loop, width 50 and index 10, Mid gives 41 characters and 9
        ' more are taken from position 1.
        If tmpTextSb.Length < m_TextMessageLength Then
            Try
                tmpTextSb.Append(Mid(bigTextSb.ToString, 1, m_TextMessageLength - tmpTextSb.Length))
            Catch ex As Exception
            End Try
        End If

        ' Sent through the same path as tag updates, using the special path "SetText", Quality
        ' True and the current time.
        SetValues("SetText", tmpTextSb.ToString, True, Now)
        m_InProcessValuesMaster = False
    End Sub

    ''' <summary>
    ''' Builds a GUID from 16 bytes of RNGCryptoServiceProvider output. Its string form serves only
    ''' as this control's registration key.
    ''' </summary>
    Private Sub CreateNewGUID()
        Dim Bytes(15) As Byte
        Dim RndNumGen As System.Security.Cryptography.RNGCryptoServiceProvider = New System.Security.Cryptography.RNGCryptoServiceProvider
        RndNumGen.GetBytes(Bytes)
        RndNumGen.Dispose()
        Dim TagGuid As Guid = New Guid(Bytes)
        m_InstanceGUID = TagGuid.ToString
    End Sub

    ''' <summary>
    ''' Callback for tag updates from ModuleOPCSystems. Updates are dropped until a registration has
    ''' happened, and SetValues moves them onto the UI thread whichever thread calls in.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        If (Not m_InRuntime) Then Exit Sub
        SetValues(FullTagPath, Value, Quality, TimeStamp)
    End Sub

    ''' <summary>
    ''' Signature shared by UpdateValues, SetValues, SetFinalValues and the Invoke callback.
    ''' </summary>
    Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)

    ''' <summary>
    ''' Runs SetFinalValues synchronously on the UI thread through Control.Invoke. Invoke throws
    ''' before the window handle exists or after it is destroyed, and any exception inside
    ''' SetFinalValues also comes back through Invoke. In all these cases the update is dropped and
    ''' its path is passed to ModuleOPCSystems.AddRefreshTag.
    ''' </summary>
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        Try

            Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})

        Catch ex As Exception
            ModuleOPCSystems.AddRefreshTag(FullTagPath)
            Exit Sub

        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the first entry whose TagPath equals the path. It returns -1 for no
    ''' list, an empty list, no match, or an exception while reading an entry. When several messages
    ''' share a path, only the first one is updated.
    ''' </summary>
    Private Function GetMessageIndexForTag(ByVal TagString As String) As Integer
        If m_TagMessages Is Nothing Then Return -1
        If m_TagMessages.GetLength(0) < 1 Then Return -1
        Dim returnIndex As Integer
        Dim arrayCount As Integer = -1
        Dim tagMessage As ClassScrollingTextTag
        Try
            For Each tagMessage In m_TagMessages
                arrayCount += 1
                If tagMessage.TagPath = TagString Then
                    returnIndex = arrayCount
                    Return returnIndex
                End If
            Next
        Catch ex As Exception
            returnIndex = -1
            Return returnIndex
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Runs on the UI thread and applies one value to everything bound to FullTagPath. The sections
    ''' are separate Ifs, so a path configured for several properties updates all of them in one
    ''' call.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)

        'Get Data Type for BackColor, ForeColor, ImageIndex, Size.Height, Size.Width, Tag, Visible, Location.X and Location.Y
        Dim UpdateDataType As UpdateDataTypes
        ' Only the local that matches UpdateDataType is filled. The others keep their defaults and
        ' are never read.
        Dim ValueBoolean As Boolean
        Dim ValueByte As Byte
        Dim ValueDouble As Double
        Dim ValueShort As Short
        Dim ValueInteger As Integer
        Dim ValueLong As Long
        Dim ValueSByte As SByte
        Dim ValueSingle As Single
        Dim ValueString As String
        Dim ValueUShort As UShort
        Dim ValueUInteger As UInteger
        Dim ValueULong As ULong

        ' The timer's pseudo path sets the visible text. The sections below still run for it and
        ' react only if some configured path is exactly "SetText".
        If (FullTagPath = "SetText") Then
            MyBase.Text = CType(Value, String)
        End If

        ' Classify the value by its exact runtime type. Nothing, or a type not listed here such as
        ' Decimal or Date, is treated as bad quality, so every section takes its bad-quality
        ' branch.
        If Quality Then
            If (Value Is Nothing) Then
                Quality = False
            ElseIf Value.GetType Is GetType(Double) Then
                UpdateDataType = UpdateDataTypes.DoubleFloat
                ValueDouble = CDbl(Value)
            ElseIf Value.GetType Is GetType(Integer) Then
                UpdateDataType = UpdateDataTypes.IntegerNumber
                ValueInteger = CInt(Value)
            ElseIf Value.GetType Is GetType(Boolean) Then
                UpdateDataType = UpdateDataTypes.LogicalDiscrete
                ValueBoolean = CBool(Value)
            ElseIf Value.GetType Is GetType(String) Then
                UpdateDataType = UpdateDataTypes.TextString
                ValueString = CStr(Value)
            ElseIf Value.GetType Is GetType(Long) Then
                UpdateDataType = UpdateDataTypes.LongInteger
                ValueLong = CLng(Value)
            ElseIf Value.GetType Is GetType(ULong) Then
                UpdateDataType = UpdateDataTypes.ULongInteger
                ValueULong = CULng(Value)
            ElseIf Value.GetType Is GetType(UInteger) Then
                UpdateDataType = UpdateDataTypes.UIntegerNumber
                ValueUInteger = CUInt(Value)
            ElseIf Value.GetType Is GetType(Short) Then
                UpdateDataType = UpdateDataTypes.ShortInteger
                ValueShort = CShort(Value)
            ElseIf Value.GetType Is GetType(UShort) Then
                UpdateDataType = UpdateDataTypes.UShortInteger
                ValueUShort = CUShort(Value)
            ElseIf Value.GetType Is GetType(SByte) Then
                UpdateDataType = UpdateDataTypes.SByteInteger
                ValueSByte = CSByte(Value)
            ElseIf Value.GetType Is GetType(Byte) Then
                UpdateDataType = UpdateDataTypes.ByteInteger
                ValueByte = CByte(Value)
            ElseIf Value.GetType Is GetType(Single) Then
                UpdateDataType = UpdateDataTypes.SingleFloat
                ValueSingle = CSng(Value)
            Else
                Quality = False
            End If
        End If

        'Set the Tag Text here
        Dim arrayIndex As Integer = GetMessageIndexForTag(FullTagPath)
        ' Update the scrolling text if a message uses this path.
        If (arrayIndex > -1) Then
            Dim tagMessage As ClassScrollingTextTag
            tagMessage = m_TagMessages(arrayIndex)
            ' Timestamp mode ignores both quality and value. A format that throws leaves the
            ' previous message text in place.
            If tagMessage.ShowTimeStamp Then
                Try
                    m_Messages(arrayIndex) = TimeStamp.ToString(tagMessage.ShowTimeStampFormat)
                Catch ex As Exception
                End Try
            ElseIf Quality Then
                ' Numbers use the entry's own float or integer format. For example, 3.14159 with
                ' "0.000" shows "3.142". A format that throws falls back to the entry's
                ' bad-quality text.
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            m_Messages(arrayIndex) = ValueDouble.ToString(tagMessage.FormatFloat)
                        Case UpdateDataTypes.IntegerNumber
                            m_Messages(arrayIndex) = ValueInteger.ToString(tagMessage.FormatInteger)
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                m_Messages(arrayIndex) = tagMessage.FormatBooleanTrue
                            Else
                                m_Messages(arrayIndex) = tagMessage.FormatBooleanFalse
                            End If
                        Case UpdateDataTypes.TextString
                            ' Strings are shown as they are, with no format applied.
                            m_Messages(arrayIndex) = ValueString
                        Case UpdateDataTypes.LongInteger
                            m_Messages(arrayIndex) = ValueLong.ToString(tagMessage.FormatInteger)
                        Case UpdateDataTypes.ULongInteger
                            m_Messages(arrayIndex) = ValueULong.ToString(tagMessage.FormatInteger)
                        Case UpdateDataTypes.UIntegerNumber
                            m_Messages(arrayIndex) = ValueUInteger.ToString(tagMessage.FormatInteger)
                        Case UpdateDataTypes.ShortInteger
                            m_Messages(arrayIndex) = ValueShort.ToString(tagMessage.FormatInteger)
                        Case UpdateDataTypes.UShortInteger
                            m_Messages(arrayIndex) = ValueUShort.ToString(tagMessage.FormatInteger)
                        Case UpdateDataTypes.SByteInteger
                            m_Messages(arrayIndex) = ValueSByte.ToString(tagMessage.FormatInteger)
                        Case UpdateDataTypes.ByteInteger
                            m_Messages(arrayIndex) = ValueByte.ToString(tagMessage.FormatInteger)
                        Case UpdateDataTypes.SingleFloat
                            m_Messages(arrayIndex) = ValueSingle.ToString(tagMessage.FormatFloat)
                    End Select
                Catch ex As Exception
                    m_Messages(arrayIndex) = tagMessage.BadQualityText
                End Try
            Else
                ' Bad quality, Nothing or an unsupported type shows the entry's bad-quality text
                ' in the loop.
                m_Messages(arrayIndex) = tagMessage.BadQualityText
            End If
        End If

#Region " Enabled "

        ' Jumps past the Enabled section unless this update is for the Enabled path.
        If (Not m_EnabledTagPath = FullTagPath) Then GoTo SkipEnabledEval
        ' A number counts as True when it is nonzero (0.0 is False, while -1 and 2.5 are True). A
        ' string counts as True when it is non-empty, so "0" and "False" both enable the label
        ' when EnabledOnTrue is set.
        If Quality Then
            Try
                Select Case UpdateDataType
                    Case UpdateDataTypes.DoubleFloat
                        ' The implicit conversion from Double to Boolean gives False only for 0.
                        If ValueDouble Then
                            Me.Enabled = m_EnabledOnTrue
                        Else
                            Me.Enabled = (Not m_EnabledOnTrue)
                        End If
                    Case UpdateDataTypes.IntegerNumber
                        If ValueInteger Then
                            Me.Enabled = m_EnabledOnTrue
                        Else
                            Me.Enabled = (Not m_EnabledOnTrue)
                        End If
                    Case UpdateDataTypes.LogicalDiscrete
                        If ValueBoolean Then
                            Me.Enabled = m_EnabledOnTrue
                        Else
                            Me.Enabled = (Not m_EnabledOnTrue)
                        End If
                    Case UpdateDataTypes.TextString
                        ' The string test only checks for empty, not the contents.
                        If ValueString = "" Then
                            Me.Enabled = (Not m_EnabledOnTrue)
                        Else
                            Me.Enabled = m_EnabledOnTrue
                        End If
                    Case UpdateDataTypes.LongInteger
                        If ValueLong Then
                            Me.Enabled = m_EnabledOnTrue
                        Else
                            Me.Enabled = (Not m_EnabledOnTrue)
                        End If
                    Case UpdateDataTypes.ULongInteger
                        If ValueULong Then
                            Me.Enabled = m_EnabledOnTrue
                        Else
                            Me.Enabled = (Not m_EnabledOnTrue)
                        End If
                    Case UpdateDataTypes.UIntegerNumber
                        If ValueUInteger Then
                            Me.Enabled = m_EnabledOnTrue
                        Else
                            Me.Enabled = (Not m_EnabledOnTrue)
                        End If
                    Case UpdateDataTypes.ShortInteger
                        If ValueShort Then
                            Me.Enabled = m_EnabledOnTrue
                        Else
                            Me.Enabled = (Not m_EnabledOnTrue)
                        End If
                    Case UpdateDataTypes.UShortInteger
                        If ValueUShort Then
                            Me.Enabled = m_EnabledOnTrue
                        Else
                            Me.Enabled = (Not m_EnabledOnTrue)
                        End If
                    Case UpdateDataTypes.SByteInteger
                        If ValueSByte Then
                            Me.Enabled = m_EnabledOnTrue
                        Else
                            Me.Enabled = (Not m_EnabledOnTrue)
                        End If
                    Case UpdateDataTypes.ByteInteger
                        If ValueByte Then
                            Me.Enabled = m_EnabledOnTrue
                        Else
                            Me.Enabled = (Not m_EnabledOnTrue)
                        End If
                    Case UpdateDataTypes.SingleFloat
                        If ValueSingle Then
                            Me.Enabled = m_EnabledOnTrue
                        Else
                            Me.Enabled = (Not m_EnabledOnTrue)
                        End If
                End Select
            Catch ex As Exception
                ' An exception while converting or assigning falls back to the bad-quality state.
                Me.Enabled = m_EnabledBadQualityEnabled
            End Try
        Else
            ' Bad quality, Nothing or an unsupported type.
            Me.Enabled = m_EnabledBadQualityEnabled
        End If

SkipEnabledEval:
#End Region

#Region " ForeColor "

        ' Set when this update belongs to any of the five ForeColor tags, so the final color is
        ' recomputed only then.
        Dim ResetFinalFore As Boolean = False

        ' Store tag 1's value and quality. The color is chosen afterwards from all five stored
        ' states.
        If (m_ForeColorTagPath = FullTagPath) Then
            ResetFinalFore = True
            If Quality Then
                ' Quality is set to good before converting and cleared again by the catch if
                ' converting fails.
                m_ForeColorTagV01Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' An empty string is False and any other string is True, including
                            ' "0".
                            If (ValueString = "") Then
                                m_ForeColorTagV01Value = False
                            Else
                                m_ForeColorTagV01Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle Then
                                m_ForeColorTagV01Value = True
                            Else
                                m_ForeColorTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_ForeColorTagV01Quality = False
                End Try
            Else
                ' Bad quality keeps the last stored value but marks it unusable.
                m_ForeColorTagV01Quality = False
            End If
        End If

        ' Tags 2 to 5 use the same conversion into their own stored state. A path used in more
        ' than one slot updates each of those slots.
        If (m_ForeColorV02TagPath = FullTagPath) Then
            ResetFinalFore = True
            If Quality Then
                m_ForeColorTagV02Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If (ValueString = "") Then
                                m_ForeColorTagV02Value = False
                            Else
                                m_ForeColorTagV02Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte Then
                                m_ForeColorTagV02Value = True
                            Else
                                m_ForeColorTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle Then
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

        If (m_ForeColorV03TagPath = FullTagPath) Then
            ResetFinalFore = True
            If Quality Then
                m_ForeColorTagV03Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If (ValueString = "") Then
                                m_ForeColorTagV03Value = False
                            Else
                                m_ForeColorTagV03Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte Then
                                m_ForeColorTagV03Value = True
                            Else
                                m_ForeColorTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle Then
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

        If (m_ForeColorV04TagPath = FullTagPath) Then
            ResetFinalFore = True
            If Quality Then
                m_ForeColorTagV04Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If (ValueString = "") Then
                                m_ForeColorTagV04Value = False
                            Else
                                m_ForeColorTagV04Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte Then
                                m_ForeColorTagV04Value = True
                            Else
                                m_ForeColorTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle Then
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

        If (m_ForeColorV05TagPath = FullTagPath) Then
            ResetFinalFore = True
            If Quality Then
                m_ForeColorTagV05Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If (ValueString = "") Then
                                m_ForeColorTagV05Value = False
                            Else
                                m_ForeColorTagV05Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte Then
                                m_ForeColorTagV05Value = True
                            Else
                                m_ForeColorTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle Then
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

        ' Walk the configured tags in priority order 1 to 5, skipping empty paths. The first
        ' configured tag with bad quality stops the walk and gives the bad-quality color. The
        ' first good tag that is True gives its own True color. If every configured tag is good
        ' and False, the False color is used.
        If ResetFinalFore Then
            ' Fresh locals on every recalculation, so only the stored states carry over between
            ' updates.
            Dim EvalTagError, TagV01Enabled, TagV02Enabled, TagV03Enabled, TagV04Enabled, TagV05Enabled As Boolean
            EvalTagError = False : TagV01Enabled = False : TagV02Enabled = False : TagV03Enabled = False : TagV04Enabled = False : TagV05Enabled = False
            If (m_ForeColorTagPath <> "") Then
                If (m_ForeColorTagV01Quality) Then
                    If (m_ForeColorTagV01Value) Then
                        TagV01Enabled = True
                    End If
                Else
                    EvalTagError = True
                End If
            End If
            ' Lower priorities are examined only when everything above is good and False.
            If (Not EvalTagError And Not TagV01Enabled) Then
                If (m_ForeColorV02TagPath <> "") Then
                    If (m_ForeColorTagV02Quality) Then
                        If (m_ForeColorTagV02Value) Then
                            TagV02Enabled = True
                        End If
                    Else
                        EvalTagError = True
                    End If
                End If
                If (Not EvalTagError And Not TagV02Enabled) Then
                    If (m_ForeColorV03TagPath <> "") Then
                        If (m_ForeColorTagV03Quality) Then
                            If (m_ForeColorTagV03Value) Then
                                TagV03Enabled = True
                            End If
                        Else
                            EvalTagError = True
                        End If
                    End If
                    If (Not EvalTagError And Not TagV03Enabled) Then
                        If (m_ForeColorV04TagPath <> "") Then
                            If (m_ForeColorTagV04Quality) Then
                                If m_ForeColorTagV04Value Then
                                    TagV04Enabled = True
                                End If
                            Else
                                EvalTagError = True
                            End If
                        End If
                        If (Not EvalTagError And Not TagV04Enabled) Then
                            If (m_ForeColorV05TagPath <> "") Then
                                If (m_ForeColorTagV05Quality) Then
                                    If (m_ForeColorTagV05Value) Then
                                        TagV05Enabled = True
                                    End If
                                Else
                                    EvalTagError = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' For example, tag 1 is good and False, tag 2 has not reported yet, and tag 3 is good
            ' and True. The walk stops at tag 2, so the label shows the bad-quality color rather
            ' than tag 3's color.
            If EvalTagError Then
                MyBase.ForeColor = CType(m_ForeColorBadQualityColor, Color)
            Else
                If TagV01Enabled Then
                    MyBase.ForeColor = CType(m_ForeColorTrue, Color)
                ElseIf TagV02Enabled Then
                    MyBase.ForeColor = CType(m_ForeColorV02True, Color)
                ElseIf TagV03Enabled Then
                    MyBase.ForeColor = CType(m_ForeColorV03True, Color)
                ElseIf TagV04Enabled Then
                    MyBase.ForeColor = CType(m_ForeColorV04True, Color)
                ElseIf TagV05Enabled Then
                    MyBase.ForeColor = CType(m_ForeColorV05True, Color)
                Else
                    ' Every configured tag is good and False, for example tag 1 False with tags 2
                    ' to 5 left empty.
                    MyBase.ForeColor = CType(m_ForeColorFalse, Color)
                End If
            End If
        End If

#End Region

#Region " BackColor "

        ' Same scheme as ForeColor: set when any BackColor tag updates, which triggers a
        ' recalculation from the five stored states.
        Dim ResetFinalBack As Boolean = False

        ' Store BackColor tag 1's value and quality.
        If (m_BackColorTagPath = FullTagPath) Then
            ResetFinalBack = True
            If Quality Then
                m_BackgroundTagV01Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' An empty string is False and any other string is True.
                            If (ValueString = "") Then
                                m_BackgroundTagV01Value = False
                            Else
                                m_BackgroundTagV01Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV01Quality = False
                End Try
            Else
                ' Bad quality keeps the stored value but marks tag 1 unusable for the walk.
                m_BackgroundTagV01Quality = False
            End If
        End If

        ' Tags 2 to 5 store their states the same way. Only the walk below decides which color is
        ' shown.
        If (m_BackColorV02TagPath = FullTagPath) Then
            ResetFinalBack = True
            If Quality Then
                m_BackgroundTagV02Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If (ValueString = "") Then
                                m_BackgroundTagV02Value = False
                            Else
                                m_BackgroundTagV02Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV02Quality = False
                End Try
            Else
                m_BackgroundTagV02Quality = False
            End If
        End If

        If (m_BackColorV03TagPath = FullTagPath) Then
            ResetFinalBack = True
            If Quality Then
                m_BackgroundTagV03Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If (ValueString = "") Then
                                m_BackgroundTagV03Value = False
                            Else
                                m_BackgroundTagV03Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV03Quality = False
                End Try
            Else
                m_BackgroundTagV03Quality = False
            End If
        End If

        If (m_BackColorV04TagPath = FullTagPath) Then
            ResetFinalBack = True
            If Quality Then
                m_BackgroundTagV04Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If (ValueString = "") Then
                                m_BackgroundTagV04Value = False
                            Else
                                m_BackgroundTagV04Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV04Quality = False
                End Try
            Else
                m_BackgroundTagV04Quality = False
            End If
        End If

        If (m_BackColorV05TagPath = FullTagPath) Then
            ResetFinalBack = True
            If Quality Then
                m_BackgroundTagV05Quality = True
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            If (ValueString = "") Then
                                m_BackgroundTagV05Value = False
                            Else
                                m_BackgroundTagV05Value = True
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                    End Select
                Catch ex As Exception
                    m_BackgroundTagV05Quality = False
                End Try
            Else
                m_BackgroundTagV05Quality = False
            End If
        End If

        ' Priority walk for BackColor, with the same rules as the ForeColor walk above.
        If ResetFinalBack Then
            Dim EvalTagError, TagV01Enabled, TagV02Enabled, TagV03Enabled, TagV04Enabled, TagV05Enabled As Boolean
            EvalTagError = False : TagV01Enabled = False : TagV02Enabled = False : TagV03Enabled = False : TagV04Enabled = False : TagV05Enabled = False
            If (m_BackColorTagPath <> "") Then
                If (m_BackgroundTagV01Quality) Then
                    If (m_BackgroundTagV01Value) Then
                        TagV01Enabled = True
                    End If
                Else
                    EvalTagError = True
                End If
            End If
            ' Tags 2 to 5 are consulted only while every higher configured tag is good and False.
            If (Not EvalTagError And Not TagV01Enabled) Then
                If (m_BackColorV02TagPath <> "") Then
                    If (m_BackgroundTagV02Quality) Then
                        If (m_BackgroundTagV02Value) Then
                            TagV02Enabled = True
                        End If
                    Else
                        EvalTagError = True
                    End If
                End If
                If (Not EvalTagError And Not TagV02Enabled) Then
                    If (m_BackColorV03TagPath <> "") Then
                        If (m_BackgroundTagV03Quality) Then
                            If (m_BackgroundTagV03Value) Then
                                TagV03Enabled = True
                            End If
                        Else
                            EvalTagError = True
                        End If
                    End If
                    If (Not EvalTagError And Not TagV03Enabled) Then
                        If (m_BackColorV04TagPath <> "") Then
                            If (m_BackgroundTagV04Quality) Then
                                If m_BackgroundTagV04Value Then
                                    TagV04Enabled = True
                                End If
                            Else
                                EvalTagError = True
                            End If
                        End If
                        If (Not EvalTagError And Not TagV04Enabled) Then
                            If (m_BackColorV05TagPath <> "") Then
                                If (m_BackgroundTagV05Quality) Then
                                    If (m_BackgroundTagV05Value) Then
                                        TagV05Enabled = True
                                    End If
                                Else
                                    EvalTagError = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' For example, tag 1 good and True wins at once with the BackColorOPCSystemsTrue color
            ' even when tag 2 has bad quality, because lower tags are not examined.
            If EvalTagError Then
                MyBase.BackColor = CType(m_BackColorBadQualityColor, Color)
            Else
                If TagV01Enabled Then
                    MyBase.BackColor = CType(m_BackColorTrue, Color)
                ElseIf TagV02Enabled Then
                    MyBase.BackColor = CType(m_BackColorV02True, Color)
                ElseIf TagV03Enabled Then
                    MyBase.BackColor = CType(m_BackColorV03True, Color)
                ElseIf TagV04Enabled Then
                    MyBase.BackColor = CType(m_BackColorV04True, Color)
                ElseIf TagV05Enabled Then
                    MyBase.BackColor = CType(m_BackColorV05True, Color)
                Else
                    ' Every configured BackColor tag is good and False.
                    MyBase.BackColor = CType(m_BackColorFalse, Color)
                End If
            End If
        End If

#End Region

#Region " ImageIndex "

        ' Int rounds down toward negative infinity. So 2.7 with Gain 2 and Offset 1 gives Int(5.4)
        ' + 1 = 6, and -0.5 with Gain 1 gives -1.
        If (m_ImageIndexTagPath = FullTagPath) Then
            If Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            MyBase.ImageIndex = CInt(Int(ValueDouble * m_ImageIndexGain) + m_ImageIndexOffset)
                        Case UpdateDataTypes.IntegerNumber
                            MyBase.ImageIndex = CInt(Int(CDbl(ValueInteger) * m_ImageIndexGain) + m_ImageIndexOffset)
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim tmpDbl As Double
                            ' A Boolean maps to 1 or 0 before Gain and Offset.
                            If ValueBoolean Then tmpDbl = 1.0R Else tmpDbl = 0.0R
                            MyBase.ImageIndex = CInt(Int(tmpDbl * m_ImageIndexGain) + m_ImageIndexOffset)
                        Case UpdateDataTypes.TextString
                            Dim tmpDbl As Double
                            ' Numeric strings are parsed. Any other non-empty string counts as 1
                            ' and an empty one as 0. For example, "3.5" gives 3.5 and "on" gives
                            ' 1.
                            If IsNumeric(ValueString) Then
                                tmpDbl = Convert.ToDouble(ValueString)
                            ElseIf (ValueString <> "") Then
                                tmpDbl = 1.0R
                            Else
                                tmpDbl = 0.0R
                            End If
                            MyBase.ImageIndex = CInt(Int(tmpDbl * m_ImageIndexGain) + m_ImageIndexOffset)
                        Case UpdateDataTypes.LongInteger
                            MyBase.ImageIndex = CInt(Int(CDbl(ValueLong) * m_ImageIndexGain) + m_ImageIndexOffset)
                        Case UpdateDataTypes.ULongInteger
                            MyBase.ImageIndex = CInt(Int(CDbl(ValueULong) * m_ImageIndexGain) + m_ImageIndexOffset)
                        Case UpdateDataTypes.UIntegerNumber
                            MyBase.ImageIndex = CInt(Int(CDbl(ValueUInteger) * m_ImageIndexGain) + m_ImageIndexOffset)
                        Case UpdateDataTypes.ShortInteger
                            MyBase.ImageIndex = CInt(Int(CDbl(ValueShort) * m_ImageIndexGain) + m_ImageIndexOffset)
                        Case UpdateDataTypes.UShortInteger
                            MyBase.ImageIndex = CInt(Int(CDbl(ValueUShort) * m_ImageIndexGain) + m_ImageIndexOffset)
                        Case UpdateDataTypes.SByteInteger
                            MyBase.ImageIndex = CInt(Int(CDbl(ValueSByte) * m_ImageIndexGain) + m_ImageIndexOffset)
                        Case UpdateDataTypes.ByteInteger
                            MyBase.ImageIndex = CInt(Int(CDbl(ValueByte) * m_ImageIndexGain) + m_ImageIndexOffset)
                        Case UpdateDataTypes.SingleFloat
                            MyBase.ImageIndex = CInt(Int(CDbl(ValueSingle) * m_ImageIndexGain) + m_ImageIndexOffset)
                    End Select
                Catch ex As Exception
                    ' An overflow in CInt, or a value the base ImageIndex refuses, falls back to
                    ' the bad-quality index.
                    MyBase.ImageIndex = m_ImageIndexBadQualityIndex
                End Try
            Else
                MyBase.ImageIndex = m_ImageIndexBadQualityIndex
            End If
        End If

#End Region

#Region " Location.X "

        ' Same scaling for Left. For example, 120 with Gain 0.5 and Offset 10 gives 70.
        If (m_Location_X_TagPath = FullTagPath) Then
            If Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            MyBase.Left = CInt(Int(ValueDouble * m_Location_X_Gain) + m_Location_X_Offset)
                        Case UpdateDataTypes.IntegerNumber
                            MyBase.Left = CInt(Int(CDbl(ValueInteger) * m_Location_X_Gain) + m_Location_X_Offset)
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim tmpDbl As Double
                            If ValueBoolean Then tmpDbl = 1.0R Else tmpDbl = 0.0R
                            MyBase.Left = CInt(Int(tmpDbl * m_Location_X_Gain) + m_Location_X_Offset)
                        Case UpdateDataTypes.TextString
                            Dim tmpDbl As Double
                            ' Strings follow the same rules as for ImageIndex: parsed when
                            ' numeric, otherwise 1 or 0.
                            If IsNumeric(ValueString) Then
                                tmpDbl = Convert.ToDouble(ValueString)
                            ElseIf (ValueString <> "") Then
                                tmpDbl = 1.0R
                            Else
                                tmpDbl = 0.0R
                            End If
                            MyBase.Left = CInt(Int(tmpDbl * m_Location_X_Gain) + m_Location_X_Offset)
                        Case UpdateDataTypes.LongInteger
                            MyBase.Left = CInt(Int(CDbl(ValueLong) * m_Location_X_Gain) + m_Location_X_Offset)
                        Case UpdateDataTypes.ULongInteger
                            MyBase.Left = CInt(Int(CDbl(ValueULong) * m_Location_X_Gain) + m_Location_X_Offset)
                        Case UpdateDataTypes.UIntegerNumber
                            MyBase.Left = CInt(Int(CDbl(ValueUInteger) * m_Location_X_Gain) + m_Location_X_Offset)
                        Case UpdateDataTypes.ShortInteger
                            MyBase.Left = CInt(Int(CDbl(ValueShort) * m_Location_X_Gain) + m_Location_X_Offset)
                        Case UpdateDataTypes.UShortInteger
                            MyBase.Left = CInt(Int(CDbl(ValueUShort) * m_Location_X_Gain) + m_Location_X_Offset)
                        Case UpdateDataTypes.SByteInteger
                            MyBase.Left = CInt(Int(CDbl(ValueSByte) * m_Location_X_Gain) + m_Location_X_Offset)
                        Case UpdateDataTypes.ByteInteger
                            MyBase.Left = CInt(Int(CDbl(ValueByte) * m_Location_X_Gain) + m_Location_X_Offset)
                        Case UpdateDataTypes.SingleFloat
                            MyBase.Left = CInt(Int(CDbl(ValueSingle) * m_Location_X_Gain) + m_Location_X_Offset)
                    End Select
                Catch ex As Exception
                    ' A result outside the Integer range overflows in CInt and lands here.
                    MyBase.Left = m_Location_X_BadQualityPosition
                End Try
            Else
                MyBase.Left = m_Location_X_BadQualityPosition
            End If
        End If

#End Region

#Region " Location.Y "

        ' Same scaling for Top.
        If (m_Location_Y_TagPath = FullTagPath) Then
            If Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            MyBase.Top = CInt(Int(ValueDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                        Case UpdateDataTypes.IntegerNumber
                            MyBase.Top = CInt(Int(CDbl(ValueInteger) * m_Location_Y_Gain) + m_Location_Y_Offset)
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim tmpDbl As Double
                            If ValueBoolean Then tmpDbl = 1.0R Else tmpDbl = 0.0R
                            MyBase.Top = CInt(Int(tmpDbl * m_Location_Y_Gain) + m_Location_Y_Offset)
                        Case UpdateDataTypes.TextString
                            Dim tmpDbl As Double
                            If IsNumeric(ValueString) Then
                                tmpDbl = Convert.ToDouble(ValueString)
                            ElseIf (ValueString <> "") Then
                                tmpDbl = 1.0R
                            Else
                                tmpDbl = 0.0R
                            End If
                            MyBase.Top = CInt(Int(tmpDbl * m_Location_Y_Gain) + m_Location_Y_Offset)
                        Case UpdateDataTypes.LongInteger
                            MyBase.Top = CInt(Int(CDbl(ValueLong) * m_Location_Y_Gain) + m_Location_Y_Offset)
                        Case UpdateDataTypes.ULongInteger
                            MyBase.Top = CInt(Int(CDbl(ValueULong) * m_Location_Y_Gain) + m_Location_Y_Offset)
                        Case UpdateDataTypes.UIntegerNumber
                            MyBase.Top = CInt(Int(CDbl(ValueUInteger) * m_Location_Y_Gain) + m_Location_Y_Offset)
                        Case UpdateDataTypes.ShortInteger
                            MyBase.Top = CInt(Int(CDbl(ValueShort) * m_Location_Y_Gain) + m_Location_Y_Offset)
                        Case UpdateDataTypes.UShortInteger
                            MyBase.Top = CInt(Int(CDbl(ValueUShort) * m_Location_Y_Gain) + m_Location_Y_Offset)
                        Case UpdateDataTypes.SByteInteger
                            MyBase.Top = CInt(Int(CDbl(ValueSByte) * m_Location_Y_Gain) + m_Location_Y_Offset)
                        Case UpdateDataTypes.ByteInteger
                            MyBase.Top = CInt(Int(CDbl(ValueByte) * m_Location_Y_Gain) + m_Location_Y_Offset)
                        Case UpdateDataTypes.SingleFloat
                            MyBase.Top = CInt(Int(CDbl(ValueSingle) * m_Location_Y_Gain) + m_Location_Y_Offset)
                    End Select
                Catch ex As Exception
                    ' An overflow or a failed assignment falls back to the fallback Y.
                    MyBase.Top = m_Location_Y_BadQualityPosition
                End Try
            Else
                MyBase.Top = m_Location_Y_BadQualityPosition
            End If
        End If

#End Region

#Region " Size.Width "

        ' Same scaling for Width. A result outside the Integer range overflows in CInt and falls
        ' back.
        If (m_Size_Width_TagPath = FullTagPath) Then
            If Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            MyBase.Width = CInt(Int(ValueDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                        Case UpdateDataTypes.IntegerNumber
                            MyBase.Width = CInt(Int(CDbl(ValueInteger) * m_Size_Width_Gain) + m_Size_Width_Offset)
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim tmpDbl As Double
                            If ValueBoolean Then tmpDbl = 1.0R Else tmpDbl = 0.0R
                            MyBase.Width = CInt(Int(tmpDbl * m_Size_Width_Gain) + m_Size_Width_Offset)
                        Case UpdateDataTypes.TextString
                            Dim tmpDbl As Double
                            If IsNumeric(ValueString) Then
                                tmpDbl = Convert.ToDouble(ValueString)
                            ElseIf (ValueString <> "") Then
                                tmpDbl = 1.0R
                            Else
                                tmpDbl = 0.0R
                            End If
                            MyBase.Width = CInt(Int(tmpDbl * m_Size_Width_Gain) + m_Size_Width_Offset)
                        Case UpdateDataTypes.LongInteger
                            MyBase.Width = CInt(Int(CDbl(ValueLong) * m_Size_Width_Gain) + m_Size_Width_Offset)
                        Case UpdateDataTypes.ULongInteger
                            MyBase.Width = CInt(Int(CDbl(ValueULong) * m_Size_Width_Gain) + m_Size_Width_Offset)
                        Case UpdateDataTypes.UIntegerNumber
                            MyBase.Width = CInt(Int(CDbl(ValueUInteger) * m_Size_Width_Gain) + m_Size_Width_Offset)
                        Case UpdateDataTypes.ShortInteger
                            MyBase.Width = CInt(Int(CDbl(ValueShort) * m_Size_Width_Gain) + m_Size_Width_Offset)
                        Case UpdateDataTypes.UShortInteger
                            MyBase.Width = CInt(Int(CDbl(ValueUShort) * m_Size_Width_Gain) + m_Size_Width_Offset)
                        Case UpdateDataTypes.SByteInteger
                            MyBase.Width = CInt(Int(CDbl(ValueSByte) * m_Size_Width_Gain) + m_Size_Width_Offset)
                        Case UpdateDataTypes.ByteInteger
                            MyBase.Width = CInt(Int(CDbl(ValueByte) * m_Size_Width_Gain) + m_Size_Width_Offset)
                        Case UpdateDataTypes.SingleFloat
                            MyBase.Width = CInt(Int(CDbl(ValueSingle) * m_Size_Width_Gain) + m_Size_Width_Offset)
                    End Select
                Catch ex As Exception
                    ' Any exception while computing or assigning gives the fallback width.
                    MyBase.Width = m_Size_Width_BadQualityWidth
                End Try
            Else
                MyBase.Width = m_Size_Width_BadQualityWidth
            End If
        End If

#End Region

#Region " Size.Height "

        ' Same scaling for Height.
        If (m_Size_Height_TagPath = FullTagPath) Then
            If Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            MyBase.Height = CInt(Int(ValueDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                        Case UpdateDataTypes.IntegerNumber
                            MyBase.Height = CInt(Int(CDbl(ValueInteger) * m_Size_Height_Gain) + m_Size_Height_Offset)
                        Case UpdateDataTypes.LogicalDiscrete
                            Dim tmpDbl As Double
                            If ValueBoolean Then tmpDbl = 1.0R Else tmpDbl = 0.0R
                            MyBase.Height = CInt(Int(tmpDbl * m_Size_Height_Gain) + m_Size_Height_Offset)
                        Case UpdateDataTypes.TextString
                            Dim tmpDbl As Double
                            If IsNumeric(ValueString) Then
                                tmpDbl = Convert.ToDouble(ValueString)
                            ElseIf (ValueString <> "") Then
                                tmpDbl = 1.0R
                            Else
                                tmpDbl = 0.0R
                            End If
                            MyBase.Height = CInt(Int(tmpDbl * m_Size_Height_Gain) + m_Size_Height_Offset)
                        Case UpdateDataTypes.LongInteger
                            MyBase.Height = CInt(Int(CDbl(ValueLong) * m_Size_Height_Gain) + m_Size_Height_Offset)
                        Case UpdateDataTypes.ULongInteger
                            MyBase.Height = CInt(Int(CDbl(ValueULong) * m_Size_Height_Gain) + m_Size_Height_Offset)
                        Case UpdateDataTypes.UIntegerNumber
                            MyBase.Height = CInt(Int(CDbl(ValueUInteger) * m_Size_Height_Gain) + m_Size_Height_Offset)
                        Case UpdateDataTypes.ShortInteger
                            MyBase.Height = CInt(Int(CDbl(ValueShort) * m_Size_Height_Gain) + m_Size_Height_Offset)
                        Case UpdateDataTypes.UShortInteger
                            MyBase.Height = CInt(Int(CDbl(ValueUShort) * m_Size_Height_Gain) + m_Size_Height_Offset)
                        Case UpdateDataTypes.SByteInteger
                            MyBase.Height = CInt(Int(CDbl(ValueSByte) * m_Size_Height_Gain) + m_Size_Height_Offset)
                        Case UpdateDataTypes.ByteInteger
                            MyBase.Height = CInt(Int(CDbl(ValueByte) * m_Size_Height_Gain) + m_Size_Height_Offset)
                        Case UpdateDataTypes.SingleFloat
                            MyBase.Height = CInt(Int(CDbl(ValueSingle) * m_Size_Height_Gain) + m_Size_Height_Offset)
                    End Select
                Catch ex As Exception
                    ' Any exception while computing or assigning gives the fallback height.
                    MyBase.Height = m_Size_Height_BadQualityHeight
                End Try
            Else
                MyBase.Height = m_Size_Height_BadQualityHeight
            End If
        End If

#End Region

#Region " Tag "

        ' Tag timestamp mode ignores quality, like the per-message option. A format that throws
        ' keeps the previous Tag.
        If (m_TagTagPath = FullTagPath) Then
            If m_TagShowTimeStamp Then
                Try
                    MyBase.Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception
                End Try
            ElseIf Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Doubles and Singles use the float format, and every integer type
                            ' uses the integer format. For example, 42 with "0" gives "42".
                            MyBase.Tag = ValueDouble.ToString(m_TagFormatFloat)
                        Case UpdateDataTypes.IntegerNumber
                            MyBase.Tag = ValueInteger.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                MyBase.Tag = m_TagFormatBooleanTrue
                            Else
                                MyBase.Tag = m_TagFormatBooleanFalse
                            End If
                        Case UpdateDataTypes.TextString
                            MyBase.Tag = ValueString
                        Case UpdateDataTypes.LongInteger
                            MyBase.Tag = ValueLong.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ULongInteger
                            MyBase.Tag = ValueULong.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.UIntegerNumber
                            MyBase.Tag = ValueUInteger.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ShortInteger
                            MyBase.Tag = ValueShort.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.UShortInteger
                            MyBase.Tag = ValueUShort.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.SByteInteger
                            MyBase.Tag = ValueSByte.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ByteInteger
                            MyBase.Tag = ValueByte.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.SingleFloat
                            MyBase.Tag = ValueSingle.ToString(m_TagFormatFloat)
                    End Select
                Catch ex As Exception
                    ' A format that throws stores the bad-quality text instead.
                    MyBase.Tag = m_TagBadQualityText
                End Try
            Else
                MyBase.Tag = m_TagBadQualityText
            End If
        End If

#End Region

#Region " Visible "

        ' Visible uses the same true-or-false rules as Enabled: nonzero numbers and non-empty
        ' strings are True, and VisibleOnTrue = False reverses the result.
        If (m_VisibleTagPath = FullTagPath) Then
            If Quality Then
                Try
                    Select Case UpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            If ValueDouble Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = (Not m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = (Not m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = (Not m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.TextString
                            If ValueString = "" Then
                                Me.Visible = (Not m_VisibleOnTrue)
                            Else
                                Me.Visible = m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = (Not m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = (Not m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = (Not m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = (Not m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = (Not m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = (Not m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = (Not m_VisibleOnTrue)
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = (Not m_VisibleOnTrue)
                            End If
                    End Select
                Catch ex As Exception
                    ' An exception while converting or assigning falls back to the bad-quality
                    ' visibility.
                    Me.Visible = m_VisibleBadQualityVisible
                End Try
            Else
                ' Bad quality, Nothing or an unsupported type.
                Me.Visible = m_VisibleBadQualityVisible
            End If
        End If

#End Region

    End Sub

    ''' <summary>
    ''' Collects every non-empty path in this order: message paths first, then the single-slot
    ''' properties, then BackColor and ForeColor tags 2 to 5. Duplicates are kept, so messages "A",
    ''' "" and "B" with BackColor path "A" give {"A", "B", "A"}. The result is empty, never Nothing,
    ''' when nothing is configured.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        Dim AllTagPaths() As String = {}
        If Not m_TagMessages Is Nothing Then
            If m_TagMessages.GetLength(0) > 0 Then
                Dim tagMessage As ClassScrollingTextTag
                For Each tagMessage In m_TagMessages
                    If (tagMessage.TagPath <> "") Then
                        ' Grow the array by one and store the path in the new last slot. Every
                        ' property below repeats this two-step pattern.
                        ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
                        AllTagPaths(AllTagPaths.GetLength(0) - 1) = tagMessage.TagPath
                    End If
                Next
            End If
        End If
        If (m_BackColorTagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_BackColorTagPath
        End If
        If (m_EnabledTagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_EnabledTagPath
        End If
        If (m_ForeColorTagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_ForeColorTagPath
        End If
        If (m_ImageIndexTagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_ImageIndexTagPath
        End If
        If (m_Location_X_TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_Location_X_TagPath
        End If
        If (m_Location_Y_TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_Location_Y_TagPath
        End If
        If (m_Size_Width_TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_Size_Width_TagPath
        End If
        If (m_Size_Height_TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_Size_Height_TagPath
        End If
        If (m_TagTagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_TagTagPath
        End If
        If (m_VisibleTagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_VisibleTagPath
        End If

        If (m_BackColorV02TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_BackColorV02TagPath
        End If
        If (m_BackColorV03TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_BackColorV03TagPath
        End If
        If (m_BackColorV04TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_BackColorV04TagPath
        End If
        If (m_BackColorV05TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_BackColorV05TagPath
        End If
        If (m_ForeColorV02TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_ForeColorV02TagPath
        End If
        If (m_ForeColorV03TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_ForeColorV03TagPath
        End If
        If (m_ForeColorV04TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_ForeColorV04TagPath
        End If
        If (m_ForeColorV05TagPath <> "") Then
            ReDim Preserve AllTagPaths(AllTagPaths.GetLength(0))
            AllTagPaths(AllTagPaths.GetLength(0) - 1) = m_ForeColorV05TagPath
        End If

        ' StartRuntime registers only when this array has at least one element.
        Return AllTagPaths

    End Function

#Region " Events "

    ''' <summary>
    ''' Double-clicking opens FormTagMessages on the current list, at runtime as well as in design.
    ''' Only an OK result is applied, and it goes through the property so that messages are rebuilt
    ''' and paths registered again.
    ''' </summary>
    Private Sub OPCControlsScrollingText_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        Using tmpTM As New FormTagMessages
            tmpTM.TagMessages = m_TagMessages
            If tmpTM.ShowDialog() = DialogResult.OK Then
                Text_TagMessages = tmpTM.TagMessages
            End If
        End Using
    End Sub

#End Region

#Region " Serialization "

    ''' <summary>
    ''' Deserialization constructor. Fields not read here keep their initializers. It does not call
    ''' InitializeComponent or Init, so m_InstanceGUID stays empty for an instance built this way
    ''' and StartRuntime returns early.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New()
        ' Version gates: version 1 holds the tag messages and the single-slot property settings,
        ' and version 2 adds the scrolling settings. Higher numbers are read with the same keys.
        Dim StoredVersion As Integer = info.GetInt32("VersionNumber")
        If StoredVersion >= 1 Then
            'Version 1
            ReDim m_TagMessages(-1)
            Dim tagcount As Integer
            tagcount = info.GetInt32("NumberOfTagMessages")
            If tagcount > 0 Then
                Dim i As Integer
                For i = 0 To tagcount - 1
                    Dim tmpscrollingTag As ClassScrollingTextTag
                    tmpscrollingTag = New ClassScrollingTextTag(info, context, i)
                    ReDim Preserve m_TagMessages(m_TagMessages.GetLength(0))
                    m_TagMessages(i) = tmpscrollingTag
                Next
            End If
            m_BackColorTagPath = info.GetString("BackColorTagPath")
            ' Colors come back as boxed Color values, matching the Object fields.
            m_BackColorTrue = info.GetValue("BackColorTrue", GetType(Color))
            m_BackColorFalse = info.GetValue("BackColorFalse", GetType(Color))
            m_BackColorBadQualityColor = info.GetValue("BackColorBadQualityColor", GetType(Color))
            m_EnabledTagPath = info.GetString("EnabledTagPath")
            m_EnabledBadQualityEnabled = info.GetBoolean("EnabledBadQualityEnabled")
            m_EnabledOnTrue = info.GetBoolean("EnabledOnTrue")
            m_ForeColorTagPath = info.GetString("ForeColorTagPath")
            m_ForeColorTrue = info.GetValue("ForeColorTrue", GetType(Color))
            m_ForeColorFalse = info.GetValue("ForeColorFalse", GetType(Color))
            m_ForeColorBadQualityColor = info.GetValue("ForeColorBadQualityColor", GetType(Color))
            m_ImageIndexTagPath = info.GetString("ImageIndexTagPath")
            m_ImageIndexBadQualityIndex = info.GetInt32("ImageIndexBadQualityIndex")
            m_ImageIndexGain = info.GetDouble("ImageIndexGain")
            m_ImageIndexOffset = info.GetInt32("ImageIndexOffset")
            m_Location_X_TagPath = info.GetString("Location_X_TagPath")
            m_Location_X_BadQualityPosition = info.GetInt32("Location_X_BadQualityPosition")
            m_Location_X_Gain = info.GetDouble("Location_X_Gain")
            m_Location_X_Offset = info.GetInt32("Location_X_Offset")
            m_Location_Y_TagPath = info.GetString("Location_Y_TagPath")
            m_Location_Y_BadQualityPosition = info.GetInt32("Location_Y_BadQualityPosition")
            m_Location_Y_Gain = info.GetDouble("Location_Y_Gain")
            m_Location_Y_Offset = info.GetInt32("Location_Y_Offset")
            m_Size_Width_TagPath = info.GetString("Size_Width_TagPath")
            m_Size_Width_BadQualityWidth = info.GetInt32("Size_Width_BadQualityWidth")
            m_Size_Width_Gain = info.GetDouble("Size_Width_Gain")
            m_Size_Width_Offset = info.GetInt32("Size_Width_Offset")
            m_Size_Height_TagPath = info.GetString("Size_Height_TagPath")
            m_Size_Height_BadQualityHeight = info.GetInt32("Size_Height_BadQualityHeight")
            m_Size_Height_Gain = info.GetDouble("Size_Height_Gain")
            m_Size_Height_Offset = info.GetInt32("Size_Height_Offset")
            m_TagTagPath = info.GetString("TagTagPath")
            m_TagBadQualityText = info.GetString("TagBadQualityText")
            m_TagFormatFloat = info.GetString("TagFormatFloat")
            m_TagFormatInteger = info.GetString("TagFormatInteger")
            m_TagFormatBooleanTrue = info.GetString("TagFormatBooleanTrue")
            m_TagFormatBooleanFalse = info.GetString("TagFormatBooleanFalse")
            m_TagShowTimeStamp = info.GetBoolean("TagShowTimeStamp")
            m_TagShowTimeStampFormat = info.GetString("TagShowTimeStampFormat")
            m_VisibleTagPath = info.GetString("VisibleTagPath")
            m_VisibleBadQualityVisible = info.GetBoolean("VisibleBadQualityVisible")
            m_VisibleOnTrue = info.GetBoolean("VisibleOnTrue")
        End If

        ' Streams written at version 1 keep the initial width of 50, speed of 600 and separator.
        If StoredVersion >= 2 Then
            'Version 2
            m_TextMessageLength = info.GetInt32("TextMessageLength")
            m_CharsPerMinute = info.GetInt32("CharsPerMinute")
            m_TextBetweenMessages = info.GetString("TextBetweenMessages")
        End If

    End Sub

    ''' <summary>
    ''' Writes version 2 using the same key names the deserialization constructor reads. Renaming a
    ''' key or changing its stored type stops existing streams from loading.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        Dim VERSIONNUMBER As Integer = 2
        info.AddValue("VersionNumber", VERSIONNUMBER)

        Dim tagcount As Integer
        ' A missing list is stored as zero messages and comes back as an empty array.
        If m_TagMessages Is Nothing Then
            tagcount = 0
        Else
            tagcount = m_TagMessages.Length
        End If
        info.AddValue("NumberOfTagMessages", tagcount)
        Dim i As Integer
        Dim tmpScrollingText As ClassScrollingTextTag
        If m_TagMessages IsNot Nothing Then
            For i = 0 To m_TagMessages.GetLength(0) - 1
                tmpScrollingText = m_TagMessages(i)
                ' Each message adds its own keys, told apart by the index i.
                tmpScrollingText.GetObjectData(info, context, i)
            Next
        End If

        ' The CStr, CBool, CInt and CDbl wrappers fix each stored type to what the reader's
        ' GetString, GetBoolean, GetInt32 and GetDouble calls expect.
        info.AddValue("BackColorTagPath", CStr(m_BackColorTagPath))
        ' Colors are stored as the boxed Color objects and read back with GetValue as Color.
        info.AddValue("BackColorTrue", m_BackColorTrue)
        info.AddValue("BackColorFalse", m_BackColorFalse)
        info.AddValue("BackColorBadQualityColor", m_BackColorBadQualityColor)
        info.AddValue("EnabledTagPath", CStr(m_EnabledTagPath))
        info.AddValue("EnabledBadQualityEnabled", CBool(m_EnabledBadQualityEnabled))
        info.AddValue("EnabledOnTrue", CBool(m_EnabledOnTrue))
        info.AddValue("ForeColorTagPath", CStr(m_ForeColorTagPath))
        info.AddValue("ForeColorTrue", m_ForeColorTrue)
        info.AddValue("ForeColorFalse", m_ForeColorFalse)
        info.AddValue("ForeColorBadQualityColor", m_ForeColorBadQualityColor)
        info.AddValue("ImageIndexTagPath", CStr(m_ImageIndexTagPath))
        info.AddValue("ImageIndexBadQualityIndex", CInt(m_ImageIndexBadQualityIndex))
        info.AddValue("ImageIndexGain", CDbl(m_ImageIndexGain))
        info.AddValue("ImageIndexOffset", CInt(m_ImageIndexOffset))
        info.AddValue("Location_X_TagPath", CStr(m_Location_X_TagPath))
        info.AddValue("Location_X_BadQualityPosition", CInt(m_Location_X_BadQualityPosition))
        info.AddValue("Location_X_Gain", CDbl(m_Location_X_Gain))
        info.AddValue("Location_X_Offset", CInt(m_Location_X_Offset))
        info.AddValue("Location_Y_TagPath", CStr(m_Location_Y_TagPath))
        info.AddValue("Location_Y_BadQualityPosition", CInt(m_Location_Y_BadQualityPosition))
        info.AddValue("Location_Y_Gain", CDbl(m_Location_Y_Gain))
        info.AddValue("Location_Y_Offset", CInt(m_Location_Y_Offset))
        info.AddValue("Size_Width_TagPath", CStr(m_Size_Width_TagPath))
        info.AddValue("Size_Width_BadQualityWidth", CInt(m_Size_Width_BadQualityWidth))
        info.AddValue("Size_Width_Gain", CDbl(m_Size_Width_Gain))
        info.AddValue("Size_Width_Offset", CInt(m_Size_Width_Offset))
        info.AddValue("Size_Height_TagPath", CStr(m_Size_Height_TagPath))
        info.AddValue("Size_Height_BadQualityHeight", CInt(m_Size_Height_BadQualityHeight))
        info.AddValue("Size_Height_Gain", CDbl(m_Size_Height_Gain))
        info.AddValue("Size_Height_Offset", CInt(m_Size_Height_Offset))
        info.AddValue("TagTagPath", CStr(m_TagTagPath))
        info.AddValue("TagBadQualityText", CStr(m_TagBadQualityText))
        info.AddValue("TagFormatFloat", CStr(m_TagFormatFloat))
        info.AddValue("TagFormatInteger", CStr(m_TagFormatInteger))
        info.AddValue("TagFormatBooleanTrue", CStr(m_TagFormatBooleanTrue))
        info.AddValue("TagFormatBooleanFalse", CStr(m_TagFormatBooleanFalse))
        info.AddValue("TagShowTimeStamp", CBool(m_TagShowTimeStamp))
        info.AddValue("TagShowTimeStampFormat", CStr(m_TagShowTimeStampFormat))
        info.AddValue("VisibleTagPath", CStr(m_VisibleTagPath))
        info.AddValue("VisibleBadQualityVisible", CBool(m_VisibleBadQualityVisible))
        ' BackColor and ForeColor tags 2 to 5 and their colors have no keys here or in the reader,
        ' so after a round trip through this serializer they keep their initial values.
        info.AddValue("VisibleOnTrue", CBool(m_VisibleOnTrue))

        'Version 2
        info.AddValue("TextMessageLength", m_TextMessageLength)
        ' Keys for the scrolling settings, the part that version 2 adds.
        info.AddValue("CharsPerMinute", m_CharsPerMinute)
        info.AddValue("TextBetweenMessages", CStr(m_TextBetweenMessages))

    End Sub

#End Region

#End Region

End Class
