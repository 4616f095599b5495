Option Explicit On

Imports System.Security.Cryptography
Imports System.ComponentModel
Imports OPCSystemsInterface
Imports OPCSystemsInterface.ModuleOPCSystems


<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.TrackBar))> _
Partial Public Class OPCControlsTrackBar


    ''' <summary>
    ''' Identifier produced once by CreateNewGUID in Init and passed to AddControlGUID with the tag
    ''' list. Until it is set, StartRuntime returns at once, because VB's string = treats a Nothing
    ''' string as equal to "". That covers any property setters run by InitializeComponent inside
    ''' the constructor, before Init has created the GUID.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Set to True the first time StartRuntime hands a non-empty path list to AddControlGUID, and
    ''' nothing in this class clears it again. UpdateValues discards every incoming value until it
    ''' is True, so nothing reaches SetFinalValues before a registration has been made.
    ''' </summary>
    Private m_InRuntime As Boolean

    ''' <summary>
    ''' Categories for the runtime type of an incoming tag value. SetFinalValues picks one category
    ''' per update by exact type match, and WriteValue reads the category last recorded for the
    ''' Value tag to decide which .NET type it writes back. NotSet is -1 so that the zero member,
    ''' DoubleFloat, cannot be mistaken for "no good value received yet".
    ''' </summary>
    Private Enum UpdateDataTypes
        NotSet = -1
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
    ''' Init must follow InitializeComponent. Any tag paths assigned during InitializeComponent were
    ''' stored, but their StartRuntime calls returned early because no GUID existed yet. Init
    ''' creates the GUID and then calls StartRuntime itself, so those paths are registered.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Init()
    End Sub

#Region " CONTROL PROPERTIES"


    ''' <summary>
    ''' Reports True whatever is assigned, and the setter discards its argument, so a serialized
    ''' designer value has no effect. No other code in this class reads the property.
    ''' </summary>
    <Category("OPC Systems"), Description("SyncConnection property always enabled."), DefaultValue(True)> Public Property SyncConnection() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property


    ''' <summary>
    ''' Master switch for write-back. WriteValue sends nothing unless this is True and
    ''' ValueOPCSystems_Tag is non-empty, whatever the focus and gate states are.
    ''' </summary>
    Private m_SetValue As Boolean = False

    ''' <summary>
    ''' Turning this on does not by itself cause a write. Writes still need focus, the
    ''' m_EnableSetValue gate, and either a ValueChanged (continuous mode) or a MouseUp (default
    ''' mode).
    ''' </summary>
    <Category("OPC Systems"), Description("Enable Setting Value of ValueOPCSystems_Tag with Value on TrackBar Value Change"), DefaultValue(False)> Public Property ValueOPCSystemsSetValue() As Boolean
        Get
            Return m_SetValue
        End Get
        Set(ByVal Value As Boolean)
            m_SetValue = Value
        End Set
    End Property


    ''' <summary>
    ''' Chooses which WriteTags overload WriteValue calls. When True, the longer overload is used
    ''' and also receives the description, priority and group fields below, each wrapped in a
    ''' one-element array parallel to the written tag.
    ''' </summary>
    Private m_SetValueOperatorEvent As Boolean = False

    <Category("OPC Systems"), Description("Enable Operator Event"), DefaultValue(False)> Public Property SetValueOperatorEvent() As Boolean
        Get
            Return m_SetValueOperatorEvent
        End Get
        Set(ByVal Value As Boolean)
            m_SetValueOperatorEvent = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent as-is as the single description element when SetValueOperatorEvent is True. The empty
    ''' default is passed through unchanged.
    ''' </summary>
    Private m_SetValueOperatorEventDescription As String = ""

    <Category("OPC Systems"), Description("Description for Operator Event"), DefaultValue("")> Public Property SetValueOperatorEventDescription() As String
        Get
            Return m_SetValueOperatorEventDescription
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventDescription = Value
        End Set
    End Property


    ''' <summary>
    ''' Copied into a one-element Integer array beside the written value. No range check is made on
    ''' it in this class.
    ''' </summary>
    Private m_SetValueOperatorEventPriority As Integer = 0

    <Category("OPC Systems"), Description("Priority for Operator Event"), DefaultValue(0)> Public Property SetValueOperatorEventPriority() As Integer
        Get
            Return m_SetValueOperatorEventPriority
        End Get
        Set(ByVal Value As Integer)
            m_SetValueOperatorEventPriority = Value
        End Set
    End Property

    ''' <summary>
    ''' Group name passed with the operator event. The DefaultValue attribute carries the same
    ''' literal as the initializer, so an unchanged group is not written by the designer.
    ''' </summary>
    Private m_SetValueOperatorEventGroup As String = "Operator Events"

    <Category("OPC Systems"), Description("Group Name for Operator Event"), DefaultValue("Operator Events")> Public Property SetValueOperatorEventGroup() As String
        Get
            Return m_SetValueOperatorEventGroup
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventGroup = Value
        End Set
    End Property


    ''' <summary>
    ''' Selects the write trigger. True writes from every ValueChanged; False writes only from
    ''' MouseUp. Those two handlers are the only callers of WriteValue, so with False, keyboard or
    ''' programmatic changes are not written until a later mouse release.
    ''' </summary>
    Private m_ValueContinuousWrite As Boolean = False

    <Category("OPC Systems"), Description("Enable Writing All Changes to Track Bar Value when ValueOPCSystemsSetValue is Enabled.  Set to False to only write on Mouse Up"), DefaultValue(False)> Public Property ValueOPCSystemsContinuousWrite() As Boolean
        Get
            Return m_ValueContinuousWrite
        End Get
        Set(ByVal Value As Boolean)
            m_ValueContinuousWrite = Value
        End Set
    End Property


    ''' <summary>
    ''' Write gate read by WriteValue. SetFinalValues closes it while it applies an incoming Value
    ''' update and reopens it afterwards, so the ValueChanged raised by that assignment does not
    ''' send the value back. The ValueOPCSystems_Tag setter also closes it when the path changes,
    ''' and it stays closed until the first update for the new path reaches the end of the Value
    ''' section.
    ''' </summary>
    Private m_EnableSetValue As Boolean = False
    Private m_ValueTagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Value Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property ValueOPCSystems_Tag() As String
        Get
            Return m_ValueTagPath
        End Get
        Set(ByVal Value As String)
            ' On a real path change at runtime, Value drops to the bad-quality value at once, so
            ' the slider never shows the old tag's reading while the new tag's first update is
            ' pending. Assigning the same path again skips this reset and leaves the gate open,
            ' but still re-registers through StartRuntime.
            If Not Value = m_ValueTagPath Then
                m_EnableSetValue = False
                If Not IsDesignerHosted() Then
                    Me.Value = m_ValueBadQualityValue
                End If
            End If
            m_ValueTagPath = Value
            ' Re-collects the complete list of paths and passes it again. Repeated calls are
            ' normal: every configuration setter in this class ends this way, so one designer load
            ' can call it many times.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used for Value on bad quality, on a failed conversion, after a path change and in the
    ''' LostFocus handler. It should lie within Minimum..Maximum, because the track bar's Value
    ''' setter rejects values outside that range.
    ''' </summary>
    Private m_ValueBadQualityValue As Integer = 0

    <Category("OPC Systems"), Description("Value when OPC Systems Tag and Parameter for ValueOPCSystems_Tag has bad quality"), DefaultValue(0)> Public Property ValueOPCSystemsBadQualityValue() As Integer
        Get
            Return m_ValueBadQualityValue
        End Get
        Set(ByVal Value As Integer)
            m_ValueBadQualityValue = Value
            ' Storing a new fallback does not apply it. The control only takes the value on the
            ' next bad-quality update, failed conversion, path change or focus loss.
            StartRuntime()
        End Set
    End Property


    ''' <summary>
    ''' With True, the default, an incoming Value update is still recorded in the m_LastValue fields
    ''' but is not applied while the control has focus, so an operator dragging the slider is not
    ''' overridden. The LostFocus handler applies the recorded value afterwards.
    ''' </summary>
    Private m_ValueDisableUpdateWithFocus As Boolean = True

    ''' <summary>
    ''' Only the Value section obeys this flag. Maximum, Minimum and every other bound property are
    ''' updated regardless of focus.
    ''' </summary>
    <Category("OPC Systems"), Description("Disable Value Update when Control has Focus"), DefaultValue(True)> Public Property ValueOPCSystemsDisableUpdateWithFocus() As Boolean
        Get
            Return m_ValueDisableUpdateWithFocus
        End Get
        Set(ByVal Value As Boolean)
            m_ValueDisableUpdateWithFocus = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Maximum bound to a tag. Good values are converted to Integer and assigned directly. Bad
    ''' quality or a failed conversion assigns MaximumOPCSystemsBadQualityValue instead.
    ''' </summary>
    Private m_MaximumTagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Maximum Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property MaximumOPCSystems_Tag() As String
        Get
            Return m_MaximumTagPath
        End Get
        Set(ByVal Value As String)
            ' A changed path resets Maximum at runtime to the fallback, so the range does not
            ' reflect the previous tag while the new one is pending.
            If Not Value = m_MaximumTagPath Then
                If Not IsDesignerHosted() Then
                    Maximum = m_MaximumBadQualityValue
                End If
            End If
            m_MaximumTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Fallback Maximum of 100. It pairs with the Minimum fallback of 0 to give a 0..100 range
    ''' while both range tags are bad or not yet received.
    ''' </summary>
    Private m_MaximumBadQualityValue As Integer = 100

    <Category("OPC Systems"), Description("Maximum when OPC Systems Tag and Parameter for MaximumOPCSystems_Tag has bad quality"), DefaultValue(100)> Public Property MaximumOPCSystemsBadQualityValue() As Integer
        Get
            Return m_MaximumBadQualityValue
        End Get
        Set(ByVal Value As Integer)
            m_MaximumBadQualityValue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Minimum bound to a tag, handled the same way as Maximum but assigning Minimum.
    ''' </summary>
    Private m_MinimumTagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Minimum Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property MinimumOPCSystems_Tag() As String
        Get
            Return m_MinimumTagPath
        End Get
        Set(ByVal Value As String)
            ' The reset happens only at runtime and only when the path text actually differs from
            ' the stored one.
            If Not Value = m_MinimumTagPath Then
                If Not IsDesignerHosted() Then
                    Minimum = m_MinimumBadQualityValue
                End If
            End If
            m_MinimumTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Fallback Minimum of 0, used on bad quality, on a failed conversion or after a path change.
    ''' </summary>
    Private m_MinimumBadQualityValue As Integer = 0

    <Category("OPC Systems"), Description("Minimum when OPC Systems Tag and Parameter for MinimumOPCSystems_Tag has bad quality"), DefaultValue(0)> Public Property MinimumOPCSystemsBadQualityValue() As Integer
        Get
            Return m_MinimumBadQualityValue
        End Get
        Set(ByVal Value As Integer)
            m_MinimumBadQualityValue = Value
            StartRuntime()
        End Set
    End Property


    ''' <summary>
    ''' Set and cleared by the GotFocus and LostFocus handlers. It holds back incoming Value updates
    ''' when ValueOPCSystemsDisableUpdateWithFocus is on, and WriteValue requires it, so only a
    ''' focused control writes.
    ''' </summary>
    Private m_HasFocus As Boolean = False



    ''' <summary>
    ''' Tag path whose value is rendered into the Text property, either as a formatted value or as
    ''' the update's timestamp.
    ''' </summary>
    Private m_TextTagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Text Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property TextOPCSystems_Tag() As String
        Get
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            ' At runtime a changed path immediately shows the bad-quality text until the new tag's
            ' first update arrives.
            If Not Value = m_TextTagPath Then
                If Not IsDesignerHosted() Then
                    Me.Text = m_TextBadQualityText
                End If
            End If
            m_TextTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Shown on bad quality and also when formatting throws, for example when a custom format
    ''' string is malformed.
    ''' </summary>
    Private m_TextBadQualityText As String = "?????"

    <Category("OPC Systems"), Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality"), DefaultValue("?????")> Public Property TextOPCSystemsBadQualityText() As String
        Get
            Return m_TextBadQualityText
        End Get
        Set(ByVal Value As String)
            m_TextBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' .NET custom numeric format for Double and Single values. With "0.000", the value 12.3456
    ''' renders as "12.346".
    ''' </summary>
    Private m_TextFormatFloat As String = "0.000"

    <Category("OPC Systems"), Description("Format Text to display when TextOPCSystems_Tag value is a Float number"), DefaultValue("0.000")> Public Property TextOPCSystemsFormatFloat() As String
        Get
            Return m_TextFormatFloat
        End Get
        Set(ByVal Value As String)
            m_TextFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used for all eight integer categories, signed and unsigned. With the default "0", the value
    ''' 7 renders as "7"; with "000" it renders as "007".
    ''' </summary>
    Private m_TextFormatInteger As String = "0"

    <Category("OPC Systems"), Description("Format Text to display when TextOPCSystems_Tag value is an Integer number"), DefaultValue("0")> Public Property TextOPCSystemsFormatInteger() As String
        Get
            Return m_TextFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TextFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Text shown for a good Boolean True. The value is copied as-is, with no formatting applied.
    ''' </summary>
    Private m_TextFormatBooleanTrue As String = "True"

    <Category("OPC Systems"), Description("Text to display when TextOPCSystems_Tag value is a Boolean and True"), DefaultValue("True")> Public Property TextOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TextFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Text shown for a good Boolean False.
    ''' </summary>
    Private m_TextFormatBooleanFalse As String = "False"

    <Category("OPC Systems"), Description("Text to display when TextOPCSystems_Tag value is a Boolean and False"), DefaultValue("False")> Public Property TextOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TextFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Composite format applied with String.Format to string values only. For example, "Level: {0}"
    ''' with the value "High" gives "Level: High". Unbalanced braces make String.Format throw, and
    ''' the bad-quality text is shown instead.
    ''' </summary>
    Private m_TextFormatString As String = "{0}"

    <Category("OPC Systems"), Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text."), DefaultValue("{0}")> Public Property TextOPCSystemsFormatString() As String
        Get
            Return m_TextFormatString
        End Get
        Set(ByVal Value As String)
            m_TextFormatString = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' When True, the update's timestamp is shown in place of the value. This happens even when the
    ''' value's quality is bad or its type is unrecognized.
    ''' </summary>
    Private m_TextShowTimeStamp As Boolean

    <Category("OPC Systems"), Description("Show Date and Time of value instead of value in Text property"), DefaultValue(False)> Public Property TextShowTimeStamp() As Boolean
        Get
            Return m_TextShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TextShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Custom DateTime format passed to TimeStamp.ToString. If the pattern throws, the exception is
    ''' swallowed and Text keeps its previous content.
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    <Category("OPC Systems"), Description("Format of Date and Time of value when TextShowTimeStamp is set to True"), DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> Public Property TextShowTimeStampFormat() As String
        Get
            Return m_TextShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TextShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Snapshot of the latest update for ValueOPCSystems_Tag. WriteValue reads the type category to
    ''' choose the write type; the LostFocus handler reads the raw object and the quality flag to
    ''' restore Value. Only the Value section of SetFinalValues changes these fields, and a bad
    ''' update leaves the type category as it was.
    ''' </summary>
    Private m_LastValueDataType As UpdateDataTypes = UpdateDataTypes.NotSet
    Private m_LastValueValue As Object
    Private m_LastValueQuality As Boolean

    ''' <summary>
    ''' First and highest-priority background tag. Its True color, plus the shared False and
    ''' bad-quality colors below, are the colors the priority walk in SetFinalValues chooses
    ''' between.
    ''' </summary>
    Private m_BackColorTagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for BackColor Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property BackColorOPCSystems_Tag() As String
        Get
            Return m_BackColorTagPath
        End Get
        Set(ByVal Value As String)
            ' Changing this path at runtime paints the bad-quality color and marks only this slot
            ' bad until its first good update. The other four slots keep their states.
            If Not Value = m_BackColorTagPath Then
                If Not IsDesignerHosted() Then
                    BackColor = CType(m_BackColorBadQualityColor, Color)
                    m_BackgroundTagV01Quality = False
                End If
            End If
            m_BackColorTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Colors are held as Object containing a boxed Color and unboxed with CType in each getter.
    ''' This one is used when the first-priority tag is good and nonzero.
    ''' </summary>
    Private m_BackColorTrue As Object = Color.Lime

    ''' <summary>
    ''' The designer calls ShouldSerialize followed by the property name to decide whether to write
    ''' a property into generated code. Returning False while the stored color still equals Lime
    ''' keeps unchanged colors out of the serialized form. The property itself has no DefaultValue
    ''' attribute.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsTrue() As Boolean
        Return Not m_BackColorTrue.Equals(Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorOPCSystems_Tag value is True")> Public Property BackColorOPCSystemsTrue() As Color
        Get
            Return CType(m_BackColorTrue, Color)
        End Get
        Set(ByVal Value As Color)
            m_BackColorTrue = Value
            StartRuntime()
        End Set
    End Property


    ''' <summary>
    ''' Shared "all clear" color. It is used when every configured background slot is good and zero,
    ''' not only when the first slot is.
    ''' </summary>
    Private m_BackColorFalse As Object = Color.Red

    ''' <summary>
    ''' Equals on the boxed Color compares Color values, so a color that matches Red in value but
    ''' was built another way, such as from ARGB values, may still count as changed.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsFalse() As Boolean
        Return Not m_BackColorFalse.Equals(Color.Red)
    End Function

    <Category("OPC Systems"), Description("BackColor when BackColorOPCSystems_Tag value is False")> Public Property BackColorOPCSystemsFalse() As Color
        Get
            Return CType(m_BackColorFalse, Color)
        End Get
        Set(ByVal Value As Color)
            m_BackColorFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Shared by all five background slots: any configured slot reached in the priority walk with
    ''' bad quality produces this color. Every background path setter also applies it when its path
    ''' changes.
    ''' </summary>
    Private m_BackColorBadQualityColor As Object = Color.Yellow

    ''' <summary>
    ''' Keeps the Yellow default out of designer-generated code, following the same ShouldSerialize
    ''' convention as the other colors.
    ''' </summary>
    Public Function ShouldSerializeBackColorOPCSystemsBadQualityColor() As Boolean
        Return Not m_BackColorBadQualityColor.Equals(Color.Yellow)
    End Function

    <Category("OPC Systems"), Description("BackColor when BackColorOPCSystems_Tag Quality is Bad")> Public Property BackColorOPCSystemsBadQualityColor() As Color
        Get
            Return CType(m_BackColorBadQualityColor, Color)
        End Get
        Set(ByVal Value As Color)
            m_BackColorBadQualityColor = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Second priority. Its True color is used only when the first slot is unconfigured, or is good
    ''' and zero.
    ''' </summary>
    Private m_BackColorV02TagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for BackColor Property 2nd Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property BackColorV02OPCSystems_Tag() As String
        Get
            Return m_BackColorV02TagPath
        End Get
        Set(ByVal Value As String)
            ' Changing the second path paints the shared bad-quality color and marks slot two bad
            ' until its first good update.
            If Not Value = m_BackColorV02TagPath Then
                If Not IsDesignerHosted() Then
                    BackColor = CType(m_BackColorBadQualityColor, Color)
                    m_BackgroundTagV02Quality = False
                End If
            End If
            m_BackColorV02TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Slot two has only a True color. Its False and bad-quality outcomes use the shared colors of
    ''' the first slot.
    ''' </summary>
    Private m_BackColorV02True As Object = Color.Lime

    Public Function ShouldSerializeBackColorV02OPCSystemsTrue() As Boolean
        Return Not m_BackColorV02True.Equals(Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorV02OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property BackColorV02OPCSystemsTrue() As Color
        Get
            Return CType(m_BackColorV02True, Color)
        End Get
        Set(ByVal Value As Color)
            m_BackColorV02True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Third priority. It is reached only when slots one and two are each unconfigured, or good and
    ''' zero.
    ''' </summary>
    Private m_BackColorV03TagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for BackColor Property 3rd Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property BackColorV03OPCSystems_Tag() As String
        Get
            Return m_BackColorV03TagPath
        End Get
        Set(ByVal Value As String)
            ' Same reset as the other background paths, applied to slot three's quality flag.
            If Not Value = m_BackColorV03TagPath Then
                If Not IsDesignerHosted() Then
                    BackColor = CType(m_BackColorBadQualityColor, Color)
                    m_BackgroundTagV03Quality = False
                End If
            End If
            m_BackColorV03TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Color for slot three when it is good and nonzero and no higher slot has stopped the walk.
    ''' </summary>
    Private m_BackColorV03True As Object = Color.Lime

    Public Function ShouldSerializeBackColorV03OPCSystemsTrue() As Boolean
        Return Not m_BackColorV03True.Equals(Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorV03OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property BackColorV03OPCSystemsTrue() As Color
        Get
            Return CType(m_BackColorV03True, Color)
        End Get
        Set(ByVal Value As Color)
            m_BackColorV03True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Fourth priority. Its color can only appear after the first three slots have each been
    ''' skipped or found good and zero.
    ''' </summary>
    Private m_BackColorV04TagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for BackColor Property 4th Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property BackColorV04OPCSystems_Tag() As String
        Get
            Return m_BackColorV04TagPath
        End Get
        Set(ByVal Value As String)
            ' Resets the color and slot four's quality flag on an actual path change at runtime.
            If Not Value = m_BackColorV04TagPath Then
                If Not IsDesignerHosted() Then
                    BackColor = CType(m_BackColorBadQualityColor, Color)
                    m_BackgroundTagV04Quality = False
                End If
            End If
            m_BackColorV04TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Slot four's True color, Lime by default like the other True colors. Because every True color
    ''' shares that default, the slots look alike until they are configured.
    ''' </summary>
    Private m_BackColorV04True As Object = Color.Lime

    Public Function ShouldSerializeBackColorV04OPCSystemsTrue() As Boolean
        Return Not m_BackColorV04True.Equals(Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorV04OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property BackColorV04OPCSystemsTrue() As Color
        Get
            Return CType(m_BackColorV04True, Color)
        End Get
        Set(ByVal Value As Color)
            m_BackColorV04True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Lowest priority. Its state matters only when every higher configured slot is good and zero.
    ''' </summary>
    Private m_BackColorV05TagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for BackColor Property 5th Priority"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property BackColorV05OPCSystems_Tag() As String
        Get
            Return m_BackColorV05TagPath
        End Get
        Set(ByVal Value As String)
            ' Resets the color and slot five's quality flag on an actual path change at runtime.
            If Not Value = m_BackColorV05TagPath Then
                If Not IsDesignerHosted() Then
                    BackColor = CType(m_BackColorBadQualityColor, Color)
                    m_BackgroundTagV05Quality = False
                End If
            End If
            m_BackColorV05TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Slot five's True color, the last candidate before the shared False color.
    ''' </summary>
    Private m_BackColorV05True As Object = Color.Lime

    Public Function ShouldSerializeBackColorV05OPCSystemsTrue() As Boolean
        Return Not m_BackColorV05True.Equals(Color.Lime)
    End Function
    <Category("OPC Systems"), Description("BackColor when BackColorV05OPCSystems_Tag value is True and Higher Priority Tags are False")> Public Property BackColorV05OPCSystemsTrue() As Color
        Get
            Return CType(m_BackColorV05True, Color)
        End Get
        Set(ByVal Value As Color)
            m_BackColorV05True = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Last known state of each background slot, kept between updates because each update carries
    ''' one path while the color decision needs all five. Value holds the nonzero test of the latest
    ''' good update. Quality starts False and becomes False again after a bad update, a failed
    ''' classification or a change of the slot's path.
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
    ''' Tag that drives Enabled. Nonzero or non-empty values give EnabledOPCSystemsOnTrue and zero
    ''' or empty values give its inverse; bad quality gives EnabledOPCSystemsBadQualityEnabled.
    ''' </summary>
    Private m_EnabledTagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Enabled Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            If Not Value = m_EnabledTagPath Then
                If Not IsDesignerHosted() Then
                    ' On a runtime path change, Enabled takes the bad-quality setting right away,
                    ' until the new tag reports.
                    Enabled = m_EnabledBadQualityEnabled

                End If
            End If
            m_EnabledTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Enabled state used on bad quality. With the default True, the track bar stays usable while
    ''' the tag is unavailable.
    ''' </summary>
    Private m_EnabledBadQualityEnabled As Boolean = True

    <Category("OPC Systems"), Description("Enabled when EnabledOPCSystems_Tag Quality is Bad"), DefaultValue(True)> Public Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get
            Return m_EnabledBadQualityEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledBadQualityEnabled = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Polarity switch. With False, a value of 0 enables the control and any nonzero value disables
    ''' it.
    ''' </summary>
    Private m_EnabledOnTrue As Boolean = True

    <Category("OPC Systems"), Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable TrackBar when EnabledOPCSystems_Tag is False."), DefaultValue(True)> Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledOnTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Tag that positions the control horizontally, using Left = Int(Gain * Value) + Offset.
    ''' </summary>
    Private m_Location_X_TagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Location.X Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            If Not Value = m_Location_X_TagPath Then
                If Not IsDesignerHosted() Then
                    ' A changed path moves the control to the bad-quality X position at once at
                    ' runtime.
                    Left = m_Location_X_BadQualityPosition
                End If
            End If
            m_Location_X_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Left used on bad quality or when the position arithmetic throws.
    ''' </summary>
    Private m_Location_X_BadQualityPosition As Integer = 0

    <Category("OPC Systems"), Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad"), DefaultValue(0)> Public Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_X_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            m_Location_X_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Scales the value before flooring. With Gain 2.5, value 7 and Offset 10: Int(17.5) = 17, then
    ''' 17 + 10 gives Left = 27.
    ''' </summary>
    Private m_Location_X_Gain As Double = 1

    <Category("OPC Systems"), Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), DefaultValue(1.0)> Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Added after flooring, so it shifts the result by whole pixels. Only the Gain term is
    ''' affected by the rounding.
    ''' </summary>
    Private m_Location_X_Offset As Integer = 0

    <Category("OPC Systems"), Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), DefaultValue(0)> Public Property Location_X_OPCSystemsOffset() As Integer
        Get
            Return m_Location_X_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Location_X_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Tag that positions the control vertically, using the same gain, floor and offset formula
    ''' assigned to Top.
    ''' </summary>
    Private m_Location_Y_TagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Location.Y Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            If Not Value = m_Location_Y_TagPath Then
                If Not IsDesignerHosted() Then
                    ' A changed path moves the control to the bad-quality Y position at once at
                    ' runtime.
                    Top = m_Location_Y_BadQualityPosition
                End If
            End If
            m_Location_Y_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Top used on bad quality or when conversion fails.
    ''' </summary>
    Private m_Location_Y_BadQualityPosition As Integer = 0

    <Category("OPC Systems"), Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad"), DefaultValue(0)> Public Property Location_Y_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_Y_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            m_Location_Y_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Int floors toward negative infinity, so a negative gain rounds down, not toward zero. With
    ''' Gain -1 and value 2.5, Int(-2.5) = -3.
    ''' </summary>
    Private m_Location_Y_Gain As Double = 1

    <Category("OPC Systems"), Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), DefaultValue(1.0)> Public Property Location_Y_OPCSystemsGain() As Double
        Get
            Return m_Location_Y_Gain
        End Get
        Set(ByVal Value As Double)
            m_Location_Y_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Whole-pixel offset added to the floored, scaled Y value.
    ''' </summary>
    Private m_Location_Y_Offset As Integer = 0

    <Category("OPC Systems"), Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), DefaultValue(0)> Public Property Location_Y_OPCSystemsOffset() As Integer
        Get
            Return m_Location_Y_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Location_Y_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Tag that drives Width, using Width = Int(Gain * Value) + Offset.
    ''' </summary>
    Private m_Size_Width_TagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Size Width Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            If Not Value = m_Size_Width_TagPath Then
                If Not IsDesignerHosted() Then
                    ' On a runtime path change, the width jumps to the bad-quality width until the
                    ' tag reports.
                    Width = m_Size_Width_BadQualityWidth
                End If
            End If
            m_Size_Width_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Width used on bad quality or a failed conversion.
    ''' </summary>
    Private m_Size_Width_BadQualityWidth As Integer = 100

    <Category("OPC Systems"), Description("Width when Size_Width_OPCSystems_Tag Quality is Bad"), DefaultValue(100)> Public Property Size_Width_OPCSystemsBadQualityWidth() As Integer
        Get
            Return m_Size_Width_BadQualityWidth
        End Get
        Set(ByVal Value As Integer)
            m_Size_Width_BadQualityWidth = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Width scaling. With Gain 0.5 and value 301: Int(150.5) = 150, plus Offset 0 gives Width =
    ''' 150.
    ''' </summary>
    Private m_Size_Width_Gain As Double = 1

    <Category("OPC Systems"), Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), DefaultValue(1.0)> Public Property Size_Width_OPCSystemsGain() As Double
        Get
            Return m_Size_Width_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Width_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Whole-pixel offset added to the floored, scaled width.
    ''' </summary>
    Private m_Size_Width_Offset As Integer = 0

    <Category("OPC Systems"), Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), DefaultValue(0)> Public Property Size_Width_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Width_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Size_Width_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Tag that drives Height through the same gain, floor and offset formula.
    ''' </summary>
    Private m_Size_Height_TagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Size Height Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property Size_Height_OPCSystems_Tag() As String
        Get
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal Value As String)
            If Not Value = m_Size_Height_TagPath Then
                If Not IsDesignerHosted() Then
                    ' On a runtime path change, the height resets to the bad-quality height until
                    ' the tag reports.
                    Height = m_Size_Height_BadQualityHeight
                End If
            End If
            m_Size_Height_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Height used on bad quality or a failed conversion.
    ''' </summary>
    Private m_Size_Height_BadQualityHeight As Integer = 16

    <Category("OPC Systems"), Description("Height when Size_Height_OPCSystems_Tag Quality is Bad"), DefaultValue(16)> Public Property Size_Height_OPCSystemsBadQualityHeight() As Integer
        Get
            Return m_Size_Height_BadQualityHeight
        End Get
        Set(ByVal Value As Integer)
            m_Size_Height_BadQualityHeight = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Height scaling, applied before the floor.
    ''' </summary>
    Private m_Size_Height_Gain As Double = 1

    <Category("OPC Systems"), Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), DefaultValue(1.0)> Public Property Size_Height_OPCSystemsGain() As Double
        Get
            Return m_Size_Height_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Height_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Whole-pixel offset added to the floored, scaled height.
    ''' </summary>
    Private m_Size_Height_Offset As Integer = 0

    <Category("OPC Systems"), Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), DefaultValue(0)> Public Property Size_Height_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Height_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Size_Height_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Tag whose formatted value, or timestamp, is stored as a string in the control's Tag
    ''' property.
    ''' </summary>
    Private m_TagTagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Tag Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property TagOPCSystems_Tag() As String
        Get
            Return m_TagTagPath
        End Get
        Set(ByVal Value As String)
            If Not Value = m_TagTagPath Then
                If Not IsDesignerHosted() Then
                    ' Tag receives the bad-quality string on a runtime path change, so earlier
                    ' content is replaced.
                    Tag = m_TagBadQualityText
                End If
            End If
            m_TagTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' String stored in Tag on bad quality or when formatting throws.
    ''' </summary>
    Private m_TagBadQualityText As String = "?????"

    <Category("OPC Systems"), Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality"), DefaultValue("?????")> Public Property TagOPCSystemsBadQualityText() As String
        Get
            Return m_TagBadQualityText
        End Get
        Set(ByVal Value As String)
            m_TagBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Numeric format for Double and Single values placed in Tag. It works like the Text format but
    ''' is set separately.
    ''' </summary>
    Private m_TagFormatFloat As String = "0.000"

    <Category("OPC Systems"), Description("Format Tag to display when TagOPCSystems_Tag value is a Float number"), DefaultValue("0.000")> Public Property TagOPCSystemsFormatFloat() As String
        Get
            Return m_TagFormatFloat
        End Get
        Set(ByVal Value As String)
            m_TagFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Format applied to all eight integer categories when rendering into Tag.
    ''' </summary>
    Private m_TagFormatInteger As String = "0"

    <Category("OPC Systems"), Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number"), DefaultValue("0")> Public Property TagOPCSystemsFormatInteger() As String
        Get
            Return m_TagFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TagFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' String stored in Tag for a good Boolean True.
    ''' </summary>
    Private m_TagFormatBooleanTrue As String = "True"

    <Category("OPC Systems"), Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True"), DefaultValue("True")> Public Property TagOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TagFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' String stored in Tag for a good Boolean False.
    ''' </summary>
    Private m_TagFormatBooleanFalse As String = "False"

    <Category("OPC Systems"), Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False"), DefaultValue("False")> Public Property TagOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TagFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' When True, Tag receives the update's timestamp instead of the value, regardless of quality.
    ''' </summary>
    Private m_TagShowTimeStamp As Boolean

    <Category("OPC Systems"), Description("Show Date and Time of value instead of value in Tag property"), DefaultValue(False)> Public Property TagShowTimeStamp() As Boolean
        Get
            Return m_TagShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TagShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Custom DateTime format for Tag. If the pattern throws, the exception is swallowed and Tag
    ''' keeps its previous content.
    ''' </summary>
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    <Category("OPC Systems"), Description("Format of Date and Time of value when TagShowTimeStamp is set to True"), DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> Public Property TagShowTimeStampFormat() As String
        Get
            Return m_TagShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TagShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Tag that drives Visible, with the same nonzero and polarity rules as Enabled.
    ''' </summary>
    Private m_VisibleTagPath As String = ""

    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Visible Property"), Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> Public Property VisibleOPCSystems_Tag() As String
        Get
            Return m_VisibleTagPath
        End Get
        Set(ByVal Value As String)
            If Not Value = m_VisibleTagPath Then
                If Not IsDesignerHosted() Then
                    ' On a runtime path change, visibility takes the bad-quality setting at once.
                    Visible = m_VisibleBadQualityVisible
                End If
            End If
            m_VisibleTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Visibility used on bad quality or when the update cannot be evaluated.
    ''' </summary>
    Private m_VisibleBadQualityVisible As Boolean = True

    <Category("OPC Systems"), Description("Visible when VisibleOPCSystems_Tag Quality is Bad"), DefaultValue(True)> Public Property VisibleOPCSystemsBadQualityVisible() As Boolean
        Get
            Return m_VisibleBadQualityVisible
        End Get
        Set(ByVal Value As Boolean)
            m_VisibleBadQualityVisible = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Polarity switch. With False, the control is shown when the tag is 0 or empty and hidden
    ''' otherwise.
    ''' </summary>
    Private m_VisibleOnTrue As Boolean = True

    <Category("OPC Systems"), Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show TrackBar when VisibleOPCSystems_Tag is False."), DefaultValue(True)> Public Property VisibleOPCSystemsOnTrue() As Boolean
        Get
            Return m_VisibleOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_VisibleOnTrue = Value
            StartRuntime()
        End Set
    End Property


#End Region


#Region " CONTROL SUBS AND FUNCTIONS"

    ''' <summary>
    ''' Runs once from the constructor. The empty check keeps an existing identity if Init is ever
    ''' reached again. Opening the write gate here allows writes from the start; a later path change
    ''' closes it again until that tag reports.
    ''' </summary>
    Private Sub Init()
        If m_InstanceGUID = "" Then
            CreateNewGUID()
        End If
        m_EnableSetValue = True
        StartRuntime()
    End Sub

    ''' <summary>
    ''' Returns without doing anything in the designer, and before the GUID exists. Otherwise it
    ''' re-sends the full, current list of non-empty paths on every call.
    ''' </summary>
    Private Sub StartRuntime()
        If IsDesignerHosted() Then Exit Sub
        If m_InstanceGUID = "" Then Exit Sub
        Dim ListOfTags() As String
        ListOfTags = ListOfTagPaths()
        ' Registration happens only when at least one path is configured. Clearing every path
        ' sends nothing further and leaves m_InRuntime unchanged.
        If (ListOfTags.GetLength(0) > 0) Then
            AddControlGUID(ListOfTags, m_InstanceGUID, ControlUpdateDelegate)
            m_InRuntime = True
        End If
    End Sub

    ''' <summary>
    ''' Thin wrapper so every setter and StartRuntime share the cached result of IsInDesignMode.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function

    ''' <summary>
    ''' Cache for IsInDesignMode. The flag records whether a successful check has been made; the
    ''' second field holds its answer.
    ''' </summary>
    Dim m_DesignModeHasBeenChecked As Boolean = False
    Dim m_InDesignMode As Boolean = False

    ''' <summary>
    ''' LicenseManager.UsageMode is Designtime while a designer is creating the component. The first
    ''' successful call fixes the answer for the rest of the instance's life, so later calls only
    ''' read the cache.
    ''' </summary>
    Friend Function IsInDesignMode() As Boolean
        ' Cache the result once it has been determined
        If m_DesignModeHasBeenChecked = True Then
            Return m_InDesignMode
        Else
            Try
                ' Determine whether we are in runtime or design time 
                If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then
                    m_InDesignMode = True
                Else
                    m_InDesignMode = False
                End If
            Catch ex As Exception
                ' When the check throws, the method reports design mode without caching, so the
                ' next call tries again. Reporting design mode on failure stops StartRuntime and
                ' the setters' runtime resets from running.
                Return True
            End Try
            m_DesignModeHasBeenChecked = True
            Return m_InDesignMode
        End If
    End Function

    ''' <summary>
    ''' Fills 16 bytes from the cryptographic random number generator and builds a Guid from them
    ''' only to obtain its standard hyphenated text form. The bytes are used unchanged, so every hex
    ''' digit in the string is random.
    ''' </summary>
    Private Sub CreateNewGUID()
        Dim objGuid As Guid
        Dim ObjCrypto As RNGCryptoServiceProvider
        Dim Bytes(15) As Byte
        ObjCrypto = New RNGCryptoServiceProvider
        ObjCrypto.GetBytes(Bytes)
        ObjCrypto.Dispose()
        objGuid = New Guid(Bytes)
        m_InstanceGUID = objGuid.ToString
    End Sub

    ''' <summary>
    ''' This is the method that ControlUpdateDelegate wraps, so it is the callback StartRuntime
    ''' gives to AddControlGUID. It ignores values until m_InRuntime is set, then forwards the value
    ''' to SetValues.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As System.DateTime)
        If Not m_InRuntime Then Exit Sub
        SetValues(FullTagPath, Value, Quality, TimeStamp)
    End Sub

    ''' <summary>
    ''' Its signature matches SetFinalValues so that a SetValuesCallback can be passed to Invoke
    ''' with the four arguments packed into an Object array.
    ''' </summary>
    Public Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As System.DateTime)

    ''' <summary>
    ''' Control.Invoke runs SetFinalValues synchronously on the thread that owns the control's
    ''' handle, so all property assignments happen there. Invoke throws when no handle exists yet or
    ''' the control is disposed, and it rethrows exceptions that escape SetFinalValues. In every
    ''' such case the path is passed to AddRefreshTag.
    ''' </summary>
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As System.DateTime)
        Try
            Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
        Catch xc As Exception
            AddRefreshTag(FullTagPath)
        End Try
    End Sub

    ''' <summary>
    ''' Both delegates are created once per instance, so each Invoke and each registration reuses
    ''' the same objects.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)
    Private ControlUpdateDelegate As New DelegateControlUpdateValues(AddressOf UpdateValues)

    ''' <summary>
    ''' Runs on the control's thread. It first reduces Value to one typed local and a category, then
    ''' runs each property section whose path equals FullTagPath, in a fixed order. One path bound
    ''' to several properties therefore updates all of them in a single call.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        ' This starts at the enum's zero member, DoubleFloat. It is only read when Quality stays
        ' True, and in that case one of the branches below has set it.
        Dim LocalValueDataType As UpdateDataTypes
        Dim LocalValueValueLogicalDiscrete As Boolean
        Dim LocalValueValueByteInteger As Byte
        Dim LocalValueValueDoubleFloat As Double
        Dim LocalValueValueShortInteger As Short
        Dim LocalValueValueIntegerNumber As Integer
        Dim LocalValueValueLongInteger As Long
        Dim LocalValueValueSByteInteger As SByte
        Dim LocalValueValueSingleFloat As Single
        Dim LocalValueValueTextString As String
        Dim LocalValueValueUShortInteger As UShort
        Dim LocalValueValueUIntegerNumber As UInteger
        Dim LocalValueValueULongInteger As ULong

        ' From here on, Quality means "good and of a recognised type": a Nothing value or an
        ' unlisted type demotes it to False, so every section below takes its bad-quality path.
        If Quality Then
            If Value Is Nothing Then
                Quality = False
            ElseIf Value.GetType Is GetType(Double) Then
                LocalValueDataType = UpdateDataTypes.DoubleFloat
                ' Assigning Object to a typed local compiles because Option Strict is off. Since
                ' the type was just checked, the conversion amounts to an unbox.
                LocalValueValueDoubleFloat = Value
            ElseIf Value.GetType Is GetType(Integer) Then
                LocalValueDataType = UpdateDataTypes.IntegerNumber
                LocalValueValueIntegerNumber = Value
            ElseIf Value.GetType Is GetType(Boolean) Then
                LocalValueDataType = UpdateDataTypes.LogicalDiscrete
                LocalValueValueLogicalDiscrete = Value
            ElseIf Value.GetType Is GetType(String) Then
                LocalValueDataType = UpdateDataTypes.TextString
                LocalValueValueTextString = Value
            ElseIf Value.GetType Is GetType(Long) Then
                LocalValueDataType = UpdateDataTypes.LongInteger
                LocalValueValueLongInteger = Value
            ElseIf Value.GetType Is GetType(ULong) Then
                LocalValueDataType = UpdateDataTypes.ULongInteger
                LocalValueValueULongInteger = Value
            ElseIf Value.GetType Is GetType(UInteger) Then
                LocalValueDataType = UpdateDataTypes.UIntegerNumber
                LocalValueValueUIntegerNumber = Value
            ElseIf Value.GetType Is GetType(Short) Then
                LocalValueDataType = UpdateDataTypes.ShortInteger
                LocalValueValueShortInteger = Value
            ElseIf Value.GetType Is GetType(UShort) Then
                LocalValueDataType = UpdateDataTypes.UShortInteger
                LocalValueValueUShortInteger = Value
            ElseIf Value.GetType Is GetType(SByte) Then
                LocalValueDataType = UpdateDataTypes.SByteInteger
                LocalValueValueSByteInteger = Value
            ElseIf Value.GetType Is GetType(Byte) Then
                LocalValueDataType = UpdateDataTypes.ByteInteger
                LocalValueValueByteInteger = Value
            ElseIf Value.GetType Is GetType(Single) Then
                LocalValueDataType = UpdateDataTypes.SingleFloat
                LocalValueValueSingleFloat = Value
            Else
                ' An unrecognised type is handled the same as bad quality, so bound properties
                ' show their fallbacks rather than a partial conversion.
                Quality = False
            End If
        End If

        'Value
        If m_ValueTagPath = FullTagPath Then
            ' The gate closes before Me.Value is touched, so the ValueChanged that follows finds
            ' WriteValue shut and the incoming value is not written back. The gate reopens at the
            ' end of this section.
            m_EnableSetValue = False
            If Quality Then
                'Good Quality
                Try
                    ' The value and quality are recorded before the focus test, so a reading held
                    ' back during focus is still available to the LostFocus handler.
                    m_LastValueValue = Value
                    m_LastValueQuality = True
                    Dim ValueValue As Integer
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            m_LastValueDataType = UpdateDataTypes.DoubleFloat
                            ' Implicit Double-to-Integer conversion in VB rounds to nearest with
                            ' ties to even: 2.5 becomes 2 and 3.5 becomes 4. A value beyond
                            ' Integer range throws OverflowException and ends in the Catch.
                            ValueValue = LocalValueValueDoubleFloat
                            ' The value is applied unless both focus-hold is on and the control is
                            ' focused. With the defaults, a focused slider keeps the operator's
                            ' position.
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            m_LastValueDataType = UpdateDataTypes.IntegerNumber
                            ValueValue = LocalValueValueIntegerNumber
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            m_LastValueDataType = UpdateDataTypes.LogicalDiscrete
                            ' Booleans map to 1 and 0, so a Boolean tag suits a 0..1 range.
                            If LocalValueValueLogicalDiscrete Then
                                ValueValue = 1
                            Else
                                ValueValue = 0
                            End If
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                        Case UpdateDataTypes.TextString
                            m_LastValueDataType = UpdateDataTypes.TextString
                            ' IsNumeric accepts any numeric text, but Convert.ToInt32 parses only
                            ' whole-number text. So "42" gives 42 while "4.5" throws and lands in
                            ' the Catch. Non-numeric, non-empty text such as "ON" gives 1, and
                            ' empty text gives 0.
                            If IsNumeric(LocalValueValueTextString) = True Then
                                ValueValue = Convert.ToInt32(LocalValueValueTextString)
                            ElseIf Not LocalValueValueTextString = "" Then
                                ValueValue = 1
                            Else
                                ValueValue = 0
                            End If
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                        Case UpdateDataTypes.LongInteger
                            m_LastValueDataType = UpdateDataTypes.LongInteger
                            ' Narrowing Long to Integer throws OverflowException above 2147483647
                            ' or below -2147483648, which sends the update to the fallback.
                            ValueValue = CType(LocalValueValueLongInteger, Integer)
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            m_LastValueDataType = UpdateDataTypes.ULongInteger
                            ' A ULong above 2147483647 cannot become an Integer and throws, ending
                            ' in the Catch.
                            ValueValue = CType(LocalValueValueULongInteger, Integer)
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            m_LastValueDataType = UpdateDataTypes.UIntegerNumber
                            ' Likewise, a UInteger above 2147483647 overflows and falls to the
                            ' Catch.
                            ValueValue = CType(LocalValueValueUIntegerNumber, Integer)
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            m_LastValueDataType = UpdateDataTypes.ShortInteger
                            ' Short, UShort, SByte and Byte always fit in Integer, so these
                            ' conversions cannot overflow. A failure can still come from the range
                            ' check when Value is assigned.
                            ValueValue = CType(LocalValueValueShortInteger, Integer)
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            m_LastValueDataType = UpdateDataTypes.UShortInteger
                            ' Range 0..65535, always representable as Integer.
                            ValueValue = CType(LocalValueValueUShortInteger, Integer)
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            m_LastValueDataType = UpdateDataTypes.SByteInteger
                            ' Negative SByte values carry over unchanged, for example -5 stays -5.
                            ValueValue = CType(LocalValueValueSByteInteger, Integer)
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            m_LastValueDataType = UpdateDataTypes.ByteInteger
                            ' Range 0..255, always representable as Integer.
                            ValueValue = CType(LocalValueValueByteInteger, Integer)
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            m_LastValueDataType = UpdateDataTypes.SingleFloat
                            ' Single converts with the same round-half-to-even rule as Double: 7.5
                            ' becomes 8 and 6.5 becomes 6.
                            ValueValue = CType(LocalValueValueSingleFloat, Integer)
                            If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                                Me.Value = ValueValue
                            End If
                    End Select
                Catch ecc As Exception
                    ' An overflow, unparsable text, or a value outside Minimum..Maximum that the
                    ' track bar's Value setter rejects all end here. The fallback still obeys the
                    ' focus rule.
                    If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                        Me.Value = m_ValueBadQualityValue
                    End If
                End Try
            Else
                'Bad Quality
                m_LastValueValue = Value
                ' The type category is not touched on bad quality, so WriteValue keeps writing the
                ' type from the last good update.
                m_LastValueQuality = False
                ' Bad quality is held back by focus in the same way as good values. Because
                ' m_LastValueQuality is now False, the later LostFocus applies the fallback.
                If (Not m_ValueDisableUpdateWithFocus) Or (Not m_HasFocus) Then
                    Me.Value = m_ValueBadQualityValue
                End If
            End If
            ' Reopened only after every assignment in this section, so ValueChanged events raised
            ' while it was closed never reach the tag.
            m_EnableSetValue = True
        End If

        'Maximum
        If m_MaximumTagPath = FullTagPath Then
            ' Unlike Value, Maximum ignores focus, is not recorded for later, and does not close
            ' the write gate.
            If Quality Then
                'Good Quality
                Try
                    Dim IntValue As Integer
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Round-half-to-even applies here too: 99.5 becomes 100 and 100.5 also
                            ' becomes 100.
                            IntValue = CType(LocalValueValueDoubleFloat, Integer)
                            Maximum = IntValue
                        Case UpdateDataTypes.IntegerNumber
                            IntValue = LocalValueValueIntegerNumber
                            Maximum = IntValue
                        Case UpdateDataTypes.LogicalDiscrete
                            If LocalValueValueLogicalDiscrete Then
                                IntValue = 1
                            Else
                                IntValue = 0
                            End If
                            ' A Boolean tag yields a Maximum of 0 or 1.
                            Maximum = IntValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(LocalValueValueTextString) = True Then
                                ' As in the Value section, only whole-number text parses. Decimal
                                ' text throws and restores the fallback Maximum.
                                IntValue = Convert.ToInt32(LocalValueValueTextString)
                            ElseIf Not LocalValueValueTextString = "" Then
                                IntValue = 1
                            Else
                                IntValue = 0
                            End If
                            Maximum = IntValue
                        Case UpdateDataTypes.LongInteger
                            IntValue = CType(LocalValueValueLongInteger, Integer)
                            Maximum = IntValue
                        Case UpdateDataTypes.ULongInteger
                            ' An unsigned value too large for Integer throws, and Maximum falls
                            ' back to MaximumOPCSystemsBadQualityValue.
                            IntValue = CType(LocalValueValueULongInteger, Integer)
                            Maximum = IntValue
                        Case UpdateDataTypes.UIntegerNumber
                            IntValue = CType(LocalValueValueUIntegerNumber, Integer)
                            Maximum = IntValue
                        Case UpdateDataTypes.ShortInteger
                            IntValue = CType(LocalValueValueShortInteger, Integer)
                            Maximum = IntValue
                        Case UpdateDataTypes.UShortInteger
                            IntValue = CType(LocalValueValueUShortInteger, Integer)
                            Maximum = IntValue
                        Case UpdateDataTypes.SByteInteger
                            IntValue = CType(LocalValueValueSByteInteger, Integer)
                            Maximum = IntValue
                        Case UpdateDataTypes.ByteInteger
                            IntValue = CType(LocalValueValueByteInteger, Integer)
                            Maximum = IntValue
                        Case UpdateDataTypes.SingleFloat
                            IntValue = CType(LocalValueValueSingleFloat, Integer)
                            ' Single values are rounded the same way as Double before being
                            ' assigned to Maximum.
                            Maximum = IntValue
                    End Select
                Catch ecc As Exception
                    ' Any conversion exception or rejected assignment sets the configured fallback
                    ' Maximum.
                    Maximum = m_MaximumBadQualityValue
                End Try
            Else
                'Bad Quality
                Maximum = m_MaximumBadQualityValue
            End If
        End If

        'Minimum
        If m_MinimumTagPath = FullTagPath Then
            ' Minimum follows the Maximum rules: no focus rule, no recording for later, and the
            ' same Integer conversions.
            If Quality Then
                'Good Quality
                Try
                    Dim IntValue As Integer
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            IntValue = CType(LocalValueValueDoubleFloat, Integer)
                            Minimum = IntValue
                        Case UpdateDataTypes.IntegerNumber
                            IntValue = LocalValueValueIntegerNumber
                            Minimum = IntValue
                        Case UpdateDataTypes.LogicalDiscrete
                            If LocalValueValueLogicalDiscrete Then
                                IntValue = 1
                            Else
                                IntValue = 0
                            End If
                            Minimum = IntValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(LocalValueValueTextString) = True Then
                                ' Whole-number text only; for example "-10" gives -10, while
                                ' "-10.5" throws and the fallback Minimum is applied.
                                IntValue = Convert.ToInt32(LocalValueValueTextString)
                            ElseIf Not LocalValueValueTextString = "" Then
                                IntValue = 1
                            Else
                                IntValue = 0
                            End If
                            Minimum = IntValue
                        Case UpdateDataTypes.LongInteger
                            IntValue = CType(LocalValueValueLongInteger, Integer)
                            Minimum = IntValue
                        Case UpdateDataTypes.ULongInteger
                            ' A ULong beyond Integer range throws and leads to the fallback
                            ' Minimum.
                            IntValue = CType(LocalValueValueULongInteger, Integer)
                            Minimum = IntValue
                        Case UpdateDataTypes.UIntegerNumber
                            IntValue = CType(LocalValueValueUIntegerNumber, Integer)
                            Minimum = IntValue
                        Case UpdateDataTypes.ShortInteger
                            IntValue = CType(LocalValueValueShortInteger, Integer)
                            Minimum = IntValue
                        Case UpdateDataTypes.UShortInteger
                            IntValue = CType(LocalValueValueUShortInteger, Integer)
                            Minimum = IntValue
                        Case UpdateDataTypes.SByteInteger
                            IntValue = CType(LocalValueValueSByteInteger, Integer)
                            Minimum = IntValue
                        Case UpdateDataTypes.ByteInteger
                            IntValue = CType(LocalValueValueByteInteger, Integer)
                            Minimum = IntValue
                        Case UpdateDataTypes.SingleFloat
                            IntValue = CType(LocalValueValueSingleFloat, Integer)
                            ' Single is rounded half-to-even before being assigned to Minimum.
                            Minimum = IntValue
                    End Select
                Catch ecc As Exception
                    ' Any failure in the conversions above, or in the assignment, restores the
                    ' configured fallback Minimum.
                    Minimum = m_MinimumBadQualityValue
                End Try
            Else
                'Bad Quality
                Minimum = m_MinimumBadQualityValue
            End If
        End If

        'Text
        If m_TextTagPath = FullTagPath Then
            ' Timestamp mode shows the update's time whatever its quality or type. A formatting
            ' failure is swallowed and the previous Text stays.
            If m_TextShowTimeStamp = True Then
                Try
                    Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ecc As Exception
                End Try
            Else
                If Quality Then
                    'Good Quality
                    Try
                        Select Case LocalValueDataType
                            Case UpdateDataTypes.DoubleFloat
                                ' Double uses the float format; with "0.000", 3.14159 becomes
                                ' "3.142".
                                Text = LocalValueValueDoubleFloat.ToString(m_TextFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                ' Integer uses the integer format; with "0", 1234 becomes "1234".
                                Text = LocalValueValueIntegerNumber.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.LogicalDiscrete
                                If LocalValueValueLogicalDiscrete Then
                                    ' Booleans show the configured words rather than a formatted
                                    ' number.
                                    Text = m_TextFormatBooleanTrue
                                Else
                                    Text = m_TextFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                ' The string is placed at {0}; the format must contain exactly the
                                ' placeholders String.Format can satisfy with one argument.
                                Text = String.Format(m_TextFormatString, LocalValueValueTextString)
                            Case UpdateDataTypes.LongInteger
                                Text = LocalValueValueLongInteger.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ULongInteger
                                ' Unsigned and wider integers use the same integer format as
                                ' Integer.
                                Text = LocalValueValueULongInteger.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Text = LocalValueValueUIntegerNumber.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Text = LocalValueValueShortInteger.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Text = LocalValueValueUShortInteger.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                Text = LocalValueValueSByteInteger.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                Text = LocalValueValueByteInteger.ToString(m_TextFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                ' Single uses the float format, like Double.
                                Text = LocalValueValueSingleFloat.ToString(m_TextFormatFloat)
                        End Select
                    Catch ecc As Exception
                        ' A bad format string or similar failure shows the bad-quality text rather
                        ' than leaving stale text.
                        Text = m_TextBadQualityText
                    End Try
                Else
                    'Bad Quality
                    Text = m_TextBadQualityText
                End If
            End If
        End If

        'Background
        Dim TestBackgroundFlag As Boolean = False
        ' The flag records that this update touched a background slot. Colors are recomputed only
        ' then, so unrelated updates leave BackColor alone.
        If m_BackColorTagPath = FullTagPath Then
            TestBackgroundFlag = True
            ' The slot is marked good before the nonzero test; the Catch marks it bad again if
            ' classification throws.
            If Quality Then
                'Good Quality
                m_BackgroundTagV01Quality = True
                Try
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Comparing a value type with Nothing compares it with its default, so
                            ' this is a nonzero test: 0.0 gives False and -0.5 gives True.
                            If (LocalValueValueDoubleFloat <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If (LocalValueValueIntegerNumber <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            ' For a Boolean the default is False, so this test yields the tag's
                            ' own value.
                            If (LocalValueValueLogicalDiscrete <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' VB's string <> treats Nothing as "", so only empty text counts as
                            ' False. Any other text, including "0" or "False", counts as True.
                            If (LocalValueValueTextString <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If (LocalValueValueLongInteger <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            ' Unsigned types follow the same default comparison; any value other
                            ' than 0 sets the slot True.
                            If (LocalValueValueULongInteger <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If (LocalValueValueUIntegerNumber <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If (LocalValueValueShortInteger <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If (LocalValueValueUShortInteger <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If (LocalValueValueSByteInteger <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If (LocalValueValueByteInteger <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            ' Single follows the same nonzero test: 0.0 is False and any other
                            ' value is True.
                            If (LocalValueValueSingleFloat <> Nothing) Then
                                m_BackgroundTagV01Value = True
                            Else
                                m_BackgroundTagV01Value = False
                            End If
                    End Select
                Catch ecc As Exception
                    ' A classification failure marks slot one bad, which later produces the
                    ' bad-quality color if the walk reaches it.
                    m_BackgroundTagV01Quality = False
                End Try
            Else
                'Bad Quality
                m_BackgroundTagV01Quality = False
            End If
        End If
        ' Each slot block runs independently. If the same path is bound to several slots, every
        ' matching block updates from this one update.
        If m_BackColorV02TagPath = FullTagPath Then
            TestBackgroundFlag = True
            If Quality Then
                'Good Quality
                m_BackgroundTagV02Quality = True
                Try
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            If (LocalValueValueDoubleFloat <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If (LocalValueValueIntegerNumber <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If (LocalValueValueLogicalDiscrete <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' Same string rule as slot one: only "" or Nothing counts as False.
                            If (LocalValueValueTextString <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If (LocalValueValueLongInteger <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If (LocalValueValueULongInteger <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If (LocalValueValueUIntegerNumber <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If (LocalValueValueShortInteger <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If (LocalValueValueUShortInteger <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If (LocalValueValueSByteInteger <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If (LocalValueValueByteInteger <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If (LocalValueValueSingleFloat <> Nothing) Then
                                m_BackgroundTagV02Value = True
                            Else
                                m_BackgroundTagV02Value = False
                            End If
                    End Select
                Catch ecc As Exception
                    ' A failure leaves slot two marked bad until a later good update.
                    m_BackgroundTagV02Quality = False
                End Try
            Else
                'Bad Quality
                m_BackgroundTagV02Quality = False
            End If
        End If
        ' Slot three is refreshed only when its own path matches the update.
        If m_BackColorV03TagPath = FullTagPath Then
            TestBackgroundFlag = True
            If Quality Then
                'Good Quality
                m_BackgroundTagV03Quality = True
                Try
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            If (LocalValueValueDoubleFloat <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If (LocalValueValueIntegerNumber <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If (LocalValueValueLogicalDiscrete <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' Empty text is False; any other text is True.
                            If (LocalValueValueTextString <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If (LocalValueValueLongInteger <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If (LocalValueValueULongInteger <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If (LocalValueValueUIntegerNumber <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If (LocalValueValueShortInteger <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If (LocalValueValueUShortInteger <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If (LocalValueValueSByteInteger <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If (LocalValueValueByteInteger <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If (LocalValueValueSingleFloat <> Nothing) Then
                                m_BackgroundTagV03Value = True
                            Else
                                m_BackgroundTagV03Value = False
                            End If
                    End Select
                Catch ecc As Exception
                    ' A failure leaves slot three marked bad.
                    m_BackgroundTagV03Quality = False
                End Try
            Else
                'Bad Quality
                m_BackgroundTagV03Quality = False
            End If
        End If
        ' Slot four is refreshed only when its own path matches the update.
        If m_BackColorV04TagPath = FullTagPath Then
            TestBackgroundFlag = True
            If Quality Then
                'Good Quality
                m_BackgroundTagV04Quality = True
                Try
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            If (LocalValueValueDoubleFloat <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If (LocalValueValueIntegerNumber <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If (LocalValueValueLogicalDiscrete <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' Empty text is False; any other text is True.
                            If (LocalValueValueTextString <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If (LocalValueValueLongInteger <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If (LocalValueValueULongInteger <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If (LocalValueValueUIntegerNumber <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If (LocalValueValueShortInteger <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If (LocalValueValueUShortInteger <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If (LocalValueValueSByteInteger <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If (LocalValueValueByteInteger <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If (LocalValueValueSingleFloat <> Nothing) Then
                                m_BackgroundTagV04Value = True
                            Else
                                m_BackgroundTagV04Value = False
                            End If
                    End Select
                Catch ecc As Exception
                    ' A failure leaves slot four marked bad.
                    m_BackgroundTagV04Quality = False
                End Try
            Else
                'Bad Quality
                m_BackgroundTagV04Quality = False
            End If
        End If
        ' Slot five is the last block and is refreshed only on a match.
        If m_BackColorV05TagPath = FullTagPath Then
            TestBackgroundFlag = True
            If Quality Then
                'Good Quality
                m_BackgroundTagV05Quality = True
                Try
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            If (LocalValueValueDoubleFloat <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If (LocalValueValueIntegerNumber <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If (LocalValueValueLogicalDiscrete <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.TextString
                            ' Empty text is False; any other text is True.
                            If (LocalValueValueTextString <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.LongInteger
                            If (LocalValueValueLongInteger <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If (LocalValueValueULongInteger <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If (LocalValueValueUIntegerNumber <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If (LocalValueValueShortInteger <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If (LocalValueValueUShortInteger <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If (LocalValueValueSByteInteger <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If (LocalValueValueByteInteger <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If (LocalValueValueSingleFloat <> Nothing) Then
                                m_BackgroundTagV05Value = True
                            Else
                                m_BackgroundTagV05Value = False
                            End If
                    End Select
                Catch ecc As Exception
                    ' A failure leaves slot five marked bad.
                    m_BackgroundTagV05Quality = False
                End Try
            Else
                'Bad Quality
                m_BackgroundTagV05Quality = False
            End If
        End If
        ' Walks the slots in priority order and stops at the first configured slot that is either
        ' bad or True. Slots with an empty path are skipped. Slots after the stopping one are
        ' never inspected, so a lower-priority bad tag cannot override a higher-priority True one.
        If TestBackgroundFlag Then
            Dim Tag01True As Boolean = False
            Dim Tag02True As Boolean = False
            Dim Tag03True As Boolean = False
            Dim Tag04True As Boolean = False
            Dim Tag05True As Boolean = False
            Dim BadQualityCheck As Boolean = False
            ' A configured slot that has never had a good update still has Quality False, so it
            ' stops the walk with the bad-quality color.
            If Not m_BackColorTagPath = "" Then
                If m_BackgroundTagV01Quality Then
                    If m_BackgroundTagV01Value Then
                        Tag01True = True
                    End If
                Else
                    BadQualityCheck = True
                End If
            End If
            ' Example: slot 1 good and 0, slot 2 unconfigured, slot 3 good and nonzero, slot 4
            ' bad. The walk stops at slot 3, its True color is used, and slot 4 is never reached.
            If Not BadQualityCheck And Not Tag01True Then
                If Not m_BackColorV02TagPath = "" Then
                    If m_BackgroundTagV02Quality Then
                        If m_BackgroundTagV02Value Then
                            Tag02True = True
                        End If
                    Else
                        BadQualityCheck = True
                    End If
                End If
                ' Slot three is reached only when slot two was skipped or was good and zero, and
                ' no earlier slot stopped the walk.
                If Not BadQualityCheck And Not Tag02True Then
                    If Not m_BackColorV03TagPath = "" Then
                        If m_BackgroundTagV03Quality Then
                            If m_BackgroundTagV03Value Then
                                Tag03True = True
                            End If
                        Else
                            BadQualityCheck = True
                        End If
                    End If
                    ' Slot four is reached only when every higher slot was skipped or was good and
                    ' zero.
                    If Not BadQualityCheck And Not Tag03True Then
                        If Not m_BackColorV04TagPath = "" Then
                            If m_BackgroundTagV04Quality Then
                                If m_BackgroundTagV04Value Then
                                    Tag04True = True
                                End If
                            Else
                                BadQualityCheck = True
                            End If
                        End If
                        ' Slot five is the last candidate before the shared False color.
                        If Not BadQualityCheck And Not Tag04True Then
                            If Not m_BackColorV05TagPath = "" Then
                                If m_BackgroundTagV05Quality Then
                                    If m_BackgroundTagV05Value Then
                                        Tag05True = True
                                    End If
                                Else
                                    BadQualityCheck = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' A bad stop wins over everything else. Otherwise the first True slot's color is used,
            ' and if no slot is True, the shared False color.
            If BadQualityCheck Then
                BackColor = CType(m_BackColorBadQualityColor, Color)
            Else
                If Tag01True Then
                    BackColor = CType(m_BackColorTrue, Color)
                Else
                    If Tag02True Then
                        BackColor = CType(m_BackColorV02True, Color)
                    Else
                        If Tag03True Then
                            BackColor = CType(m_BackColorV03True, Color)
                        Else
                            If Tag04True Then
                                BackColor = CType(m_BackColorV04True, Color)
                            Else
                                If Tag05True Then
                                    BackColor = CType(m_BackColorV05True, Color)
                                Else
                                    ' Every configured slot the walk reached was good and zero.
                                    BackColor = CType(m_BackColorFalse, Color)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        'Enabled
        If m_EnabledTagPath = FullTagPath Then
            ' Zero or empty values give the inverse of EnabledOPCSystemsOnTrue; everything else
            ' gives it unchanged.
            If Quality Then
                'Good Quality
                Try
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: with OnTrue True, 0.0 disables the control and 0.1 enables
                            ' it.
                            If Not (LocalValueValueDoubleFloat = 0) Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If Not (LocalValueValueIntegerNumber = 0) Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            ' Comparing a Boolean with 0 converts True to -1, so True counts as
                            ' nonzero and False as zero.
                            If Not (LocalValueValueLogicalDiscrete = 0) Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' Text is tested only for emptiness: "0" counts as nonzero here,
                            ' unlike the numeric cases.
                            If Not (LocalValueValueTextString = "") Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If Not (LocalValueValueLongInteger = 0) Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If Not (LocalValueValueULongInteger = 0) Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If Not (LocalValueValueUIntegerNumber = 0) Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If Not (LocalValueValueShortInteger = 0) Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If Not (LocalValueValueUShortInteger = 0) Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If Not (LocalValueValueSByteInteger = 0) Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If Not (LocalValueValueByteInteger = 0) Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If Not (LocalValueValueSingleFloat = 0) Then
                                Enabled = m_EnabledOnTrue
                            Else
                                Enabled = Not m_EnabledOnTrue
                            End If
                    End Select
                Catch ecc As Exception
                    ' An exception during evaluation applies the bad-quality Enabled state.
                    Enabled = m_EnabledBadQualityEnabled
                End Try
            Else
                'Bad Quality
                Enabled = m_EnabledBadQualityEnabled
            End If
        End If

        'Location.X
        If m_Location_X_TagPath = FullTagPath Then
            ' Each integer type is widened to Double, scaled by the gain, floored with Int,
            ' offset, and then converted to Integer. Double and Single skip the widening step.
            If Quality Then
                'Good Quality
                Try
                    Dim DoubleValue As Double
                    Dim IntValue As Integer
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: value 12.7, Gain 2, Offset 5 gives Int(25.4) = 25, then 25
                            ' + 5 = 30 for Left.
                            IntValue = CType((Int((LocalValueValueDoubleFloat * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                        Case UpdateDataTypes.IntegerNumber
                            DoubleValue = CType(LocalValueValueIntegerNumber, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                        Case UpdateDataTypes.LogicalDiscrete
                            If LocalValueValueLogicalDiscrete Then
                                ' A Boolean positions at Offset when False and at Int(Gain) +
                                ' Offset when True.
                                DoubleValue = 1
                            Else
                                DoubleValue = 0
                            End If
                            IntValue = CType((Int((DoubleValue * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(LocalValueValueTextString) = True Then
                                DoubleValue = Convert.ToDouble(LocalValueValueTextString)
                            ElseIf Not LocalValueValueTextString = "" Then
                                DoubleValue = 1
                            Else
                                DoubleValue = 0
                            End If
                            IntValue = CType((Int((DoubleValue * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                        Case UpdateDataTypes.LongInteger
                            DoubleValue = CType(LocalValueValueLongInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                        Case UpdateDataTypes.ULongInteger
                            ' A very large ULong loses precision as a Double, and if the result
                            ' exceeds Integer range the final conversion throws and the fallback
                            ' position is used.
                            DoubleValue = CType(LocalValueValueULongInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                        Case UpdateDataTypes.UIntegerNumber
                            DoubleValue = CType(LocalValueValueUIntegerNumber, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                        Case UpdateDataTypes.ShortInteger
                            DoubleValue = CType(LocalValueValueShortInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                        Case UpdateDataTypes.UShortInteger
                            DoubleValue = CType(LocalValueValueUShortInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                        Case UpdateDataTypes.SByteInteger
                            DoubleValue = CType(LocalValueValueSByteInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                        Case UpdateDataTypes.ByteInteger
                            DoubleValue = CType(LocalValueValueByteInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                        Case UpdateDataTypes.SingleFloat
                            ' The Single is multiplied by the Double gain, so the product is
                            ' computed in Double before Int floors it.
                            IntValue = CType((Int((LocalValueValueSingleFloat * m_Location_X_Gain)) + m_Location_X_Offset), Integer)
                            Left = IntValue
                    End Select
                Catch ecc As Exception
                    ' An overflow or parse failure moves the control to the bad-quality X
                    ' position.
                    Left = m_Location_X_BadQualityPosition
                End Try
            Else
                'Bad Quality
                Left = m_Location_X_BadQualityPosition
            End If
        End If

        'Location.Y
        If m_Location_Y_TagPath = FullTagPath Then
            ' Vertical placement uses the same steps as Location.X, with the Y gain and offset,
            ' and assigns Top.
            If Quality Then
                'Good Quality
                Try
                    Dim DoubleValue As Double
                    Dim IntValue As Integer
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: value -3.2 with Gain 1 and Offset 100 gives Int(-3.2) = -4,
                            ' then Top = 96.
                            IntValue = CType((Int((LocalValueValueDoubleFloat * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                        Case UpdateDataTypes.IntegerNumber
                            DoubleValue = CType(LocalValueValueIntegerNumber, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                        Case UpdateDataTypes.LogicalDiscrete
                            If LocalValueValueLogicalDiscrete Then
                                DoubleValue = 1
                            Else
                                DoubleValue = 0
                            End If
                            IntValue = CType((Int((DoubleValue * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(LocalValueValueTextString) = True Then
                                DoubleValue = Convert.ToDouble(LocalValueValueTextString)
                            ElseIf Not LocalValueValueTextString = "" Then
                                DoubleValue = 1
                            Else
                                DoubleValue = 0
                            End If
                            IntValue = CType((Int((DoubleValue * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                        Case UpdateDataTypes.LongInteger
                            DoubleValue = CType(LocalValueValueLongInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                        Case UpdateDataTypes.ULongInteger
                            ' A large ULong is converted to Double before scaling; a result beyond
                            ' Integer range throws.
                            DoubleValue = CType(LocalValueValueULongInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                        Case UpdateDataTypes.UIntegerNumber
                            DoubleValue = CType(LocalValueValueUIntegerNumber, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                        Case UpdateDataTypes.ShortInteger
                            DoubleValue = CType(LocalValueValueShortInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                        Case UpdateDataTypes.UShortInteger
                            DoubleValue = CType(LocalValueValueUShortInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                        Case UpdateDataTypes.SByteInteger
                            DoubleValue = CType(LocalValueValueSByteInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                        Case UpdateDataTypes.ByteInteger
                            DoubleValue = CType(LocalValueValueByteInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                        Case UpdateDataTypes.SingleFloat
                            IntValue = CType((Int((LocalValueValueSingleFloat * m_Location_Y_Gain)) + m_Location_Y_Offset), Integer)
                            Top = IntValue
                    End Select
                Catch ecc As Exception
                    ' A failure moves the control to the bad-quality Y position.
                    Top = m_Location_Y_BadQualityPosition
                End Try
            Else
                'Bad Quality
                Top = m_Location_Y_BadQualityPosition
            End If
        End If

        'Size.Width
        If m_Size_Width_TagPath = FullTagPath Then
            ' Width uses the same conversion chain as the location sections and assigns the result
            ' to Width.
            If Quality Then
                'Good Quality
                Try
                    Dim DoubleValue As Double
                    Dim IntValue As Integer
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: value 40.9, Gain 3, Offset 20 gives Int(122.7) = 122, then
                            ' Width = 142.
                            IntValue = CType((Int((LocalValueValueDoubleFloat * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                        Case UpdateDataTypes.IntegerNumber
                            DoubleValue = CType(LocalValueValueIntegerNumber, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                        Case UpdateDataTypes.LogicalDiscrete
                            If LocalValueValueLogicalDiscrete Then
                                DoubleValue = 1
                            Else
                                DoubleValue = 0
                            End If
                            IntValue = CType((Int((DoubleValue * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(LocalValueValueTextString) = True Then
                                ' Decimal text is accepted; non-numeric text gives 1 and empty
                                ' text gives 0 before scaling.
                                DoubleValue = Convert.ToDouble(LocalValueValueTextString)
                            ElseIf Not LocalValueValueTextString = "" Then
                                DoubleValue = 1
                            Else
                                DoubleValue = 0
                            End If
                            IntValue = CType((Int((DoubleValue * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                        Case UpdateDataTypes.LongInteger
                            DoubleValue = CType(LocalValueValueLongInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                        Case UpdateDataTypes.ULongInteger
                            DoubleValue = CType(LocalValueValueULongInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                        Case UpdateDataTypes.UIntegerNumber
                            DoubleValue = CType(LocalValueValueUIntegerNumber, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                        Case UpdateDataTypes.ShortInteger
                            DoubleValue = CType(LocalValueValueShortInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                        Case UpdateDataTypes.UShortInteger
                            DoubleValue = CType(LocalValueValueUShortInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                        Case UpdateDataTypes.SByteInteger
                            DoubleValue = CType(LocalValueValueSByteInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                        Case UpdateDataTypes.ByteInteger
                            DoubleValue = CType(LocalValueValueByteInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                        Case UpdateDataTypes.SingleFloat
                            IntValue = CType((Int((LocalValueValueSingleFloat * m_Size_Width_Gain)) + m_Size_Width_Offset), Integer)
                            Width = IntValue
                    End Select
                Catch ecc As Exception
                    ' A conversion failure, or a width the control refuses, restores the
                    ' bad-quality width.
                    Width = m_Size_Width_BadQualityWidth
                End Try
            Else
                'Bad Quality
                Width = m_Size_Width_BadQualityWidth
            End If
        End If

        'Size.Height
        If m_Size_Height_TagPath = FullTagPath Then
            ' Height uses the same conversion chain and assigns the result to Height.
            If Quality Then
                'Good Quality
                Try
                    Dim DoubleValue As Double
                    Dim IntValue As Integer
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Example: value 10, Gain 1.5, Offset 0 gives Int(15.0) = 15 for
                            ' Height.
                            IntValue = CType((Int((LocalValueValueDoubleFloat * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                        Case UpdateDataTypes.IntegerNumber
                            DoubleValue = CType(LocalValueValueIntegerNumber, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                        Case UpdateDataTypes.LogicalDiscrete
                            If LocalValueValueLogicalDiscrete Then
                                DoubleValue = 1
                            Else
                                DoubleValue = 0
                            End If
                            IntValue = CType((Int((DoubleValue * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(LocalValueValueTextString) = True Then
                                ' Decimal text is accepted; non-numeric text gives 1 and empty
                                ' text gives 0 before scaling.
                                DoubleValue = Convert.ToDouble(LocalValueValueTextString)
                            ElseIf Not LocalValueValueTextString = "" Then
                                DoubleValue = 1
                            Else
                                DoubleValue = 0
                            End If
                            IntValue = CType((Int((DoubleValue * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                        Case UpdateDataTypes.LongInteger
                            DoubleValue = CType(LocalValueValueLongInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                        Case UpdateDataTypes.ULongInteger
                            DoubleValue = CType(LocalValueValueULongInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                        Case UpdateDataTypes.UIntegerNumber
                            DoubleValue = CType(LocalValueValueUIntegerNumber, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                        Case UpdateDataTypes.ShortInteger
                            DoubleValue = CType(LocalValueValueShortInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                        Case UpdateDataTypes.UShortInteger
                            DoubleValue = CType(LocalValueValueUShortInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                        Case UpdateDataTypes.SByteInteger
                            DoubleValue = CType(LocalValueValueSByteInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                        Case UpdateDataTypes.ByteInteger
                            DoubleValue = CType(LocalValueValueByteInteger, Double)
                            IntValue = CType((Int((DoubleValue * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                        Case UpdateDataTypes.SingleFloat
                            IntValue = CType((Int((LocalValueValueSingleFloat * m_Size_Height_Gain)) + m_Size_Height_Offset), Integer)
                            Height = IntValue
                    End Select
                Catch ecc As Exception
                    ' A failure restores the bad-quality height.
                    Height = m_Size_Height_BadQualityHeight
                End Try
            Else
                'Bad Quality
                Height = m_Size_Height_BadQualityHeight
            End If
        End If

        'Tag
        If m_TagTagPath = FullTagPath Then
            ' In timestamp mode the time is stored in Tag whatever the quality; a formatting
            ' failure leaves Tag unchanged.
            If m_TagShowTimeStamp = True Then
                Try
                    Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ecc As Exception
                End Try
            Else
                If Quality Then
                    'Good Quality
                    Try
                        Select Case LocalValueDataType
                            Case UpdateDataTypes.DoubleFloat
                                ' Double uses the Tag float format; with "0.000", 0.5 becomes
                                ' "0.500".
                                Tag = LocalValueValueDoubleFloat.ToString(m_TagFormatFloat)
                            Case UpdateDataTypes.IntegerNumber
                                Tag = LocalValueValueIntegerNumber.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.LogicalDiscrete
                                If LocalValueValueLogicalDiscrete Then
                                    Tag = m_TagFormatBooleanTrue
                                Else
                                    Tag = m_TagFormatBooleanFalse
                                End If
                            Case UpdateDataTypes.TextString
                                ' String values are stored in Tag unformatted; there is no Tag
                                ' counterpart to TextOPCSystemsFormatString.
                                Tag = LocalValueValueTextString
                            Case UpdateDataTypes.LongInteger
                                Tag = LocalValueValueLongInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ULongInteger
                                ' Unsigned and wider integers share the Tag integer format.
                                Tag = LocalValueValueULongInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UIntegerNumber
                                Tag = LocalValueValueUIntegerNumber.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ShortInteger
                                Tag = LocalValueValueShortInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.UShortInteger
                                Tag = LocalValueValueUShortInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SByteInteger
                                Tag = LocalValueValueSByteInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.ByteInteger
                                Tag = LocalValueValueByteInteger.ToString(m_TagFormatInteger)
                            Case UpdateDataTypes.SingleFloat
                                Tag = LocalValueValueSingleFloat.ToString(m_TagFormatFloat)
                        End Select
                    Catch ecc As Exception
                        ' A formatting failure stores the bad-quality string.
                        Tag = m_TagBadQualityText
                    End Try
                Else
                    'Bad Quality
                    Tag = m_TagBadQualityText
                End If
            End If
        End If

        'Visible
        If m_VisibleTagPath = FullTagPath Then
            ' Visible uses the same nonzero and polarity rules as Enabled, with its own fallback.
            If Quality Then
                'Good Quality
                Try
                    Select Case LocalValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            If Not (LocalValueValueDoubleFloat = 0) Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If Not (LocalValueValueIntegerNumber = 0) Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            ' Boolean True compares as -1 against 0, so it counts as nonzero.
                            If Not (LocalValueValueLogicalDiscrete = 0) Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' Only empty text counts as zero; "0" as text makes the control follow
                            ' VisibleOPCSystemsOnTrue.
                            If Not (LocalValueValueTextString = "") Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If Not (LocalValueValueLongInteger = 0) Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If Not (LocalValueValueULongInteger = 0) Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If Not (LocalValueValueUIntegerNumber = 0) Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If Not (LocalValueValueShortInteger = 0) Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If Not (LocalValueValueUShortInteger = 0) Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If Not (LocalValueValueSByteInteger = 0) Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If Not (LocalValueValueByteInteger = 0) Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If Not (LocalValueValueSingleFloat = 0) Then
                                Visible = m_VisibleOnTrue
                            Else
                                Visible = Not m_VisibleOnTrue
                            End If
                    End Select
                Catch ecc As Exception
                    ' An exception during evaluation applies the bad-quality visibility.
                    Visible = m_VisibleBadQualityVisible
                End Try
            Else
                'Bad Quality
                Visible = m_VisibleBadQualityVisible
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the list StartRuntime registers: each non-empty path is appended in a fixed order
    ''' (Value, Maximum, Minimum, Text, first BackColor, Enabled, X, Y, Width, Height, Tag, Visible,
    ''' then BackColor slots two to five). Duplicate paths are kept, one entry per property.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        ' An array declared with upper bound -1 has length 0, which StartRuntime treats as nothing
        ' to register.
        Dim ReturnList(-1) As String

        'ValueOPCSystems_Tag
        If Not m_ValueTagPath = "" Then
            ' The length before ReDim is the new upper bound, so each append grows the array by
            ' exactly one. For example, length 2 (bounds 0..1) becomes length 3 (bounds 0..2), and
            ' the path goes into the last element.
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_ValueTagPath
        End If

        'MaximumOPCSystems_Tag
        If Not m_MaximumTagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_MaximumTagPath
        End If

        'MinimumOPCSystems_Tag
        If Not m_MinimumTagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_MinimumTagPath
        End If

        'TextOPCSystems_Tag
        If Not m_TextTagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_TextTagPath
        End If

        'BackColorOPCSystems_Tag
        If Not m_BackColorTagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_BackColorTagPath
        End If

        'EnabledOPCSystems_Tag
        If Not m_EnabledTagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_EnabledTagPath
        End If

        'Location_X_OPCSystems_Tag
        If Not m_Location_X_TagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_Location_X_TagPath
        End If

        'Location_Y_OPCSystems_Tag
        If Not m_Location_Y_TagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_Location_Y_TagPath
        End If

        'Size_Width_OPCSystems_Tag
        If Not m_Size_Width_TagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_Size_Width_TagPath
        End If

        'Size_Height_OPCSystems_Tag
        If Not m_Size_Height_TagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_Size_Height_TagPath
        End If

        'TagOPCSystems_Tag
        If Not m_TagTagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_TagTagPath
        End If

        'VisibleOPCSystems_Tag
        If Not m_VisibleTagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_VisibleTagPath
        End If

        'BackColorV02OPCSystems_Tag
        If Not m_BackColorV02TagPath = "" Then
            ' Background slots two to five are appended last. The order of this list has no effect
            ' on color priority, which SetFinalValues decides per slot.
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_BackColorV02TagPath
        End If

        'BackColorV03OPCSystems_Tag
        If Not m_BackColorV03TagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_BackColorV03TagPath
        End If

        'BackColorV04OPCSystems_Tag
        If Not m_BackColorV04TagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_BackColorV04TagPath
        End If

        'BackColorV05OPCSystems_Tag
        If Not m_BackColorV05TagPath = "" Then
            ReDim Preserve ReturnList(ReturnList.GetLength(0))
            ReturnList(ReturnList.GetLength(0) - 1) = m_BackColorV05TagPath
        End If

        ' With nothing configured, the returned array is empty, never Nothing.
        Return ReturnList
    End Function

    ''' <summary>
    ''' Focus holds back incoming Value updates, when ValueOPCSystemsDisableUpdateWithFocus is on,
    ''' and enables writes.
    ''' </summary>
    Private Sub OPCControlsTrackBar_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        m_HasFocus = True
    End Sub

    ''' <summary>
    ''' Catches up on the last Value-tag reading once focus leaves. This runs whether or not
    ''' focus-hold is enabled, so the slider always snaps back to the last recorded reading.
    ''' </summary>
    Private Sub OPCControlsTrackBar_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ' The focus flag is cleared first, so the Value assignments below, which can raise
        ' ValueChanged, are refused by WriteValue and not written back.
        m_HasFocus = False
        If Not (m_ValueTagPath = "") Then
            Dim BooleanLFValue As Boolean
            Dim DoubleLFValue As Double
            Dim IntLFValue As Integer
            Dim StringLFValue As String
            DoubleLFValue = 0
            IntLFValue = 0
            BooleanLFValue = False
            StringLFValue = ""

            ' m_LastValueQuality starts False, so losing focus before any good update sets the
            ' bad-quality value.
            If m_LastValueQuality Then
                Try
                    ' Only Double, Integer, Boolean and String are restored. A last value of any
                    ' other type, such as Single or Long, matches none of these tests and leaves
                    ' Value where the operator put it.
                    If Object.ReferenceEquals(m_LastValueValue.GetType(), DoubleLFValue.GetType) Then
                        DoubleLFValue = CType(m_LastValueValue, Double)
                        ' Rounding is half-to-even, matching SetFinalValues: 4.5 becomes 4 and 5.5
                        ' becomes 6.
                        IntLFValue = CType(DoubleLFValue, Integer)
                        Value = IntLFValue
                        Exit Sub
                    End If
                    If Object.ReferenceEquals(m_LastValueValue.GetType(), IntLFValue.GetType) Then
                        IntLFValue = CType(m_LastValueValue, Integer)
                        Value = IntLFValue
                        Exit Sub
                    End If
                    If Object.ReferenceEquals(m_LastValueValue.GetType(), BooleanLFValue.GetType) Then
                        BooleanLFValue = CType(m_LastValueValue, Boolean)
                        If BooleanLFValue Then
                            IntLFValue = CType(1, Integer)
                        Else
                            IntLFValue = CType(0, Integer)
                        End If
                        Value = IntLFValue
                        Exit Sub
                    End If
                    If Object.ReferenceEquals(m_LastValueValue.GetType(), StringLFValue.GetType) Then
                        StringLFValue = CType(m_LastValueValue, String)
                        If IsNumeric(StringLFValue) Then
                            ' CType from String accepts decimal text and rounds, unlike
                            ' Convert.ToInt32 in SetFinalValues: "4.5" gives 4 here.
                            IntLFValue = CType(StringLFValue, Integer)
                        ElseIf StringLFValue <> "" Then
                            IntLFValue = CType(1, Integer)
                        Else
                            IntLFValue = CType(0, Integer)
                        End If
                        Value = IntLFValue
                        Exit Sub
                    End If
                Catch exc As System.Exception
                    ' A failed conversion, or a value outside the track bar's range, sets the
                    ' bad-quality value.
                    Value = m_ValueBadQualityValue
                End Try
            Else
                Value = m_ValueBadQualityValue
            End If
        End If
    End Sub

    Private Sub OPCControlsTrackBar_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.ValueChanged
        'Maximum updates would cause this event to be called and if a value change was requested then it would be called as well
        If m_ValueContinuousWrite Then
            ' WriteValue still applies its own gates, so a ValueChanged raised by an incoming
            ' update, while unfocused, or before the first update after a path change writes
            ' nothing.
            WriteValue()
        End If
    End Sub

    ''' <summary>
    ''' In the default mode, the settled position is written on mouse release, subject to the same
    ''' gates as continuous mode.
    ''' </summary>
    Private Sub OPCControlsTrackBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        If Not m_ValueContinuousWrite Then
            WriteValue()
        End If
    End Sub

    ''' <summary>
    ''' Writes the current Value to ValueOPCSystems_Tag, converted to the type the tag last
    ''' reported, so the tag keeps its own type. Every conversion or write failure is swallowed and
    ''' nothing is retried.
    ''' </summary>
    Private Sub WriteValue()
        ' Both gates must be open. There is no write while an incoming update is being applied,
        ' and none while the control lacks focus, which keeps programmatic Value changes and
        ' LostFocus restores off the tag.
        If Not m_EnableSetValue Or Not m_HasFocus Then Exit Sub
        If m_SetValue And Not m_ValueTagPath = "" Then
            Dim setvaluewriteflag As Boolean = False
            Dim WriteTagItem As String = m_ValueTagPath
            Dim WriteTagValue As Object
            Dim setvalueDouble As Double
            Dim setvalueInteger As Integer
            Dim setvalueBoolean As Boolean
            Dim setvalueString As String
            Dim setvalueLong As Long
            Dim setvalueULong As ULong
            Dim setvalueUInteger As UInteger
            Dim setvalueShort As Short
            Dim setvalueUShort As UShort
            Dim setvalueSByte As SByte
            Dim setvalueByte As Byte
            Dim setvalueSingle As Single
            Dim setvalueDoubleN As Double
            Try
                ' The type comes from the last good update of the Value tag. After bad updates it
                ' stays at the last good type.
                Select Case m_LastValueDataType
                    Case UpdateDataTypes.DoubleFloat
                        ' Integer to Double is exact, so the slider position is written without
                        ' loss.
                        setvalueDouble = CType(Me.Value, Double)
                        WriteTagValue = setvalueDouble
                        setvaluewriteflag = True
                    Case UpdateDataTypes.IntegerNumber
                        setvalueInteger = Me.Value
                        WriteTagValue = setvalueInteger
                        setvaluewriteflag = True
                    Case UpdateDataTypes.LogicalDiscrete
                        ' Any positive position writes True; zero and negative positions write
                        ' False. For example, with a -5..5 range, only 1..5 give True.
                        If Me.Value > 0 Then
                            setvalueBoolean = True
                            WriteTagValue = setvalueBoolean
                            setvaluewriteflag = True
                        Else
                            setvalueBoolean = False
                            WriteTagValue = setvalueBoolean
                            setvaluewriteflag = True
                        End If
                    Case UpdateDataTypes.TextString
                        ' The position is written as decimal text, for example 37 becomes "37".
                        setvalueString = Me.Value.ToString()
                        WriteTagValue = setvalueString
                        setvaluewriteflag = True
                    Case UpdateDataTypes.LongInteger
                        setvalueLong = CType(Me.Value, Long)
                        WriteTagValue = setvalueLong
                        setvaluewriteflag = True
                    Case UpdateDataTypes.ULongInteger
                        ' A negative position cannot become ULong and throws OverflowException.
                        ' The Catch swallows it and nothing is written.
                        setvalueULong = CType(Me.Value, ULong)
                        WriteTagValue = setvalueULong
                        setvaluewriteflag = True
                    Case UpdateDataTypes.UIntegerNumber
                        ' Negative positions overflow UInteger the same way and produce no write.
                        setvalueUInteger = CType(Me.Value, UInteger)
                        WriteTagValue = setvalueUInteger
                        setvaluewriteflag = True
                    Case UpdateDataTypes.ShortInteger
                        ' Positions outside -32768..32767 overflow Short and are not written.
                        setvalueShort = CType(Me.Value, Short)
                        WriteTagValue = setvalueShort
                        setvaluewriteflag = True
                    Case UpdateDataTypes.UShortInteger
                        ' Negative positions overflow UShort and are not written.
                        setvalueUShort = CType(Me.Value, UShort)
                        WriteTagValue = setvalueUShort
                        setvaluewriteflag = True
                    Case UpdateDataTypes.SByteInteger
                        ' Only positions in -128..127 fit SByte; others throw and are not written.
                        setvalueSByte = CType(Me.Value, SByte)
                        WriteTagValue = setvalueSByte
                        setvaluewriteflag = True
                    Case UpdateDataTypes.ByteInteger
                        ' Only positions in 0..255 fit Byte. For example, 300 throws and nothing
                        ' is written.
                        setvalueByte = CType(Me.Value, Byte)
                        WriteTagValue = setvalueByte
                        setvaluewriteflag = True
                    Case UpdateDataTypes.SingleFloat
                        ' Single represents every Integer track-bar position exactly up to
                        ' 16777216 in magnitude.
                        setvalueSingle = CType(Me.Value, Single)
                        WriteTagValue = setvalueSingle
                        setvaluewriteflag = True
                    Case Else
                        ' Covers NotSet, when no good update has recorded a type yet; the position
                        ' is written as a Double.
                        setvalueDoubleN = CType(Me.Value, Double)
                        WriteTagValue = setvalueDoubleN
                        setvaluewriteflag = True
                End Select
                If setvaluewriteflag Then
                    ' The tag path and its value travel as parallel one-element arrays.
                    Dim ArrayOfTagItems(0) As String
                    Dim ArrayOfTagValues(0) As Object
                    ArrayOfTagItems(0) = WriteTagItem
                    ArrayOfTagValues(0) = WriteTagValue
                    ' The operator-event overload also receives one-element arrays of description,
                    ' priority and group, all at index 0, parallel to the tag array.
                    If m_SetValueOperatorEvent Then
                        Dim ArrayOfOperatorDescriptions(0) As String
                        Dim ArrayOfOperatorPriorities(0) As Integer
                        Dim ArrayOfOperatorEventGroups(0) As String
                        ArrayOfOperatorDescriptions(0) = m_SetValueOperatorEventDescription
                        ArrayOfOperatorPriorities(0) = m_SetValueOperatorEventPriority
                        ArrayOfOperatorEventGroups(0) = m_SetValueOperatorEventGroup
                        WriteTags(ArrayOfTagItems, ArrayOfTagValues, False, Nothing, True, ArrayOfOperatorDescriptions, ArrayOfOperatorPriorities, ArrayOfOperatorEventGroups, "", "")
                    Else
                        ' Without operator events, the shorter overload sends only the path and
                        ' value arrays.
                        WriteTags(ArrayOfTagItems, ArrayOfTagValues, "", "")
                    End If
                End If
            Catch ex1 As Exception
            End Try
        End If
    End Sub

#End Region

End Class
