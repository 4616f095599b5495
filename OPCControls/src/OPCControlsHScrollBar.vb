' A horizontal scroll bar whose Value, Maximum, Minimum, Text, Enabled, Left, Top, Width, Height,
' Tag and Visible can each follow a tag path, and whose Value can be written back to its tag when
' the operator scrolls. The constructor gives the instance a random GUID. Most property setters
' then call StartRuntime, which passes every non-empty path, the GUID and ControlUpdateDelegate to
' AddControlGUID. Each incoming update enters UpdateValues, reaches the UI thread through Invoke,
' and SetFinalValues applies it to every property bound to that path. The Scroll handler converts
' the new position to the type last received on the Value path and sends it through WriteTags.
Option Explicit On

Imports System.ComponentModel
Imports System.Security

<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.HScrollBar))> _
Partial Public Class OPCControlsHScrollBar
    Inherits System.Windows.Forms.HScrollBar

#Region "    CLASS DECLARATIONS"

    ''' <summary>
    ''' Has the same signature as SetFinalValues, so Invoke can carry the four update arguments onto
    ''' the UI thread. One instance per control is kept in delegateCallback.
    ''' </summary>
    Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)

    ''' <summary>
    ''' Records the runtime type an update arrived as, so each bound property can pick its
    ''' conversion and the Scroll handler can write back the same type. NotSet (-1) means no
    ''' good-quality update has been seen on the Value path yet; in that state the Scroll handler
    ''' falls through to its Else branch and writes a Double.
    ''' </summary>
    Private Enum UpdateDataTypes
        NotSet = -1
        DoubleFloat = 0
        SingleFloat = 1
        SByteInteger = 2
        ByteInteger = 3
        ShortInteger = 4
        UShortInteger = 5
        IntegerNumber = 6
        UIntegerNumber = 7
        LongInteger = 8
        ULongInteger = 9
        LogicalDiscrete = 10
        TextString = 11
    End Enum

#End Region

#Region "    PRIVATE DECLARATIONS"
    ''' <summary>
    ''' The identifier given to AddControlGUID with the tag list. StartRuntime registers nothing
    ''' while it is empty, so CreateNewGUID must run first, which Init does from the constructor.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Becomes True the first time StartRuntime registers at least one path. UpdateValues drops
    ''' updates until then. Nothing in this class sets it back to False.
    ''' </summary>
    Private m_InRuntime As Boolean
#End Region

#Region "    PROPERTY DECLARATIONS"
    ''' <summary>
    ''' Backs ValueOPCSystemsSetValue. The Scroll handler writes to the Value tag only when this is
    ''' True and the Value path is non-empty.
    ''' </summary>
    Private m_SetValue As Boolean = False
    ''' <summary>
    ''' When True, the Scroll handler calls the WriteTags overload that also carries the
    ''' description, priority and group held in the next three fields.
    ''' </summary>
    Private m_SetValueOperatorEvent As Boolean = False
    Private m_SetValueOperatorEventDescription As String = ""
    Private m_SetValueOperatorEventPriority As Integer = 0
    Private m_SetValueOperatorEventGroup As String = "Operator Events"
    ''' <summary>
    ''' The first check in the Scroll handler. It starts False and Init sets it True. SetFinalValues
    ''' clears it while it applies an update for the Value path, then restores it. Changing
    ''' ValueOPCSystems_Tag clears it again, so scrolling writes nothing after a path change until
    ''' the first update for the new path has been applied.
    ''' </summary>
    Private m_EnableSetValue As Boolean = False
    Private m_ValueTagPath As String = ""
    ''' <summary>
    ''' The scroll position used when the Value tag has bad quality, carries a type that cannot be
    ''' classified, or fails to convert. It must lie within Minimum..Maximum, because the ScrollBar
    ''' Value setter throws outside that range.
    ''' </summary>
    Private m_ValueBadQualityValue As Integer = 0
    Private m_MaximumTagPath As String = ""
    ''' <summary>
    ''' The default of 100 matches the HScrollBar's own default Maximum, so an unbound or
    ''' bad-quality maximum leaves the usual 0..100 range.
    ''' </summary>
    Private m_MaximumBadQualityValue As Integer = 100
    Private m_MinimumTagPath As String = ""
    ''' <summary>
    ''' The default of 0 matches the HScrollBar's own default Minimum.
    ''' </summary>
    Private m_MinimumBadQualityValue As Integer = 0
    Private m_TextTagPath As String = ""
    ''' <summary>
    ''' Put into Text when the Text tag has bad quality, when its value cannot be classified, or
    ''' when formatting throws.
    ''' </summary>
    Private m_TextBadQualityText As String = "?????"
    ''' <summary>
    ''' A .NET numeric format used for Double and Single values; for example 3.14159 with "0.000"
    ''' gives "3.142".
    ''' </summary>
    Private m_TextFormatFloat As String = "0.000"
    Private m_TextFormatInteger As String = "0"
    Private m_TextFormatBooleanTrue As String = "True"
    Private m_TextFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' A composite format in which {0} is replaced by a string value before it goes into Text.
    ''' </summary>
    Private m_TextFormatString As String = "{0}"
    Private m_TextShowTimeStamp As Boolean
    ''' <summary>
    ''' A custom DateTime format applied to the update's TimeStamp when TextShowTimeStamp is True.
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    ''' <summary>
    ''' The type of the latest good-quality update on the Value path. A bad-quality update leaves it
    ''' unchanged, so write-backs keep using the last good type.
    ''' </summary>
    Private m_LastValueDataType As UpdateDataTypes = UpdateDataTypes.NotSet
    ''' <summary>
    ''' Holds the raw object from the latest update on the Value path, whether its quality was good
    ''' or bad.
    ''' </summary>
    Private m_LastValueValue As Object
    Private m_LastValueQuality As Boolean
    Private m_EnabledTagPath As String = ""
    ''' <summary>
    ''' The Enabled state applied on bad quality, on an unclassified type, or after a path change at
    ''' runtime.
    ''' </summary>
    Private m_EnabledBadQualityEnabled As Boolean = True
    ''' <summary>
    ''' Sets the polarity: True enables the control when the tag reads true, False enables it when
    ''' the tag reads false.
    ''' </summary>
    Private m_EnabledOnTrue As Boolean = True
    Private m_Location_X_TagPath As String = ""
    Private m_Location_X_BadQualityPosition As Integer = 0
    ''' <summary>
    ''' Horizontal scaling: Left = Int(value * gain) + offset. The defaults of 1 and 0 pass the
    ''' value through, apart from flooring.
    ''' </summary>
    Private m_Location_X_Gain As Double = 1
    Private m_Location_X_Offset As Integer = 0
    Private m_Location_Y_TagPath As String = ""
    Private m_Location_Y_BadQualityPosition As Integer = 0
    ''' <summary>
    ''' Vertical scaling for Top, using the same Int(value * gain) + offset rule as Left.
    ''' </summary>
    Private m_Location_Y_Gain As Double = 1
    Private m_Location_Y_Offset As Integer = 0
    Private m_Size_Width_TagPath As String = ""
    ''' <summary>
    ''' The width used on bad quality. Its default of 100 is unrelated to the Maximum fallback of
    ''' the same number.
    ''' </summary>
    Private m_Size_Width_BadQualityWidth As Integer = 100
    Private m_Size_Width_Gain As Double = 1
    Private m_Size_Width_Offset As Integer = 0
    Private m_Size_Height_TagPath As String = ""
    ''' <summary>
    ''' The height used on bad quality; the default is 16 pixels.
    ''' </summary>
    Private m_Size_Height_BadQualityHeight As Integer = 16
    Private m_Size_Height_Gain As Double = 1
    Private m_Size_Height_Offset As Integer = 0
    Private m_TagTagPath As String = ""
    ''' <summary>
    ''' Stored in the control's Tag property when the Tag binding has bad quality or formatting
    ''' throws.
    ''' </summary>
    Private m_TagBadQualityText As String = "?????"
    Private m_TagFormatFloat As String = "0.000"
    Private m_TagFormatInteger As String = "0"
    Private m_TagFormatBooleanTrue As String = "True"
    Private m_TagFormatBooleanFalse As String = "False"
    ''' <summary>
    ''' When True, Tag receives the update's formatted TimeStamp instead of its value.
    ''' </summary>
    Private m_TagShowTimeStamp As Boolean
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    Private m_VisibleTagPath As String = ""
    ''' <summary>
    ''' The Visible state applied on bad quality; the default True keeps the control shown.
    ''' </summary>
    Private m_VisibleBadQualityVisible As Boolean = True
    ''' <summary>
    ''' Sets the polarity for Visible in the same way m_EnabledOnTrue does for Enabled.
    ''' </summary>
    Private m_VisibleOnTrue As Boolean = True

#End Region

#Region "    DELEGATE DECLARIATIONS"
    ''' <summary>
    ''' Passed to Invoke in SetValues so that SetFinalValues runs on the thread that owns the
    ''' control's handle. As a field initializer it is created before the constructor body runs.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)
    ''' <summary>
    ''' StartRuntime hands this to AddControlGUID as the callback for updates. UpdateValues touches
    ''' no UI itself and forwards to SetValues for marshalling.
    ''' </summary>
    Private ControlUpdateDelegate As New DelegateControlUpdateValues(AddressOf UpdateValues)
#End Region

#Region "    CONSTRUCTORS AND DESTRUCTORS"

    ''' <summary>
    ''' InitializeComponent runs before Init, and Init creates the GUID before any property setter
    ''' can call StartRuntime, which skips registration while the GUID is empty. Every tag path is
    ''' still empty here, so the registration attempt inside Init finds nothing to register.
    ''' </summary>
    Public Sub New()
        'This call is required by the  Form Designer. 
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Init()

    End Sub

#End Region

#Region "    PROPERTY PROCEDURES"

    ''' <summary>
    ''' The getter returns True and the setter discards whatever is assigned, so reading it back
    ''' after any assignment gives True.
    ''' </summary>
    <Category("OPC Systems"), _
Description("SyncConnection property always enabled."), _
DefaultValue(True)> _
    Public Property SyncConnection() As Boolean
        Get
            Return True 'Always return true
        End Get

        Set(ByVal Value As Boolean)
            'Just ignore it, always enabled
        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag, which takes effect at the next Scroll event. Unlike the tag-path and
    ''' format properties, its setter does not call StartRuntime.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Enable Setting Value of ValueOPCSystems_Tag with Value on HScrollBar Value Change"), _
    DefaultValue(False)> _
    Public Property ValueOPCSystemsSetValue() As Boolean
        Get
            Return m_SetValue
        End Get

        Set(ByVal Value As Boolean)
            m_SetValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Chooses between the two WriteTags calls in the Scroll handler. It is read on each scroll, so
    ''' a change applies to the next write.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Enable Operator Event"), _
    DefaultValue(False)> _
    Public Property SetValueOperatorEvent() As Boolean
        Get
            Return m_SetValueOperatorEvent
        End Get

        Set(ByVal Value As Boolean)
            m_SetValueOperatorEvent = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied into a one-element array and passed to WriteTags on each operator-event write; an
    ''' empty string is passed as it is.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Description for Operator Event"), _
    DefaultValue("")> _
    Public Property SetValueOperatorEventDescription() As String
        Get
            Return m_SetValueOperatorEventDescription
        End Get

        Set(ByVal Value As String)
            m_SetValueOperatorEventDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied into a one-element Integer array alongside the description on each operator-event
    ''' write.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Priority for Operator Event"), _
    DefaultValue(0)> _
    Public Property SetValueOperatorEventPriority() As Integer
        Get
            Return m_SetValueOperatorEventPriority
        End Get

        Set(ByVal Value As Integer)
            m_SetValueOperatorEventPriority = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied into a one-element array for the group argument on each operator-event write; it
    ''' defaults to "Operator Events".
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Group Name for Operator Event"), _
    DefaultValue("Operator Events")> _
    Public Property SetValueOperatorEventGroup() As String
        Get
            Return m_SetValueOperatorEventGroup
        End Get

        Set(ByVal Value As String)
            m_SetValueOperatorEventGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' Binds the scroll position to a tag path and is also the target of scroll write-backs. An
    ''' empty string removes the binding from the list StartRuntime registers.
    ''' </summary>
    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Value Property"), DefaultValue(""), System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ValueOPCSystems_Tag() As String
        Get
            Return m_ValueTagPath
        End Get

        Set(ByVal Value As String)
            ' The reset steps run only when the path actually changes: writes are suspended and,
            ' at runtime, the position jumps to the fallback until the first update for the new
            ' path arrives. Assigning the same path again skips both steps but still re-registers.
            If Value <> m_ValueTagPath Then
                ' This is cleared even under the designer. Only the Value-path section of
                ' SetFinalValues sets it True again after construction.
                m_EnableSetValue = False
                If Not IsDesignerHosted() Then
                    ' Must fall within the current Minimum..Maximum, or the ScrollBar throws out
                    ' of this setter.
                    Me.Value = m_ValueBadQualityValue
                End If
            End If

            m_ValueTagPath = Value
            ' Re-registers the whole current list, not only this path. It does nothing under the
            ' designer or before the GUID exists.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The fallback scroll position exposed to the designer; its default of 0 matches the default
    ''' Minimum.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Value when OPC Systems Tag and Parameter for ValueOPCSystems_Tag has bad quality"), _
    DefaultValue(0)> _
    Public Property ValueOPCSystemsBadQualityValue() As Integer
        Get
            Return m_ValueBadQualityValue
        End Get

        Set(ByVal Value As Integer)
            m_ValueBadQualityValue = Value
            ' Changing only the fallback still re-registers, but the new value is not shown until
            ' the next bad-quality update, failed conversion or path change.
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Binds Maximum to a tag path, which is updated through the same integer conversions as the
    ''' scroll position.
    ''' </summary>
    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Maximum Property"), DefaultValue(""), System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property MaximumOPCSystems_Tag() As String
        Get
            Return m_MaximumTagPath
        End Get

        Set(ByVal Value As String)
            ' A changed path at runtime sets Maximum to the fallback straight away. The ScrollBar
            ' lowers Minimum and Value itself if they would lie above the new Maximum, so this can
            ' move the thumb.
            If Value <> m_MaximumTagPath Then
                If Not IsDesignerHosted() Then
                    Me.Maximum = m_MaximumBadQualityValue
                End If
            End If

            m_MaximumTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The Maximum fallback, default 100. It takes effect only at the next bad-quality update or
    ''' path change.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Maximum when OPC Systems Tag and Parameter for MaximumOPCSystems_Tag has bad quality"), _
    DefaultValue(100)> _
    Public Property MaximumOPCSystemsBadQualityValue() As Integer
        Get
            Return m_MaximumBadQualityValue
        End Get

        Set(ByVal Value As Integer)
            m_MaximumBadQualityValue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Binds Minimum to a tag path, using the same conversions as Maximum.
    ''' </summary>
    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Minimum Property"), DefaultValue(""), System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property MinimumOPCSystems_Tag() As String
        Get
            Return m_MinimumTagPath
        End Get

        Set(ByVal Value As String)
            ' A changed path at runtime sets Minimum to the fallback. The ScrollBar raises Maximum
            ' and Value itself if they would lie below it.
            If Value <> m_MinimumTagPath Then
                If Not IsDesignerHosted() Then
                    Me.Minimum = m_MinimumBadQualityValue
                End If
            End If

            m_MinimumTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The Minimum fallback, default 0. Like the other fallbacks, storing it does not change
    ''' Minimum immediately.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Minimum when OPC Systems Tag and Parameter for MinimumOPCSystems_Tag has bad quality"), _
    DefaultValue(0)> _
    Public Property MinimumOPCSystemsBadQualityValue() As Integer
        Get
            Return m_MinimumBadQualityValue
        End Get

        Set(ByVal Value As Integer)
            m_MinimumBadQualityValue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Binds the control's Text to a tag path, which is formatted by value type or shown as a
    ''' timestamp.
    ''' </summary>
    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Text Property"), DefaultValue(""), System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TextOPCSystems_Tag() As String
        Get
            Return m_TextTagPath
        End Get

        Set(ByVal Value As String)
            ' A changed path at runtime shows the bad-quality text until the first update for the
            ' new path arrives.
            If Value <> m_TextTagPath Then
                If Not IsDesignerHosted() Then
                    Me.Text = m_TextBadQualityText
                End If
            End If

            m_TextTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' This text is also shown when a format pattern makes ToString or String.Format throw.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality"), _
    DefaultValue("?????")> _
    Public Property TextOPCSystemsBadQualityText() As String
        Get
            Return m_TextBadQualityText
        End Get

        Set(ByVal Value As String)
            m_TextBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used for Double and Single values; for example 2.5 with "0.000" gives "2.500".
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format Text to display when TextOPCSystems_Tag value is a Float number"), _
    DefaultValue("0.000")> _
    Public Property TextOPCSystemsFormatFloat() As String
        Get
            Return m_TextFormatFloat
        End Get

        Set(ByVal Value As String)
            m_TextFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used for all eight integer types. With "0", 1234 gives "1234" with no grouping separators.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format Text to display when TextOPCSystems_Tag value is an Integer number"), _
    DefaultValue("0")> _
    Public Property TextOPCSystemsFormatInteger() As String
        Get
            Return m_TextFormatInteger
        End Get

        Set(ByVal Value As String)
            m_TextFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Replaces a Boolean True in Text with this literal string; no formatting is applied.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Text to display when TextOPCSystems_Tag value is a Boolean and True"), _
    DefaultValue("True")> _
    Public Property TextOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TextFormatBooleanTrue
        End Get

        Set(ByVal Value As String)
            m_TextFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Replaces a Boolean False in Text with this literal string.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Text to display when TextOPCSystems_Tag value is a Boolean and False"), _
    DefaultValue("False")> _
    Public Property TextOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TextFormatBooleanFalse
        End Get

        Set(ByVal Value As String)
            m_TextFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' For example "Tank {0} ok" with the value "A" gives "Tank A ok". Unbalanced braces make
    ''' String.Format throw, and the bad-quality text is shown instead.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text."), _
    DefaultValue("{0}")> _
    Public Property TextOPCSystemsFormatString() As String
        Get
            Return m_TextFormatString
        End Get

        Set(ByVal Value As String)
            m_TextFormatString = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' When True, the TimeStamp is shown even for bad-quality updates, and the value itself is
    ''' ignored for Text.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Show Date and Time of value instead of value in Text property"), _
    DefaultValue(False)> _
    Public Property TextShowTimeStamp() As Boolean
        Get
            Return m_TextShowTimeStamp
        End Get

        Set(ByVal Value As Boolean)
            m_TextShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' A custom DateTime pattern; the default gives month/day/year with 24-hour time and
    ''' milliseconds.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format of Date and Time of value when TextShowTimeStamp is set to True"), _
    DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> _
    Public Property TextShowTimeStampFormat() As String
        Get
            Return m_TextShowTimeStampFormat
        End Get

        Set(ByVal Value As String)
            m_TextShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Binds Enabled to a tag path whose value is read as true or false.
    ''' </summary>
    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Enabled Property"), DefaultValue(""), System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get

        Set(ByVal Value As String)
            ' A changed path at runtime applies the bad-quality Enabled state until an update
            ' arrives.
            If Value <> m_EnabledTagPath Then
                If Not IsDesignerHosted() Then
                    Me.Enabled = m_EnabledBadQualityEnabled
                End If
            End If

            m_EnabledTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The Enabled state used when the tag's quality is bad, its type is unrecognised, or
    ''' evaluation throws.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Enabled when EnabledOPCSystems_Tag Quality is Bad"), _
    DefaultValue(True)> _
    Public Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get
            Return m_EnabledBadQualityEnabled
        End Get

        Set(ByVal Value As Boolean)
            m_EnabledBadQualityEnabled = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' For example, with this False a tag value of 0 enables the control and 1 disables it.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable HScrollBar when EnabledOPCSystems_Tag is False."), _
    DefaultValue(True)> _
    Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get

        Set(ByVal Value As Boolean)
            m_EnabledOnTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Binds Left to a tag path, which is scaled by gain and offset.
    ''' </summary>
    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Location.X Property"), DefaultValue(""), System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get

        Set(ByVal Value As String)
            ' A changed path at runtime moves the control to the bad-quality X position.
            If Value <> m_Location_X_TagPath Then
                If Not IsDesignerHosted() Then
                    Me.Left = m_Location_X_BadQualityPosition
                End If
            End If

            m_Location_X_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The Left position used on bad quality or when the scaled result cannot be converted.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad"), _
    DefaultValue(0)> _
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
    ''' Gain scales the raw value before flooring. For example, value 12.7 with gain 2 and offset 10
    ''' gives Int(25.4) + 10 = 35.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), _
    DefaultValue(1.0)> _
    Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get

        Set(ByVal Value As Double)
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Added after flooring, so the offset is never scaled and always shifts by whole pixels.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset"), _
    DefaultValue(0)> _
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
    ''' Binds Top to a tag path, which is scaled the same way as Left.
    ''' </summary>
    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Location.Y Property"), DefaultValue(""), System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get

        Set(ByVal Value As String)
            ' A changed path at runtime moves the control to the bad-quality Y position.
            If Value <> m_Location_Y_TagPath Then
                If Not IsDesignerHosted() Then
                    Me.Top = m_Location_Y_BadQualityPosition
                End If
            End If

            m_Location_Y_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The Top position used on bad quality or failed conversion.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad"), _
    DefaultValue(0)> _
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
    ''' For example, value 5 with gain 0.5 gives Int(2.5) = 2 before the offset; Int truncates down
    ''' rather than rounding.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), _
    DefaultValue(1.0)> _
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
    ''' The whole-pixel shift added to the floored, scaled Y value.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset"), _
    DefaultValue(0)> _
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
    ''' Binds Width to a tag path, which is scaled by gain and offset.
    ''' </summary>
    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Size Width Property"), DefaultValue(""), System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get

        Set(ByVal Value As String)
            ' A changed path at runtime sets Width to the bad-quality width.
            If Value <> m_Size_Width_TagPath Then
                If Not IsDesignerHosted() Then
                    Me.Width = m_Size_Width_BadQualityWidth
                End If
            End If

            m_Size_Width_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The width used on bad quality; default 100.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Width when Size_Width_OPCSystems_Tag Quality is Bad"), _
    DefaultValue(100)> _
    Public Property Size_Width_OPCSystemsBadQualityWidth() As Integer
        Get
            Return m_Size_Width_BadQualityWidth
        End Get

        Set(ByVal Value As Integer)
            m_Size_Width_BadQualityWidth = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' For example, a 0..100 percentage with gain 3 and offset 20 gives widths from 20 to 320.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), _
    DefaultValue(1.0)> _
    Public Property Size_Width_OPCSystemsGain() As Double
        Get
            Return m_Size_Width_Gain
        End Get

        Set(ByVal Value As Double)
            m_Size_Width_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Added after flooring to give the final Width.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset"), _
    DefaultValue(0)> _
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
    ''' Binds Height to a tag path, which is scaled by gain and offset.
    ''' </summary>
    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Size Height Property"), DefaultValue(""), System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Size_Height_OPCSystems_Tag() As String
        Get
            Return m_Size_Height_TagPath
        End Get

        Set(ByVal Value As String)
            ' A changed path at runtime sets Height to the bad-quality height.
            If Value <> m_Size_Height_TagPath Then
                If Not IsDesignerHosted() Then
                    Me.Height = m_Size_Height_BadQualityHeight
                End If
            End If

            m_Size_Height_TagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The height used on bad quality; default 16.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Height when Size_Height_OPCSystems_Tag Quality is Bad"), _
    DefaultValue(16)> _
    Public Property Size_Height_OPCSystemsBadQualityHeight() As Integer
        Get
            Return m_Size_Height_BadQualityHeight
        End Get

        Set(ByVal Value As Integer)
            m_Size_Height_BadQualityHeight = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Multiplies the tag value before flooring to give the height.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), _
    DefaultValue(1.0)> _
    Public Property Size_Height_OPCSystemsGain() As Double
        Get
            Return m_Size_Height_Gain
        End Get

        Set(ByVal Value As Double)
            m_Size_Height_Gain = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Added after flooring to give the final Height.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset"), _
    DefaultValue(0)> _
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
    ''' Binds the control's Tag property to a tag path, which is formatted like Text except that
    ''' strings are stored unformatted.
    ''' </summary>
    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Tag Property"), DefaultValue(""), System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TagOPCSystems_Tag() As String
        Get
            Return m_TagTagPath
        End Get

        Set(ByVal Value As String)
            ' A changed path at runtime stores the bad-quality text in Tag.
            If Value <> m_TagTagPath Then
                If Not IsDesignerHosted() Then
                    Me.Tag = m_TagBadQualityText
                End If
            End If

            m_TagTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Stored in Tag on bad quality, on an unrecognised type, or when formatting throws.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality"), _
    DefaultValue("?????")> _
    Public Property TagOPCSystemsBadQualityText() As String
        Get
            Return m_TagBadQualityText
        End Get

        Set(ByVal Value As String)
            m_TagBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The format for Double and Single values stored in Tag.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format Tag to display when TagOPCSystems_Tag value is a Float number"), _
    DefaultValue("0.000")> _
    Public Property TagOPCSystemsFormatFloat() As String
        Get
            Return m_TagFormatFloat
        End Get

        Set(ByVal Value As String)
            m_TagFormatFloat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The format for the integer types stored in Tag.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number"), _
    DefaultValue("0")> _
    Public Property TagOPCSystemsFormatInteger() As String
        Get
            Return m_TagFormatInteger
        End Get

        Set(ByVal Value As String)
            m_TagFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The literal stored in Tag for Boolean True.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True"), _
    DefaultValue("True")> _
    Public Property TagOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TagFormatBooleanTrue
        End Get

        Set(ByVal Value As String)
            m_TagFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The literal stored in Tag for Boolean False.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False"), _
    DefaultValue("False")> _
    Public Property TagOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TagFormatBooleanFalse
        End Get

        Set(ByVal Value As String)
            m_TagFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' When True, Tag receives the TimeStamp regardless of quality.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Show Date and Time of value instead of value in Tag property"), _
    DefaultValue(False)> _
    Public Property TagShowTimeStamp() As Boolean
        Get
            Return m_TagShowTimeStamp
        End Get

        Set(ByVal Value As Boolean)
            m_TagShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The DateTime pattern used when TagShowTimeStamp is True.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Format of Date and Time of value when TagShowTimeStamp is set to True"), _
    DefaultValue("MM/dd/yyyy HH:mm:ss.fff")> _
    Public Property TagShowTimeStampFormat() As String
        Get
            Return m_TagShowTimeStampFormat
        End Get

        Set(ByVal Value As String)
            m_TagShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Binds Visible to a tag path whose value is read as true or false.
    ''' </summary>
    <Category("OPC Systems"), Description("OPC Systems Tag and Parameter for Visible Property"), DefaultValue(""), System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property VisibleOPCSystems_Tag() As String
        Get
            Return m_VisibleTagPath
        End Get

        Set(ByVal Value As String)
            ' A changed path at runtime applies the bad-quality Visible state until an update
            ' arrives.
            If Value <> m_VisibleTagPath Then
                If Not IsDesignerHosted() Then
                    Me.Visible = m_VisibleBadQualityVisible
                End If
            End If

            m_VisibleTagPath = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' The Visible state on bad quality; the default True keeps the control shown while the tag is
    ''' unavailable.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Visible when VisibleOPCSystems_Tag Quality is Bad"), _
    DefaultValue(True)> _
    Public Property VisibleOPCSystemsBadQualityVisible() As Boolean
        Get
            Return m_VisibleBadQualityVisible
        End Get

        Set(ByVal Value As Boolean)
            m_VisibleBadQualityVisible = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' For example, with this False a tag value of 0 shows the control and any non-zero value hides
    ''' it.
    ''' </summary>
    <Category("OPC Systems"), _
    Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show HScrollBar when VisibleOPCSystems_Tag is False."), _
    DefaultValue(True)> _
    Public Property VisibleOPCSystemsOnTrue() As Boolean
        Get
            Return m_VisibleOnTrue
        End Get

        Set(ByVal Value As Boolean)
            m_VisibleOnTrue = Value
            StartRuntime()
        End Set
    End Property

#End Region

#Region "    INITIALIZATION AND START RUNTIME"

    ''' <summary>
    ''' Runs once, from the constructor. It creates the identifier only when it is empty, opens the
    ''' gate for operator writes, then attempts registration.
    ''' </summary>
    Private Sub Init()
        ' The GUID must exist before StartRuntime can register anything.
        If m_InstanceGUID = "" Then
            CreateNewGUID()
        End If

        'Allow setting value from control
        m_EnableSetValue = True

        ' At construction every path is empty, so this registers nothing; real registration
        ' happens when a tag-path setter runs later.
        StartRuntime()
    End Sub

    ''' <summary>
    ''' Called from Init and from most property setters. When several properties are set one after
    ''' another, each call registers the list as it stands at that moment. Under the designer, or
    ''' without a GUID, it returns before building the list.
    ''' </summary>
    Private Sub StartRuntime()
        'Don't add controls if hosted by VS or VB Form Designer
        If IsDesignerHosted() Then Exit Sub

        'Check for GUID
        If m_InstanceGUID = "" Then Exit Sub

        ' Duplicates are kept: if Value and Text share one path, that path appears twice.
        Dim tagPaths() As String = ListOfTagPaths()
        'Add control references with tagpaths to ControlVariables array
        If tagPaths.GetLength(0) > 0 Then
            ' Passes the GUID with the delegate, so updates for these paths come back through
            ' UpdateValues.
            AddControlGUID(tagPaths, m_InstanceGUID, ControlUpdateDelegate)

            ' This is set after the call returns. An update delivered during the very first
            ' AddControlGUID call would still find it False and be dropped.
            m_InRuntime = True
        End If

    End Sub

#End Region

#Region "    DESIGN MODE PROCEDURES"

    ''' <summary>
    ''' Lets the design-mode check run only once per instance after it first succeeds.
    ''' </summary>
    Private m_DesignModeHasBeenChecked As Boolean = False
    ''' <summary>
    ''' Holds the cached answer, which is valid only once m_DesignModeHasBeenChecked is True.
    ''' </summary>
    Private m_InDesignMode As Boolean = False

    ''' <summary>
    ''' Used by the setters and StartRuntime; it simply forwards to the cached check.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function

    ''' <summary>
    ''' LicenseManager.UsageMode reports Designtime while a designer is creating components. The
    ''' first successful answer is cached for the life of the instance.
    ''' </summary>
    Friend Function IsInDesignMode() As Boolean
        'Check for already checked
        If m_DesignModeHasBeenChecked Then
            Return m_InDesignMode
        End If

        Try
            ' Exit Try skips the False assignment but still reaches the caching lines below.
            If ComponentModel.LicenseManager.UsageMode = ComponentModel.LicenseUsageMode.Designtime Then
                m_InDesignMode = True
                Exit Try
            End If

            m_InDesignMode = False
        Catch ex As Exception
            ' A failure answers True without caching, so the next call tries again. Treating the
            ' failure as design mode keeps setters from changing the control and keeps
            ' StartRuntime from registering.
            Return True
        End Try

        ' Cached only after the check has completed without an exception.
        m_DesignModeHasBeenChecked = True
        Return m_InDesignMode
    End Function

#End Region

#Region "    OTHER PRIVATE PROCEDURES"

    ''' <summary>
    ''' Fills 16 bytes, the exact length the Guid constructor requires, from the cryptographic
    ''' random number generator, then stores the Guid's string form. The rest of the class only
    ''' tests whether this string is empty and passes it on.
    ''' </summary>
    Private Sub CreateNewGUID()
        'Generate a truly unique, secure and dynamic GUID
        Dim byteGUID(15) As Byte 'must be 16 for new GUID
        ' The Guid(Byte()) constructor throws ArgumentException for any array length other than
        ' 16.
        Dim myRNG As New System.Security.Cryptography.RNGCryptoServiceProvider()
        myRNG.GetBytes(byteGUID)
        ' Disposed directly after its single use.
        myRNG.Dispose()
        Dim guid As New Guid(byteGUID)
        m_InstanceGUID = guid.ToString()
    End Sub

    ''' <summary>
    ''' Entry point for updates through ControlUpdateDelegate. It discards every update until
    ''' StartRuntime has registered at least once.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        If m_InRuntime = False Then Exit Sub

        SetValues(FullTagPath, Value, Quality, TimeStamp)
    End Sub

    ''' <summary>
    ''' Control.Invoke is synchronous: the caller waits until SetFinalValues has finished on the UI
    ''' thread. If the handle has not been created yet or the control is disposed, Invoke throws,
    ''' the update is not applied here, and the path goes to AddRefreshTag instead.
    ''' </summary>
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        Try
            'Use Delegate to call setvalue of this control on correct thread
            Invoke(delegateCallback, FullTagPath, Value, Quality, TimeStamp)
        Catch ex As Exception
            'App may be closing...Mark tag for refresh
            AddRefreshTag(FullTagPath)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the UI thread. It first classifies Value by its exact runtime type into one typed
    ''' local and sets ValueDataType; Nothing or an unrecognised type such as Decimal or DateTime
    ''' turns Quality False. Each of the eleven bindings whose path equals FullTagPath is then
    ''' updated on its own, so one path bound to several properties updates them all from the same
    ''' update. The Is comparisons match exact types only, so a boxed Int64 takes the Long branch
    ''' even when its number would fit in Integer.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        Dim ValueDataType As UpdateDataTypes
        Dim ValueDoubleFloat As Double
        Dim ValueSingleFloat As Single
        Dim ValueSByteInteger As SByte
        Dim ValueByteInteger As Byte
        Dim ValueShortInteger As Short
        Dim ValueUShortInteger As UShort
        Dim ValueIntegerNumber As Integer
        Dim ValueUIntegerNumber As UInteger
        Dim ValueLongInteger As Long
        Dim ValueULongInteger As ULong
        Dim ValueLogicalDiscrete As Boolean
        Dim ValueTextString As String

        'Get Value type and populate data type variables
        If Quality Then
            ' A good-quality Nothing is downgraded here, so every matching binding applies its
            ' fallback.
            If Value Is Nothing Then
                'Empty OPC Value - Force Bad Quality
                Quality = False
            ElseIf Value.GetType Is GetType(Double) Then
                'Double
                ValueDataType = UpdateDataTypes.DoubleFloat
                ' Each branch unboxes into its own local, and the later sections read only the
                ' local that matches ValueDataType.
                ValueDoubleFloat = CDbl(Value)
            ElseIf Value.GetType Is GetType(Integer) Then
                'Integer
                ValueDataType = UpdateDataTypes.IntegerNumber
                ValueIntegerNumber = CInt(Value)
            ElseIf Value.GetType Is GetType(Boolean) Then
                'Boolean
                ValueDataType = UpdateDataTypes.LogicalDiscrete
                ValueLogicalDiscrete = CBool(Value)
            ElseIf Value.GetType Is GetType(String) Then
                'String
                ValueDataType = UpdateDataTypes.TextString
                ValueTextString = CStr(Value)
            ElseIf Value.GetType Is GetType(Long) Then
                'Long
                ValueDataType = UpdateDataTypes.LongInteger
                ValueLongInteger = CLng(Value)
            ElseIf Value.GetType Is GetType(ULong) Then
                'ULong
                ValueDataType = UpdateDataTypes.ULongInteger
                ValueULongInteger = CULng(Value)
            ElseIf Value.GetType Is GetType(UInteger) Then
                'UInteger
                ValueDataType = UpdateDataTypes.UIntegerNumber
                ValueUIntegerNumber = CUInt(Value)
            ElseIf Value.GetType Is GetType(Short) Then
                'Short
                ValueDataType = UpdateDataTypes.ShortInteger
                ValueShortInteger = CShort(Value)
            ElseIf Value.GetType Is GetType(UShort) Then
                'UShort
                ValueDataType = UpdateDataTypes.UShortInteger
                ValueUShortInteger = CUShort(Value)
            ElseIf Value.GetType Is GetType(SByte) Then
                'SByte
                ValueDataType = UpdateDataTypes.SByteInteger
                ValueSByteInteger = CSByte(Value)
            ElseIf Value.GetType Is GetType(Byte) Then
                'Byte
                ValueDataType = UpdateDataTypes.ByteInteger
                ValueByteInteger = CByte(Value)
            ElseIf Value.GetType Is GetType(Single) Then
                'Single
                ValueDataType = UpdateDataTypes.SingleFloat
                ValueSingleFloat = CSng(Value)
            Else
                'Unknown, treat like bad quality
                Quality = False
            End If
        End If

        'EnableSetValue section
        If m_ValueTagPath = FullTagPath Then
            'Disable setting of value for specified tag
            m_EnableSetValue = False

            'Then Adjust control paramters
            If Quality = True Then
                ' Each numeric type is narrowed with CInt, which rounds half to even: 2.5 gives 2
                ' and 3.5 gives 4. A ULong, UInteger or Long outside Integer range overflows, and
                ' the Catch applies the fallback position.
                Dim ValueParameterInt As Integer
                Try
                    'Save values and quality for GetValue if needed
                    m_LastValueValue = Value
                    ' These are recorded before conversion, and each Case sets m_LastValueDataType
                    ' before it assigns, so a value whose assignment throws still has its type
                    ' used by later write-backs.
                    m_LastValueQuality = True
                    Select Case ValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            m_LastValueDataType = UpdateDataTypes.DoubleFloat
                            ValueParameterInt = CInt(ValueDoubleFloat)
                            ' A position outside Minimum..Maximum makes the ScrollBar throw
                            ' instead of clamping. With Maximum 100, for example, the value 150
                            ' ends in the Catch and shows the fallback position.
                            Me.Value = ValueParameterInt

                        Case UpdateDataTypes.IntegerNumber
                            m_LastValueDataType = UpdateDataTypes.IntegerNumber
                            ValueParameterInt = ValueIntegerNumber
                            Me.Value = ValueParameterInt

                        Case UpdateDataTypes.LogicalDiscrete
                            m_LastValueDataType = UpdateDataTypes.LogicalDiscrete
                            If ValueLogicalDiscrete Then
                                ' Boolean True becomes position 1 and False becomes 0.
                                ValueParameterInt = 1
                            Else
                                ValueParameterInt = 0
                            End If
                            Me.Value = ValueParameterInt

                        Case UpdateDataTypes.TextString
                            m_LastValueDataType = UpdateDataTypes.TextString
                            ' IsNumeric accepts forms such as "3.7" that Convert.ToInt32 rejects
                            ' with FormatException, so such a string ends in the Catch; "42" gives
                            ' 42. Any other non-empty text gives 1, and an empty string gives 0.
                            If IsNumeric(ValueTextString) Then
                                ValueParameterInt = Convert.ToInt32(ValueTextString)
                            Else
                                If ValueTextString <> "" Then
                                    ValueParameterInt = 1
                                Else
                                    ValueParameterInt = 0
                                End If
                            End If
                            Me.Value = ValueParameterInt

                        Case UpdateDataTypes.LongInteger
                            m_LastValueDataType = UpdateDataTypes.LongInteger
                            ' For example, a Long value of 40 becomes 40; a value above
                            ' Integer.MaxValue overflows into the Catch.
                            ValueParameterInt = CInt(ValueLongInteger)
                            Me.Value = ValueParameterInt

                        Case UpdateDataTypes.ULongInteger
                            m_LastValueDataType = UpdateDataTypes.ULongInteger
                            ValueParameterInt = CInt(ValueULongInteger)
                            Me.Value = ValueParameterInt

                        Case UpdateDataTypes.UIntegerNumber
                            m_LastValueDataType = UpdateDataTypes.UIntegerNumber
                            ValueParameterInt = CInt(ValueUIntegerNumber)
                            Me.Value = ValueParameterInt

                        Case UpdateDataTypes.ShortInteger
                            m_LastValueDataType = UpdateDataTypes.ShortInteger
                            ' Short, UShort, SByte and Byte widen to Integer implicitly and cannot
                            ' overflow, although they can still fall outside the scroll range.
                            ValueParameterInt = ValueShortInteger
                            Me.Value = ValueParameterInt

                        Case UpdateDataTypes.UShortInteger
                            m_LastValueDataType = UpdateDataTypes.UShortInteger
                            ValueParameterInt = ValueUShortInteger
                            Me.Value = ValueParameterInt

                        Case UpdateDataTypes.SByteInteger
                            m_LastValueDataType = UpdateDataTypes.SByteInteger
                            ValueParameterInt = ValueSByteInteger
                            Me.Value = ValueParameterInt

                        Case UpdateDataTypes.ByteInteger
                            m_LastValueDataType = UpdateDataTypes.ByteInteger
                            ValueParameterInt = ValueByteInteger
                            Me.Value = ValueParameterInt

                        Case UpdateDataTypes.SingleFloat
                            m_LastValueDataType = UpdateDataTypes.SingleFloat
                            ' Single values round half to even through CInt, just as Double values
                            ' do.
                            ValueParameterInt = CInt(ValueSingleFloat)
                            Me.Value = ValueParameterInt

                        Case Else

                    End Select

                Catch ex As Exception
                    ' A conversion or range failure shows the fallback position; the gate is
                    ' restored after this block either way.
                    Me.Value = m_ValueBadQualityValue
                End Try

            Else
                'Save values and quality for GetValue if needed
                m_LastValueValue = Value
                ' A bad-quality update leaves m_LastValueDataType unchanged, so later write-backs
                ' keep the last good type.
                m_LastValueQuality = False

                ' Must lie within the current range; otherwise the ScrollBar throws out of
                ' SetFinalValues and the bindings below are not updated.
                Me.Value = m_ValueBadQualityValue
            End If

            'ReEnable setting value from control
            m_EnableSetValue = True

        End If

        ' Uses the same conversions as the Value section but records nothing for write-back. The
        ' ScrollBar lowers Minimum and Value itself when the new Maximum falls below them.
        If m_MaximumTagPath = FullTagPath Then
            'Then Adjust control paramters
            If Quality = True Then
                Dim ValueParameterInt As Integer
                Try
                    Select Case ValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' For example, a Double of 99.5 rounds half to even and becomes
                            ' Maximum 100.
                            ValueParameterInt = CInt(ValueDoubleFloat)
                            Me.Maximum = ValueParameterInt

                        Case UpdateDataTypes.IntegerNumber
                            ValueParameterInt = ValueIntegerNumber
                            Me.Maximum = ValueParameterInt

                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogicalDiscrete Then
                                ValueParameterInt = 1
                            Else
                                ValueParameterInt = 0
                            End If
                            ' A Boolean tag gives Maximum 1 or 0. With 0 the range shrinks to 0..0
                            ' if Minimum is 0.
                            Me.Maximum = ValueParameterInt

                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueTextString) Then
                                ' A fractional numeric string throws FormatException here and
                                ' leads to the fallback Maximum.
                                ValueParameterInt = Convert.ToInt32(ValueTextString)
                            Else
                                If ValueTextString <> "" Then
                                    ValueParameterInt = 1
                                Else
                                    ValueParameterInt = 0
                                End If
                            End If
                            Me.Maximum = ValueParameterInt

                        Case UpdateDataTypes.LongInteger
                            ValueParameterInt = CInt(ValueLongInteger)
                            Me.Maximum = ValueParameterInt

                        Case UpdateDataTypes.ULongInteger
                            ' A ULong above Integer.MaxValue overflows and falls back to
                            ' m_MaximumBadQualityValue.
                            ValueParameterInt = CInt(ValueULongInteger)
                            Me.Maximum = ValueParameterInt

                        Case UpdateDataTypes.UIntegerNumber
                            ValueParameterInt = CInt(ValueUIntegerNumber)
                            Me.Maximum = ValueParameterInt

                        Case UpdateDataTypes.ShortInteger
                            ValueParameterInt = ValueShortInteger
                            Me.Maximum = ValueParameterInt

                        Case UpdateDataTypes.UShortInteger
                            ValueParameterInt = ValueUShortInteger
                            Me.Maximum = ValueParameterInt

                        Case UpdateDataTypes.SByteInteger
                            ValueParameterInt = ValueSByteInteger
                            Me.Maximum = ValueParameterInt

                        Case UpdateDataTypes.ByteInteger
                            ValueParameterInt = ValueByteInteger
                            Me.Maximum = ValueParameterInt

                        Case UpdateDataTypes.SingleFloat
                            ValueParameterInt = CInt(ValueSingleFloat)
                            Me.Maximum = ValueParameterInt

                        Case Else

                    End Select

                Catch ex As Exception
                    ' Conversion failures land here; the ScrollBar Maximum setter itself adjusts
                    ' Minimum instead of throwing.
                    Me.Maximum = m_MaximumBadQualityValue
                End Try

            Else
                Me.Maximum = m_MaximumBadQualityValue
            End If
        End If

        ' Mirrors the Maximum section. The ScrollBar raises Maximum and Value itself when the new
        ' Minimum exceeds them.
        If m_MinimumTagPath = FullTagPath Then
            'Then Adjust control paramters
            If Quality = True Then
                Dim ValueParameterInt As Integer
                Try
                    Select Case ValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' For example, -0.5 rounds half to even to 0.
                            ValueParameterInt = CInt(ValueDoubleFloat)
                            Me.Minimum = ValueParameterInt

                        Case UpdateDataTypes.IntegerNumber
                            ValueParameterInt = ValueIntegerNumber
                            Me.Minimum = ValueParameterInt

                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogicalDiscrete Then
                                ValueParameterInt = 1
                            Else
                                ValueParameterInt = 0
                            End If
                            Me.Minimum = ValueParameterInt

                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueTextString) Then
                                ' For example, "10" parses to Minimum 10, while "abc" gives 1 and
                                ' an empty string gives 0.
                                ValueParameterInt = Convert.ToInt32(ValueTextString)
                            Else
                                If ValueTextString <> "" Then
                                    ValueParameterInt = 1
                                Else
                                    ValueParameterInt = 0
                                End If
                            End If
                            Me.Minimum = ValueParameterInt

                        Case UpdateDataTypes.LongInteger
                            ValueParameterInt = CInt(ValueLongInteger)
                            Me.Minimum = ValueParameterInt

                        Case UpdateDataTypes.ULongInteger
                            ValueParameterInt = CInt(ValueULongInteger)
                            Me.Minimum = ValueParameterInt

                        Case UpdateDataTypes.UIntegerNumber
                            ValueParameterInt = CInt(ValueUIntegerNumber)
                            Me.Minimum = ValueParameterInt

                        Case UpdateDataTypes.ShortInteger
                            ValueParameterInt = ValueShortInteger
                            Me.Minimum = ValueParameterInt

                        Case UpdateDataTypes.UShortInteger
                            ValueParameterInt = ValueUShortInteger
                            Me.Minimum = ValueParameterInt

                        Case UpdateDataTypes.SByteInteger
                            ValueParameterInt = ValueSByteInteger
                            Me.Minimum = ValueParameterInt

                        Case UpdateDataTypes.ByteInteger
                            ValueParameterInt = ValueByteInteger
                            Me.Minimum = ValueParameterInt

                        Case UpdateDataTypes.SingleFloat
                            ValueParameterInt = CInt(ValueSingleFloat)
                            Me.Minimum = ValueParameterInt

                        Case Else

                    End Select

                Catch ex As Exception
                    ' Falls back when conversion throws.
                    Me.Minimum = m_MinimumBadQualityValue
                End Try

            Else
                Me.Minimum = m_MinimumBadQualityValue
            End If
        End If

        ' Showing the timestamp takes priority over quality. If the timestamp format throws, Text
        ' keeps its previous contents, because that Catch is empty.
        If m_TextTagPath = FullTagPath Then
            'Then Adjust control paramters
            If m_TextShowTimeStamp Then
                Try
                    ' TimeStamp is formatted with the current culture's separators for the pattern
                    ' characters.
                    Me.Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception
                End Try
            ElseIf Quality = True Then
                Try
                    Select Case ValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' For example, 3.14159 with "0.000" gives "3.142"; Single values use
                            ' the same float pattern.
                            Me.Text = ValueDoubleFloat.ToString(m_TextFormatFloat)

                        Case UpdateDataTypes.IntegerNumber
                            Me.Text = ValueIntegerNumber.ToString(m_TextFormatInteger)

                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogicalDiscrete Then
                                Me.Text = m_TextFormatBooleanTrue
                            Else
                                Me.Text = m_TextFormatBooleanFalse
                            End If

                        Case UpdateDataTypes.TextString
                            ' {0} in m_TextFormatString is replaced by the string; a pattern with
                            ' no {0} ignores the value.
                            Me.Text = String.Format(m_TextFormatString, ValueTextString)

                        Case UpdateDataTypes.LongInteger
                            ' All integer types share m_TextFormatInteger, so "0" prints -5 as
                            ' "-5".
                            Me.Text = ValueLongInteger.ToString(m_TextFormatInteger)

                        Case UpdateDataTypes.ULongInteger
                            Me.Text = ValueULongInteger.ToString(m_TextFormatInteger)

                        Case UpdateDataTypes.UIntegerNumber
                            Me.Text = ValueUIntegerNumber.ToString(m_TextFormatInteger)

                        Case UpdateDataTypes.ShortInteger
                            Me.Text = ValueShortInteger.ToString(m_TextFormatInteger)

                        Case UpdateDataTypes.UShortInteger
                            Me.Text = ValueUShortInteger.ToString(m_TextFormatInteger)

                        Case UpdateDataTypes.SByteInteger
                            Me.Text = ValueSByteInteger.ToString(m_TextFormatInteger)

                        Case UpdateDataTypes.ByteInteger
                            Me.Text = ValueByteInteger.ToString(m_TextFormatInteger)

                        Case UpdateDataTypes.SingleFloat
                            Me.Text = ValueSingleFloat.ToString(m_TextFormatFloat)

                        Case Else

                    End Select

                Catch ex As Exception
                    ' Reached when a format pattern makes ToString or String.Format throw.
                    Me.Text = m_TextBadQualityText
                End Try

            Else
                Me.Text = m_TextBadQualityText
            End If
        End If

        ' Numbers count as true when non-zero, through VB's implicit conversion to Boolean, so 0.0
        ' is false and -3 is true. Strings count as true when non-empty, so "0" and "False" both
        ' count as true here, unlike the Value section, where "0" parses as zero.
        If m_EnabledTagPath = FullTagPath Then
            'Then Adjust control paramters
            If Quality = True Then
                Try
                    Select Case ValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' The implicit Double-to-Boolean conversion treats any non-zero value,
                            ' including 0.001, as true.
                            If ValueDoubleFloat Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.IntegerNumber
                            If ValueIntegerNumber Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogicalDiscrete Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.TextString
                            ' Only the empty string counts as false; no parsing takes place.
                            If ValueTextString <> "" Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.LongInteger
                            If ValueLongInteger Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.ULongInteger
                            If ValueULongInteger Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUIntegerNumber Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.ShortInteger
                            If ValueShortInteger Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.UShortInteger
                            If ValueUShortInteger Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.SByteInteger
                            If ValueSByteInteger Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.ByteInteger
                            If ValueByteInteger Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case UpdateDataTypes.SingleFloat
                            If ValueSingleFloat Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If

                        Case Else

                    End Select

                Catch ex As Exception
                    ' Used if evaluating the value throws.
                    Me.Enabled = m_EnabledBadQualityEnabled
                End Try

            Else
                Me.Enabled = m_EnabledBadQualityEnabled
            End If
        End If

        ' Each branch computes Int(value * gain) + offset. Int floors toward negative infinity, so
        ' -2.5 with gain 1 gives -3. CInt then converts the Double result, and a result beyond
        ' Integer range overflows into the Catch.
        If m_Location_X_TagPath = FullTagPath Then
            'Then Adjust control paramters
            If Quality = True Then
                ' Non-Double types are widened to Double first, so a fractional gain applies
                ' before flooring.
                Dim ValueParameterDouble As Double
                Dim ValueParameterInt As Integer
                Try
                    Select Case ValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' For example, 12.7 with gain 2 and offset 10 gives Int(25.4) + 10 =
                            ' 35.
                            ValueParameterInt = CInt(Int(ValueDoubleFloat * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case UpdateDataTypes.IntegerNumber
                            ValueParameterDouble = ValueIntegerNumber
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogicalDiscrete Then
                                ValueParameterDouble = 1
                            Else
                                ValueParameterDouble = 0
                            End If
                            ' A Boolean becomes 0 or 1 before scaling, so True with gain 50 places
                            ' the control at offset + 50.
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueTextString) Then
                                ValueParameterDouble = Convert.ToDouble(ValueTextString)
                            Else
                                If ValueTextString <> "" Then
                                    ValueParameterDouble = 1
                                Else
                                    ValueParameterDouble = 0
                                End If
                            End If
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case UpdateDataTypes.LongInteger
                            ValueParameterDouble = ValueLongInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case UpdateDataTypes.ULongInteger
                            ' A ULong is widened to Double before scaling; any result outside
                            ' Integer range still overflows in CInt.
                            ValueParameterDouble = ValueULongInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case UpdateDataTypes.UIntegerNumber
                            ValueParameterDouble = ValueUIntegerNumber
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case UpdateDataTypes.ShortInteger
                            ValueParameterDouble = ValueShortInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case UpdateDataTypes.UShortInteger
                            ValueParameterDouble = ValueUShortInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case UpdateDataTypes.SByteInteger
                            ValueParameterDouble = ValueSByteInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case UpdateDataTypes.ByteInteger
                            ValueParameterDouble = ValueByteInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case UpdateDataTypes.SingleFloat
                            ' The Single is promoted to Double when it is multiplied by the Double
                            ' gain.
                            ValueParameterInt = CInt(Int(ValueSingleFloat * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = ValueParameterInt

                        Case Else

                    End Select

                Catch ex As Exception
                    ' Falls back to the fixed X position when conversion or the Left assignment
                    ' throws.
                    Me.Left = m_Location_X_BadQualityPosition
                End Try

            Else
                Me.Left = m_Location_X_BadQualityPosition
            End If
        End If

        ' Same scaling rule as X, applied to Top.
        If m_Location_Y_TagPath = FullTagPath Then
            'Then Adjust control paramters
            If Quality = True Then
                Dim ValueParameterDouble As Double
                Dim ValueParameterInt As Integer
                Try
                    Select Case ValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' For example, 7.9 with gain 1 and offset 0 gives Int(7.9) = 7, not 8.
                            ValueParameterInt = CInt(Int(ValueDoubleFloat * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case UpdateDataTypes.IntegerNumber
                            ValueParameterDouble = ValueIntegerNumber
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogicalDiscrete Then
                                ValueParameterDouble = 1
                            Else
                                ValueParameterDouble = 0
                            End If
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueTextString) Then
                                ' Fractional strings parse here, so "2.5" with gain 4 gives 10.
                                ValueParameterDouble = Convert.ToDouble(ValueTextString)
                            Else
                                If ValueTextString <> "" Then
                                    ValueParameterDouble = 1
                                Else
                                    ValueParameterDouble = 0
                                End If
                            End If
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case UpdateDataTypes.LongInteger
                            ValueParameterDouble = ValueLongInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case UpdateDataTypes.ULongInteger
                            ValueParameterDouble = ValueULongInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case UpdateDataTypes.UIntegerNumber
                            ValueParameterDouble = ValueUIntegerNumber
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case UpdateDataTypes.ShortInteger
                            ValueParameterDouble = ValueShortInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case UpdateDataTypes.UShortInteger
                            ValueParameterDouble = ValueUShortInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case UpdateDataTypes.SByteInteger
                            ValueParameterDouble = ValueSByteInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case UpdateDataTypes.ByteInteger
                            ValueParameterDouble = ValueByteInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case UpdateDataTypes.SingleFloat
                            ValueParameterInt = CInt(Int(ValueSingleFloat * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = ValueParameterInt

                        Case Else

                    End Select

                Catch ex As Exception
                    ' Falls back to the fixed Y position.
                    Me.Top = m_Location_Y_BadQualityPosition
                End Try

            Else
                Me.Top = m_Location_Y_BadQualityPosition
            End If
        End If

        ' Same scaling rule, applied to Width.
        If m_Size_Width_TagPath = FullTagPath Then
            'Then Adjust control paramters
            If Quality = True Then
                Dim ValueParameterDouble As Double
                Dim ValueParameterInt As Integer
                Try
                    Select Case ValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' For example, 50 with gain 3 and offset 20 gives 170.
                            ValueParameterInt = CInt(Int(ValueDoubleFloat * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case UpdateDataTypes.IntegerNumber
                            ValueParameterDouble = ValueIntegerNumber
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogicalDiscrete Then
                                ValueParameterDouble = 1
                            Else
                                ValueParameterDouble = 0
                            End If
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueTextString) Then
                                ' Fractional strings parse here, as they do in the Location
                                ' sections.
                                ValueParameterDouble = Convert.ToDouble(ValueTextString)
                            Else
                                If ValueTextString <> "" Then
                                    ValueParameterDouble = 1
                                Else
                                    ValueParameterDouble = 0
                                End If
                            End If
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case UpdateDataTypes.LongInteger
                            ValueParameterDouble = ValueLongInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case UpdateDataTypes.ULongInteger
                            ValueParameterDouble = ValueULongInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case UpdateDataTypes.UIntegerNumber
                            ValueParameterDouble = ValueUIntegerNumber
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case UpdateDataTypes.ShortInteger
                            ValueParameterDouble = ValueShortInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case UpdateDataTypes.UShortInteger
                            ValueParameterDouble = ValueUShortInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case UpdateDataTypes.SByteInteger
                            ValueParameterDouble = ValueSByteInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case UpdateDataTypes.ByteInteger
                            ValueParameterDouble = ValueByteInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case UpdateDataTypes.SingleFloat
                            ValueParameterInt = CInt(Int(ValueSingleFloat * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = ValueParameterInt

                        Case Else

                    End Select

                Catch ex As Exception
                    ' Falls back to the fixed width.
                    Me.Width = m_Size_Width_BadQualityWidth
                End Try

            Else
                Me.Width = m_Size_Width_BadQualityWidth
            End If
        End If

        ' Same scaling rule, applied to Height.
        If m_Size_Height_TagPath = FullTagPath Then
            'Then Adjust control paramters
            If Quality = True Then
                Dim ValueParameterDouble As Double
                Dim ValueParameterInt As Integer
                Try
                    Select Case ValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' For example, 0.8 with gain 20 gives Int(16.0) = 16, or slightly less
                            ' if the product rounds below 16.
                            ValueParameterInt = CInt(Int(ValueDoubleFloat * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case UpdateDataTypes.IntegerNumber
                            ValueParameterDouble = ValueIntegerNumber
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogicalDiscrete Then
                                ValueParameterDouble = 1
                            Else
                                ValueParameterDouble = 0
                            End If
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueTextString) Then
                                ValueParameterDouble = Convert.ToDouble(ValueTextString)
                            Else
                                If ValueTextString <> "" Then
                                    ValueParameterDouble = 1
                                Else
                                    ValueParameterDouble = 0
                                End If
                            End If
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case UpdateDataTypes.LongInteger
                            ValueParameterDouble = ValueLongInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case UpdateDataTypes.ULongInteger
                            ValueParameterDouble = ValueULongInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case UpdateDataTypes.UIntegerNumber
                            ValueParameterDouble = ValueUIntegerNumber
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case UpdateDataTypes.ShortInteger
                            ValueParameterDouble = ValueShortInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case UpdateDataTypes.UShortInteger
                            ValueParameterDouble = ValueUShortInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case UpdateDataTypes.SByteInteger
                            ValueParameterDouble = ValueSByteInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case UpdateDataTypes.ByteInteger
                            ValueParameterDouble = ValueByteInteger
                            ValueParameterInt = CInt(Int(ValueParameterDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case UpdateDataTypes.SingleFloat
                            ValueParameterInt = CInt(Int(ValueSingleFloat * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = ValueParameterInt

                        Case Else

                    End Select

                Catch ex As Exception
                    ' Falls back to the fixed height.
                    Me.Height = m_Size_Height_BadQualityHeight
                End Try

            Else
                Me.Height = m_Size_Height_BadQualityHeight
            End If
        End If

        ' Uses the same order as Text: a timestamp first, then a formatted value, then the
        ' fallback. Unlike Text, a string value is stored as it is, with no format pattern.
        If m_TagTagPath = FullTagPath Then
            'Then Adjust control paramters
            If m_TagShowTimeStamp Then
                Try
                    ' A failing format leaves Tag as it was, because the Catch is empty.
                    Me.Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception
                End Try
            ElseIf Quality = True Then
                Try
                    Select Case ValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' For example, 0.5 with "0.000" stores "0.500".
                            Me.Tag = ValueDoubleFloat.ToString(m_TagFormatFloat)

                        Case UpdateDataTypes.IntegerNumber
                            Me.Tag = ValueIntegerNumber.ToString(m_TagFormatInteger)

                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogicalDiscrete Then
                                Me.Tag = m_TagFormatBooleanTrue
                            Else
                                Me.Tag = m_TagFormatBooleanFalse
                            End If

                        Case UpdateDataTypes.TextString
                            ' Stored without any pattern; there is no Tag counterpart of
                            ' TextOPCSystemsFormatString.
                            Me.Tag = ValueTextString

                        Case UpdateDataTypes.LongInteger
                            Me.Tag = ValueLongInteger.ToString(m_TagFormatInteger)

                        Case UpdateDataTypes.ULongInteger
                            Me.Tag = ValueULongInteger.ToString(m_TagFormatInteger)

                        Case UpdateDataTypes.UIntegerNumber
                            Me.Tag = ValueUIntegerNumber.ToString(m_TagFormatInteger)

                        Case UpdateDataTypes.ShortInteger
                            Me.Tag = ValueShortInteger.ToString(m_TagFormatInteger)

                        Case UpdateDataTypes.UShortInteger
                            Me.Tag = ValueUShortInteger.ToString(m_TagFormatInteger)

                        Case UpdateDataTypes.SByteInteger
                            Me.Tag = ValueSByteInteger.ToString(m_TagFormatInteger)

                        Case UpdateDataTypes.ByteInteger
                            Me.Tag = ValueByteInteger.ToString(m_TagFormatInteger)

                        Case UpdateDataTypes.SingleFloat
                            Me.Tag = ValueSingleFloat.ToString(m_TagFormatFloat)

                        Case Else

                    End Select

                Catch ex As Exception
                    ' Reached when ToString throws for a format pattern.
                    Me.Tag = m_TagBadQualityText
                End Try

            Else
                Me.Tag = m_TagBadQualityText
            End If
        End If

        ' Uses the same truth rules as Enabled: non-zero numbers and non-empty strings count as
        ' true, and m_VisibleOnTrue sets the polarity.
        If m_VisibleTagPath = FullTagPath Then
            'Then Adjust control paramters
            If Quality = True Then
                Try
                    Select Case ValueDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' The implicit Double-to-Boolean conversion makes any non-zero value
                            ' true.
                            If ValueDoubleFloat Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.IntegerNumber
                            If ValueIntegerNumber Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueLogicalDiscrete Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.TextString
                            ' A string of "0" still counts as true, because only emptiness is
                            ' tested.
                            If ValueTextString <> "" Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.LongInteger
                            If ValueLongInteger Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.ULongInteger
                            If ValueULongInteger Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUIntegerNumber Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.ShortInteger
                            If ValueShortInteger Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.UShortInteger
                            If ValueUShortInteger Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.SByteInteger
                            If ValueSByteInteger Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.ByteInteger
                            If ValueByteInteger Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case UpdateDataTypes.SingleFloat
                            If ValueSingleFloat Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If

                        Case Else

                    End Select

                Catch ex As Exception
                    ' Used if evaluating the value throws.
                    Me.Visible = m_VisibleBadQualityVisible
                End Try

            Else
                Me.Visible = m_VisibleBadQualityVisible
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the list in a fixed order: Value, Maximum, Minimum, Text, Enabled, X, Y, Width,
    ''' Height, Tag, Visible. The array grows by one element for each non-empty path. With no
    ''' bindings it returns a zero-length array, which StartRuntime checks before registering.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        ' An upper bound of -1 declares an empty array, so GetLength(0) starts at 0.
        Dim tagPaths(-1) As String  'size and initialize
        If m_ValueTagPath <> "" Then
            'add tag to array
            ReDim Preserve tagPaths(tagPaths.GetLength(0))
            ' ReDim Preserve to the old length adds one slot, and the new element sits at length -
            ' 1; for example, after two paths the length is 2 and the second path is at index 1.
            tagPaths(tagPaths.GetLength(0) - 1) = m_ValueTagPath
        End If

        If m_MaximumTagPath <> "" Then
            'add tag to array
            ReDim Preserve tagPaths(tagPaths.GetLength(0))
            tagPaths(tagPaths.GetLength(0) - 1) = m_MaximumTagPath
        End If

        If m_MinimumTagPath <> "" Then
            'add tag to array
            ReDim Preserve tagPaths(tagPaths.GetLength(0))
            tagPaths(tagPaths.GetLength(0) - 1) = m_MinimumTagPath
        End If

        If m_TextTagPath <> "" Then
            'add tag to array
            ReDim Preserve tagPaths(tagPaths.GetLength(0))
            tagPaths(tagPaths.GetLength(0) - 1) = m_TextTagPath
        End If

        If m_EnabledTagPath <> "" Then
            'add tag to array
            ReDim Preserve tagPaths(tagPaths.GetLength(0))
            tagPaths(tagPaths.GetLength(0) - 1) = m_EnabledTagPath
        End If

        If m_Location_X_TagPath <> "" Then
            'add tag to array
            ReDim Preserve tagPaths(tagPaths.GetLength(0))
            tagPaths(tagPaths.GetLength(0) - 1) = m_Location_X_TagPath
        End If

        If m_Location_Y_TagPath <> "" Then
            'add tag to array
            ReDim Preserve tagPaths(tagPaths.GetLength(0))
            tagPaths(tagPaths.GetLength(0) - 1) = m_Location_Y_TagPath
        End If

        If m_Size_Width_TagPath <> "" Then
            'add tag to array
            ReDim Preserve tagPaths(tagPaths.GetLength(0))
            tagPaths(tagPaths.GetLength(0) - 1) = m_Size_Width_TagPath
        End If

        If m_Size_Height_TagPath <> "" Then
            'add tag to array
            ReDim Preserve tagPaths(tagPaths.GetLength(0))
            tagPaths(tagPaths.GetLength(0) - 1) = m_Size_Height_TagPath
        End If

        If m_TagTagPath <> "" Then
            'add tag to array
            ReDim Preserve tagPaths(tagPaths.GetLength(0))
            tagPaths(tagPaths.GetLength(0) - 1) = m_TagTagPath
        End If

        If m_VisibleTagPath <> "" Then
            'add tag to array
            ReDim Preserve tagPaths(tagPaths.GetLength(0))
            tagPaths(tagPaths.GetLength(0) - 1) = m_VisibleTagPath
        End If

        ' Shared paths are not merged, so the array can hold up to eleven entries, some repeated.
        Return tagPaths
    End Function

#End Region

#Region "    CONTROL PROCEDURES"

    ''' <summary>
    ''' WinForms raises Scroll for each step of a drag and again for EndScroll, so one drag can
    ''' write several times. e.NewValue is the position about to be applied. By mouse or keyboard it
    ''' stays between Minimum and Maximum - LargeChange + 1, which is 0..91 with the default Maximum
    ''' 100 and LargeChange 10.
    ''' </summary>
    Private Sub OPCControlsHScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Me.Scroll
        ' Blocks writes while SetFinalValues is applying a Value update and after a path change
        ' until the first update arrives.
        If Not m_EnableSetValue = True Then Exit Sub
        ' The write-back flag and a non-empty Value path are both required; And evaluates both
        ' sides.
        If m_SetValue And m_ValueTagPath <> "" Then
            Dim AttemptWrite As Boolean = False
            ' These one-element arrays are the form WriteTags takes for a single tag.
            Dim TagPaths(0) As String
            TagPaths(0) = m_ValueTagPath
            Dim TagValues(0) As Object
            Try
                ' Converts to the type of the last good update, so the tag receives the type it
                ' last reported. The narrowing assignments rely on implicit conversion: a position
                ' that does not fit, such as 300 for Byte or -1 for UInteger, throws into the
                ' empty Catch, and nothing is written.
                Select Case m_LastValueDataType
                    Case UpdateDataTypes.DoubleFloat
                        Dim ValueDoubleFloat As Double
                        ' The Integer position widens to Double exactly, so 42 is sent as 42.0.
                        ValueDoubleFloat = e.NewValue
                        TagValues(0) = ValueDoubleFloat
                        AttemptWrite = True

                    Case UpdateDataTypes.IntegerNumber
                        Dim ValueIntegerNumber As Integer
                        ValueIntegerNumber = e.NewValue
                        TagValues(0) = ValueIntegerNumber
                        AttemptWrite = True

                    Case UpdateDataTypes.LogicalDiscrete
                        Dim ValueLogicalDiscrete As Boolean
                        ' Any positive position writes True; zero or a negative position writes
                        ' False.
                        If e.NewValue > 0 Then
                            ValueLogicalDiscrete = True
                            TagValues(0) = ValueLogicalDiscrete
                            AttemptWrite = True
                        Else
                            ValueLogicalDiscrete = False
                            TagValues(0) = ValueLogicalDiscrete
                            AttemptWrite = True
                        End If

                    Case UpdateDataTypes.TextString
                        Dim ValueTextString As String
                        ' Written as decimal digits: 42 becomes "42", which the Value section
                        ' parses back to 42 on the next update.
                        ValueTextString = e.NewValue.ToString
                        TagValues(0) = ValueTextString
                        AttemptWrite = True

                    Case UpdateDataTypes.LongInteger
                        Dim ValueLongInteger As Long
                        ValueLongInteger = e.NewValue
                        TagValues(0) = ValueLongInteger
                        AttemptWrite = True

                    Case UpdateDataTypes.ULongInteger
                        Dim ValueULongInteger As ULong
                        ' A negative position throws OverflowException here, so nothing is
                        ' written.
                        ValueULongInteger = e.NewValue
                        TagValues(0) = ValueULongInteger
                        AttemptWrite = True

                    Case UpdateDataTypes.UIntegerNumber
                        Dim ValueUIntegerNumber As UInteger
                        ValueUIntegerNumber = e.NewValue
                        TagValues(0) = ValueUIntegerNumber
                        AttemptWrite = True

                    Case UpdateDataTypes.ShortInteger
                        Dim ValueShortInteger As Short
                        ValueShortInteger = e.NewValue
                        TagValues(0) = ValueShortInteger
                        AttemptWrite = True

                    Case UpdateDataTypes.UShortInteger
                        Dim ValueUShortInteger As UShort
                        ValueUShortInteger = e.NewValue
                        TagValues(0) = ValueUShortInteger
                        AttemptWrite = True

                    Case UpdateDataTypes.SByteInteger
                        Dim ValueSByteInteger As SByte
                        ' Positions above 127 or below -128 overflow for SByte, so no write
                        ' occurs.
                        ValueSByteInteger = e.NewValue
                        TagValues(0) = ValueSByteInteger
                        AttemptWrite = True

                    Case UpdateDataTypes.ByteInteger
                        Dim ValueByteInteger As Byte
                        ValueByteInteger = e.NewValue
                        TagValues(0) = ValueByteInteger
                        AttemptWrite = True

                    Case UpdateDataTypes.SingleFloat
                        Dim ValueSingleFloat As Single
                        ' The Integer position converts to Single; positions in normal scroll
                        ' ranges keep their exact value.
                        ValueSingleFloat = e.NewValue
                        TagValues(0) = ValueSingleFloat
                        AttemptWrite = True

                    ' Covers NotSet, before any good update on the Value path, and sends a Double.
                    Case Else
                        Dim ValueDoubleFloat As Double
                        ValueDoubleFloat = e.NewValue
                        TagValues(0) = ValueDoubleFloat
                        AttemptWrite = True

                End Select

                If AttemptWrite Then
                    ' Read at each write, so toggling the operator-event setting takes effect on
                    ' the next scroll.
                    If m_SetValueOperatorEvent Then
                        Dim Description(0) As String
                        Dim Priority(0) As Integer
                        Dim Group(0) As String
                        Description(0) = m_SetValueOperatorEventDescription
                        Priority(0) = m_SetValueOperatorEventPriority
                        Group(0) = m_SetValueOperatorEventGroup
                        ' The longer overload receives one-element description, priority and group
                        ' arrays that line up with TagPaths and TagValues.
                        WriteTags(TagPaths, TagValues, False, Nothing, True, Description, Priority, Group, "", "")
                    Else
                        ' The plain overload sends only the paths and values.
                        WriteTags(TagPaths, TagValues, "", "")
                    End If
                End If

            Catch ex As Exception
                'Error converting value to scroll value
            End Try
        End If
    End Sub


#End Region


End Class
