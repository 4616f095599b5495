''' <summary>
''' Binds a vertical scroll bar's position, limits, text, enabled state, location, size, Tag and
''' visibility to tag paths, and can write the operator's scroll position back to the Value path.
''' Every property setter stores its setting and calls StartRuntime, which gathers all non-empty
''' paths through ListOfTagPaths and passes them to AddControlGUID with the instance id and
''' ControlUpdateDelegate. Incoming updates enter through UpdateValues, and SetValues marshals them
''' onto the control's thread. SetFinalValues classifies each value once and applies it to every
''' property whose path matches, using that property's bad-quality setting when quality is bad or a
''' conversion fails. The Scroll handler writes back in the data type last received on the Value
''' path, and m_EnableSetValue holds it off from a change of that path until the next update for it.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(Windows.Forms.VScrollBar))> _
Public Class OPCControlsVScrollBar
    Inherits System.Windows.Forms.VScrollBar
    ''' <summary>
    ''' Random id built by CreateNewGUID during Init. StartRuntime does nothing while it is empty.
    ''' Once set it goes to AddControlGUID with every registration, together with the path list and
    ''' ControlUpdateDelegate.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Set only by StartRuntime, after at least one path has been passed to AddControlGUID, and
    ''' never cleared in this class. UpdateValues drops every update while it is False, so nothing
    ''' reaches SetFinalValues before the first registration.
    ''' </summary>
    Private m_InRuntime As Boolean

    'DataType Setups
    Private m_SetValue As Boolean = False
    ''' <summary>
    ''' When True, the Scroll handler uses the WriteTags overload that also takes the description,
    ''' priority and group held in the three fields below, each wrapped in a one-element array.
    ''' </summary>
    Private m_SetValueOperatorEvent As Boolean = False
    Private m_SetValueOperatorEventDescription As String = ""
    Private m_SetValueOperatorEventPriority As Integer = 0
    Private m_SetValueOperatorEventGroup As String = "Operator Events"
    ''' <summary>
    ''' Write gate for the Scroll handler. Init sets it True, so writes are possible as soon as the
    ''' control is built. The Value block of SetFinalValues closes it while it moves the bar and
    ''' opens it again afterwards, whatever the quality.
    ''' </summary>
    Private m_EnableSetValue As Boolean = False

    'ValueOpcSystems_Tag Properties
    Private m_ValueTagPath As String = ""
    ''' <summary>
    ''' Position applied when the Value path reports bad quality, an unsupported type, or a value
    ''' whose conversion or assignment throws. Outside the designer it is also applied at once when
    ''' the Value path changes.
    ''' </summary>
    Private m_ValueBadQualityValue As Integer = 0

    'MaximumOpcSystems_Tag Properties
    Private m_MaximumTagPath As String = ""
    ''' <summary>
    ''' Fallback Maximum for the same cases as the Value fallback. The default of 100 matches the
    ''' scroll bar's own default Maximum, so an unbound or failing limit looks like an untouched
    ''' control.
    ''' </summary>
    Private m_MaximumBadQualityValue As Integer = 100

    'MinimumOpcSystems_Tag Properties
    Private m_MinimumTagPath As String = ""
    ''' <summary>
    ''' Fallback Minimum, used like the Maximum fallback. The default of 0 matches the scroll bar's
    ''' own default Minimum.
    ''' </summary>
    Private m_MinimumBadQualityValue As Integer = 0

    'Text Properties
    Private m_TextTagPath As String = ""
    Private m_TextBadQualityText As String = "?????"
    Private m_TextFormatFloat As String = "0.000"
    Private m_TextFormatInteger As String = "0"
    Private m_TextFormatBooleanTrue As String = "True"
    Private m_TextFormatBooleanFalse As String = "False"
    Private m_TextFormatString As String = "{0}"
    ''' <summary>
    ''' When True, Text shows the update's timestamp, formatted with the next field, in place of the
    ''' value. The timestamp is shown whatever the quality.
    ''' </summary>
    Private m_TextShowTimeStamp As Boolean
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    'Last Value saved
    Private m_LastValueDataType As UpdateDataTypes = UpdateDataTypes.NotSet
    ''' <summary>
    ''' Raw value and quality of the most recent Value-path update, recorded by SetFinalValues
    ''' before any conversion.
    ''' </summary>
    Private m_LastValueValue As Object
    Private m_LastValueQuality As Boolean

    ''' <summary>
    ''' A good value counts as true when it is nonzero or, for strings, nonempty. The control is
    ''' enabled when that truth is True and m_EnabledOnTrue is True, or when both are False.
    ''' Otherwise it is disabled, and it takes m_EnabledBadQualityEnabled on bad quality.
    ''' </summary>
    Private m_EnabledTagPath As String = ""
    Private m_EnabledBadQualityEnabled As Boolean = True
    Private m_EnabledOnTrue As Boolean = True

    ''' <summary>
    ''' Left is computed as CInt(Int(value * Gain) + Offset). Int floors before the offset is added,
    ''' so value 3.14 with gain 10 and offset 5 gives Int(31.4) + 5 = 36.
    ''' </summary>
    Private m_Location_X_TagPath As String = ""
    Private m_Location_X_BadQualityPosition As Integer = 0
    Private m_Location_X_Gain As Double = 1
    Private m_Location_X_Offset As Integer = 0

    ''' <summary>
    ''' Top uses the same formula. Int rounds toward negative infinity, so value -0.25 with gain 10
    ''' and offset 5 gives Int(-2.5) + 5 = -3 + 5 = 2.
    ''' </summary>
    Private m_Location_Y_TagPath As String = ""
    Private m_Location_Y_BadQualityPosition As Integer = 0
    Private m_Location_Y_Gain As Double = 1
    Private m_Location_Y_Offset As Integer = 0

    ''' <summary>
    ''' Width uses the same gain and offset formula. The fallback of 16 is applied on bad quality,
    ''' when a conversion fails, and when the Width path changes at runtime.
    ''' </summary>
    Private m_Size_Width_TagPath As String = ""
    Private m_Size_Width_BadQualityWidth As Integer = 16
    Private m_Size_Width_Gain As Double = 1
    Private m_Size_Width_Offset As Integer = 0

    ''' <summary>
    ''' Height uses the same gain and offset formula. The fallback of 100 is applied on bad quality,
    ''' when a conversion fails, and when the Height path changes at runtime.
    ''' </summary>
    Private m_Size_Height_TagPath As String = ""
    Private m_Size_Height_BadQualityHeight As Integer = 100
    Private m_Size_Height_Gain As Double = 1
    Private m_Size_Height_Offset As Integer = 0

    ''' <summary>
    ''' Formats for the control's Tag, used as the Text formats are, except that a String value is
    ''' stored exactly as received with no pattern applied.
    ''' </summary>
    Private m_TagTagPath As String = ""
    Private m_TagBadQualityText As String = "?????"
    Private m_TagFormatFloat As String = "0.000"
    Private m_TagFormatInteger As String = "0"
    Private m_TagFormatBooleanTrue As String = "True"
    Private m_TagFormatBooleanFalse As String = "False"
    Private m_TagShowTimeStamp As Boolean
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    ''' <summary>
    ''' Visibility follows the same truth rule as Enabled: nonzero or nonempty counts as true. The
    ''' result is compared with m_VisibleOnTrue, and m_VisibleBadQualityVisible applies on bad
    ''' quality.
    ''' </summary>
    Private m_VisibleTagPath As String = ""
    Private m_VisibleBadQualityVisible As Boolean = True
    Private m_VisibleOnTrue As Boolean = True

    ''' <summary>
    ''' Signature that SetValues passes to Control.Invoke. The object array built there must list
    ''' path, value, quality and timestamp in this order, or Invoke fails to bind the arguments.
    ''' </summary>
    Public Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
    ''' <summary>
    ''' Created once per instance, so every marshaled update reuses the same delegate to
    ''' SetFinalValues.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)

    ''' <summary>
    ''' Passed to AddControlGUID by each StartRuntime call. It points at UpdateValues, so updates
    ''' delivered through it reach that method first.
    ''' </summary>
    Private ControlUpdateDelegate As New DelegateControlUpdateValues(AddressOf UpdateValues)

    ''' <summary>
    ''' Cache for IsInDesignMode. The first successful check stores its answer in m_InDesignMode,
    ''' and every later call returns that answer without asking LicenseManager again.
    ''' </summary>
    Private m_DesignModeHasBeenChecked As Boolean = False
    Private m_InDesignMode As Boolean = False

    ''' <summary>
    ''' InitializeComponent runs before Init. Init then creates the id and opens the write gate, and
    ''' its StartRuntime call registers only the paths already set by that point.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        Init()
    End Sub
    ''' <summary>
    ''' The getter always returns True and the setter discards its argument. Assigning False
    ''' therefore has no effect, and the designer always shows the default of True.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("SyncConnection property always enabled."), _
    System.ComponentModel.DefaultValueAttribute(True)> _
    Public Property SyncConnection() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(False), _
    System.ComponentModel.Description("Enable Setting Value of ValueOPCSystems_Tag with Value on VScrollBar Value Change")> _
    Public Property ValueOPCSystemsSetValue() As Boolean
        Get
            Return m_SetValue
        End Get
        Set(ByVal Value As Boolean)
            ' Takes effect on the next Scroll event. The setter does not call StartRuntime,
            ' because it does not change which paths are bound.
            m_SetValue = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Enable Operator Event"), _
    System.ComponentModel.DefaultValueAttribute(False)> _
    Public Property SetValueOperatorEvent() As Boolean
        Get
            Return m_SetValueOperatorEvent
        End Get
        Set(ByVal Value As Boolean)
            ' The four operator-event settings are read only when the Scroll handler writes, so a
            ' change applies from the next write onward.
            m_SetValueOperatorEvent = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(""), _
    System.ComponentModel.Description("Description for Operator Event")> _
    Public Property SetValueOperatorEventDescription() As String
        Get
            Return m_SetValueOperatorEventDescription
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventDescription = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Priority for Operator Event"), _
    System.ComponentModel.DefaultValueAttribute(0)> _
    Public Property SetValueOperatorEventPriority() As Integer
        Get
            Return m_SetValueOperatorEventPriority
        End Get
        Set(ByVal Value As Integer)
            m_SetValueOperatorEventPriority = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Group Name for Operator Event"), _
    System.ComponentModel.DefaultValueAttribute("Operator Events")> _
    Public Property SetValueOperatorEventGroup() As String
        Get
            Return m_SetValueOperatorEventGroup
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventGroup = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(""), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for Value Property"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ValueOPCSystems_Tag() As String
        Get
            Return m_ValueTagPath
        End Get
        Set(ByVal value As String)
            ' Only a real change resets state: the write gate closes and, outside the designer,
            ' the bar jumps to its fallback position until the new path reports. The assignment
            ' goes through ScrollBar.Value, which throws ArgumentOutOfRangeException if the
            ' fallback lies outside the current Minimum to Maximum range.
            If value <> m_ValueTagPath Then
                'm_EnableSetValue = False causes the ValueOPCSystems_Tag to not udpate.
                m_EnableSetValue = False
                If Not IsDesignerHosted() Then Me.Value = m_ValueBadQualityValue
            End If
            m_ValueTagPath = value

            ' Called from every setter in this class, including the format and fallback setters.
            ' AddControlGUID receives the whole current path list each time, not only the path
            ' that changed.
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Value when OPC Systems Tag and Parameter for ValueOPCSystems_Tag has bad quality")> _
    Public Property ValueOPCSystemsBadQualityValue() As Integer
        Get
            Return m_ValueBadQualityValue
        End Get
        Set(ByVal value As Integer)
            ' The new fallback is not applied to the bar here. It takes effect at the next bad or
            ' failing Value update, or at the next change of the Value path.
            m_ValueBadQualityValue = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(""), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for Maximum Property"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property MaximumOPCSystems_Tag() As String
        Get
            Return m_MaximumTagPath
        End Get
        Set(ByVal value As String)
            If value <> m_MaximumTagPath Then
                ' Outside the designer, a real path change applies the fallback Maximum at once,
                ' so the limit from the old path is not left in place until the new path reports.
                If Not IsDesignerHosted() Then Me.Maximum = m_MaximumBadQualityValue
            End If
            m_MaximumTagPath = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute(100), _
        System.ComponentModel.Description("Maximum when OPC Systems Tag and Parameter for MaximumOPCSystems_Tag has bad quality")> _
    Public Property MaximumOPCSystemsBadQualityValue() As Integer
        Get
            Return m_MaximumBadQualityValue
        End Get
        Set(ByVal value As Integer)
            m_MaximumBadQualityValue = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Minimum Property"), _
        System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property MinimumOPCSystems_Tag() As String
        Get
            Return m_MinimumTagPath
        End Get
        Set(ByVal value As String)
            If value <> m_MinimumTagPath Then
                ' Same reset as for Maximum: a real change outside the designer applies the
                ' fallback Minimum at once.
                If Not IsDesignerHosted() Then Me.Minimum = m_MinimumBadQualityValue
            End If
            m_MinimumTagPath = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Minimum when OPC Systems Tag and Parameter for MinimumOPCSystems_Tag has bad quality")> _
    Public Property MinimumOPCSystemsBadQualityValue() As Integer
        Get
            Return m_MinimumBadQualityValue
        End Get
        Set(ByVal value As Integer)
            m_MinimumBadQualityValue = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Text Property"), _
        System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
Public Property TextOPCSystems_Tag() As String
        Get
            Return m_TextTagPath
        End Get
        Set(ByVal value As String)
            If value <> m_TextTagPath Then
                ' After a real change at runtime, Text shows the bad-quality text until the new
                ' path delivers a value.
                If Not IsDesignerHosted() Then Me.Text = m_TextBadQualityText
            End If
            m_TextTagPath = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute("?????"), _
        System.ComponentModel.Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality")> _
Public Property TextOPCSystemsBadQualityText() As String
        Get
            Return m_TextBadQualityText
        End Get
        Set(ByVal value As String)
            m_TextBadQualityText = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute("0.000"), _
        System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is a Float number")> _
Public Property TextOPCSystemsFormatFloat() As String
        Get
            Return m_TextFormatFloat
        End Get
        Set(ByVal value As String)
            ' The new format is used from the next Text update. The Text already shown is not
            ' reformatted, even though StartRuntime runs.
            m_TextFormatFloat = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute("0"), _
        System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is an Integer number")> _
Public Property TextOPCSystemsFormatInteger() As String
        Get
            Return m_TextFormatInteger
        End Get
        Set(ByVal value As String)
            m_TextFormatInteger = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute("True"), _
        System.ComponentModel.Description("Text to display when TextOPCSystems_Tag value is a Boolean and True")> _
Public Property TextOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TextFormatBooleanTrue
        End Get
        Set(ByVal value As String)
            m_TextFormatBooleanTrue = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute("False"), _
        System.ComponentModel.Description("Text to display when TextOPCSystems_Tag value is a Boolean and False")> _
Public Property TextOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TextFormatBooleanFalse
        End Get
        Set(ByVal value As String)
            m_TextFormatBooleanFalse = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute("{0}"), _
    System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text.")> _
    Public Property TextOPCSystemsFormatString() As String
        Get
            Return m_TextFormatString
        End Get
        Set(ByVal value As String)
            ' {0} is replaced with the received string, so the pattern "Tank {0} %" with "42"
            ' gives "Tank 42 %". Literal braces elsewhere must be doubled as {{ or }}, or
            ' String.Format throws and the Text block shows the bad-quality text.
            m_TextFormatString = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute(False), _
        System.ComponentModel.Description("Show Date and Time of value instead of value in Text property")> _
Public Property TextShowTimeStamp() As Boolean
        Get
            Return m_TextShowTimeStamp
        End Get
        Set(ByVal value As Boolean)
            ' The Text block checks this before quality, so turning it on shows the timestamp even
            ' for bad-quality updates and for unsupported value types.
            m_TextShowTimeStamp = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValueAttribute("MM/dd/yyyy HH:mm:ss.fff"), _
        System.ComponentModel.Description("Format of Date and Time of value when TextShowTimeStamp is set to True")> _
Public Property TextShowTimeStampFormat() As String
        Get
            Return m_TextShowTimeStampFormat
        End Get
        Set(ByVal value As String)
            ' A format string that DateTime.ToString rejects makes the Text block's timestamp
            ' branch throw. The empty Catch there then leaves Text unchanged.
            m_TextShowTimeStampFormat = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(""), _
    System.ComponentModel.Description("OPC Systems Tag and Parameter for Enabled Property"), _
    System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal value As String)
            If value <> m_EnabledTagPath Then
                ' At runtime a real path change applies the bad-quality Enabled state at once, so
                ' the old path's state does not remain.
                If Not IsDesignerHosted() Then Me.Enabled = m_EnabledBadQualityEnabled
            End If
            m_EnabledTagPath = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(True), _
        System.ComponentModel.Description("Enabled when EnabledOPCSystems_Tag Quality is Bad")> _
    Public Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get
            Return m_EnabledBadQualityEnabled
        End Get
        Set(ByVal value As Boolean)
            m_EnabledBadQualityEnabled = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(True), _
        System.ComponentModel.Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable VScrollBar when EnabledOPCSystems_Tag is False.")> _
    Public Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal value As Boolean)
            ' False inverts the mapping: a value of 0 or an empty string then enables the control,
            ' and any nonzero or nonempty value disables it.
            m_EnabledOnTrue = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Location.X Property"), _
        System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal value As String)
            If value <> m_Location_X_TagPath Then
                ' At runtime a real path change moves the control's Left to the fallback position
                ' at once.
                If Not IsDesignerHosted() Then Me.Left = m_Location_X_BadQualityPosition
            End If
            m_Location_X_TagPath = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad")> _
    Public Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_X_BadQualityPosition
        End Get
        Set(ByVal value As Integer)
            m_Location_X_BadQualityPosition = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(1.0), _
        System.ComponentModel.Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
    Public Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal value As Double)
            ' A gain of 0 pins Left at the offset for every good value, because Int(value * 0) is
            ' 0.
            m_Location_X_Gain = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
    Public Property Location_X_OPCSystemsOffset() As Integer
        Get
            Return m_Location_X_Offset
        End Get
        Set(ByVal value As Integer)
            m_Location_X_Offset = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Location.Y Property"), _
        System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal value As String)
            If value <> m_Location_Y_TagPath Then
                ' At runtime a real path change moves the control's Top to the fallback position
                ' at once.
                If Not IsDesignerHosted() Then Me.Top = m_Location_Y_BadQualityPosition
            End If
            m_Location_Y_TagPath = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad")> _
    Public Property Location_Y_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_Y_BadQualityPosition
        End Get
        Set(ByVal value As Integer)
            m_Location_Y_BadQualityPosition = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(1.0), _
        System.ComponentModel.Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
    Public Property Location_Y_OPCSystemsGain() As Double
        Get
            Return m_Location_Y_Gain
        End Get
        Set(ByVal value As Double)
            m_Location_Y_Gain = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
    Public Property Location_Y_OPCSystemsOffset() As Integer
        Get
            Return m_Location_Y_Offset
        End Get
        Set(ByVal value As Integer)
            m_Location_Y_Offset = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Size Width Property"), _
        System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal value As String)
            If value <> m_Size_Width_TagPath Then
                ' At runtime a real path change sets Width to the fallback at once.
                If Not IsDesignerHosted() Then Me.Width = m_Size_Width_BadQualityWidth
            End If
            m_Size_Width_TagPath = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(16), _
        System.ComponentModel.Description("Width when Size_Width_OPCSystems_Tag Quality is Bad")> _
    Public Property Size_Width_OPCSystemsBadQualityWidth() As Integer
        Get
            Return m_Size_Width_BadQualityWidth
        End Get
        Set(ByVal value As Integer)
            m_Size_Width_BadQualityWidth = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(1.0), _
        System.ComponentModel.Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
    Public Property Size_Width_OPCSystemsGain() As Double
        Get
            Return m_Size_Width_Gain
        End Get
        Set(ByVal value As Double)
            m_Size_Width_Gain = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
    Public Property Size_Width_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Width_Offset
        End Get
        Set(ByVal value As Integer)
            m_Size_Width_Offset = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Size Height Property"), _
        System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Size_Height_OPCSystems_Tag() As String
        Get
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal value As String)
            If value <> m_Size_Height_TagPath Then
                ' At runtime a real path change sets Height to the fallback at once.
                If Not IsDesignerHosted() Then Me.Height = m_Size_Height_BadQualityHeight
            End If
            m_Size_Height_TagPath = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(100), _
        System.ComponentModel.Description("Height when Size_Height_OPCSystems_Tag Quality is Bad")> _
    Public Property Size_Height_OPCSystemsBadQualityHeight() As Integer
        Get
            Return m_Size_Height_BadQualityHeight
        End Get
        Set(ByVal value As Integer)
            m_Size_Height_BadQualityHeight = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(1.0), _
        System.ComponentModel.Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
    Public Property Size_Height_OPCSystemsGain() As Double
        Get
            Return m_Size_Height_Gain
        End Get
        Set(ByVal value As Double)
            m_Size_Height_Gain = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(0), _
        System.ComponentModel.Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
    Public Property Size_Height_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Height_Offset
        End Get
        Set(ByVal value As Integer)
            m_Size_Height_Offset = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Tag Property"), _
        System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TagOPCSystems_Tag() As String
        Get
            Return m_TagTagPath
        End Get
        Set(ByVal value As String)
            If value <> m_TagTagPath Then
                ' At runtime a real path change stores the bad-quality text in the control's Tag
                ' at once.
                If Not IsDesignerHosted() Then Me.Tag = m_TagBadQualityText
            End If
            m_TagTagPath = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute("?????"), _
        System.ComponentModel.Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality")> _
    Public Property TagOPCSystemsBadQualityText() As String
        Get
            Return m_TagBadQualityText
        End Get
        Set(ByVal value As String)
            m_TagBadQualityText = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute("0.000"), _
        System.ComponentModel.Description("Format Tag to display when TagOPCSystems_Tag value is a Float number")> _
    Public Property TagOPCSystemsFormatFloat() As String
        Get
            Return m_TagFormatFloat
        End Get
        Set(ByVal value As String)
            m_TagFormatFloat = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute("0"), _
        System.ComponentModel.Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number")> _
    Public Property TagOPCSystemsFormatInteger() As String
        Get
            Return m_TagFormatInteger
        End Get
        Set(ByVal value As String)
            m_TagFormatInteger = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute("True"), _
        System.ComponentModel.Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True")> _
    Public Property TagOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TagFormatBooleanTrue
        End Get
        Set(ByVal value As String)
            m_TagFormatBooleanTrue = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute("False"), _
        System.ComponentModel.Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False")> _
    Public Property TagOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TagFormatBooleanFalse
        End Get
        Set(ByVal value As String)
            m_TagFormatBooleanFalse = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(False), _
        System.ComponentModel.Description("Show Date and Time of value instead of value in Tag property")> _
    Public Property TagShowTimeStamp() As Boolean
        Get
            Return m_TagShowTimeStamp
        End Get
        Set(ByVal value As Boolean)
            ' Like TextShowTimeStamp, but for Tag: when True, the timestamp replaces the value
            ' whatever the quality.
            m_TagShowTimeStamp = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute("MM/dd/yyyy HH:mm:ss.fff"), _
        System.ComponentModel.Description("Format of Date and Time of value when TagShowTimeStamp is set to True")> _
    Public Property TagShowTimeStampFormat() As String
        Get
            Return m_TagShowTimeStampFormat
        End Get
        Set(ByVal value As String)
            m_TagShowTimeStampFormat = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(""), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Visible Property"), _
        System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property VisibleOPCSystems_Tag() As String
        Get
            Return m_VisibleTagPath
        End Get
        Set(ByVal value As String)
            If value <> m_VisibleTagPath Then
                ' At runtime a real path change applies the bad-quality visibility at once, so a
                ' hidden control can reappear before the new path reports.
                If Not IsDesignerHosted() Then Me.Visible = m_VisibleBadQualityVisible
            End If
            m_VisibleTagPath = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(True), _
        System.ComponentModel.Description("Visible when VisibleOPCSystems_Tag Quality is Bad")> _
    Public Property VisibleOPCSystemsBadQualityVisible() As Boolean
        Get
            Return m_VisibleBadQualityVisible
        End Get
        Set(ByVal value As Boolean)
            m_VisibleBadQualityVisible = value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(True), _
        System.ComponentModel.Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show VScrollBar when VisibleOPCSystems_Tag is False.")> _
    Public Property VisibleOPCSystemsOnTrue() As Boolean
        Get
            Return m_VisibleOnTrue
        End Get
        Set(ByVal value As Boolean)
            ' False inverts the mapping, so a zero or empty value shows the control and any other
            ' value hides it.
            m_VisibleOnTrue = value
            StartRuntime()
        End Set
    End Property
    Private Sub Init()
        ' VB's = treats a Nothing string as equal to "", so the first call creates the id even
        ' though the field starts as Nothing.
        If m_InstanceGUID = "" Then CreateNewGUID()

        m_EnableSetValue = True
        StartRuntime()
    End Sub
    Private Sub StartRuntime()
        ' In the designer nothing is registered, and m_InRuntime is left False.
        If IsDesignerHosted() Then Exit Sub
        ' Setters that run before Init has created the id skip registration. Init calls this again
        ' once the id exists, so those paths are still registered.
        If m_InstanceGUID = "" Then Exit Sub

        Dim TagPaths() As String = ListOfTagPaths()
        ' With no bound paths, AddControlGUID is not called and m_InRuntime keeps its previous
        ' value.
        If TagPaths.GetLength(0) > 0 Then
            AddControlGUID(TagPaths, m_InstanceGUID, ControlUpdateDelegate)
            m_InRuntime = True
        End If
    End Sub
    ''' <summary>
    ''' Used by StartRuntime and by the tag-path setters to skip registration and the runtime resets
    ''' while a designer hosts the control.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function
    Friend Function IsInDesignMode() As Boolean
        If m_DesignModeHasBeenChecked Then Return m_InDesignMode
        Try
            ' LicenseManager.UsageMode reports Designtime while a designer is creating components,
            ' and Runtime otherwise.
            If System.ComponentModel.LicenseManager.UsageMode = ComponentModel.LicenseUsageMode.Designtime Then
                m_InDesignMode = True
            Else
                m_InDesignMode = False
            End If
        Catch ex As Exception
            ' A failed check counts as design mode but is not cached, so the next call tries
            ' again. Until a check succeeds, setters skip their resets and StartRuntime skips
            ' registration.
            Return True
        End Try
        m_DesignModeHasBeenChecked = True
        Return m_InDesignMode
    End Function
    Private Sub CreateNewGUID()
        Dim InstanceGUID As Guid

        ' The Guid constructor requires an array of exactly sixteen bytes and throws for any other
        ' length.
        Dim KeyBytes(15) As Byte

        Dim Generator As New System.Security.Cryptography.RNGCryptoServiceProvider()
        Generator.GetBytes(KeyBytes)
        ' The provider is released right after its single use. A new one is created on any later
        ' call.
        Generator.Dispose()
        InstanceGUID = New Guid(KeyBytes)

        ' Stored in the Guid's default 36-character form: 32 hex digits and four hyphens. This
        ' class only tests whether it is empty.
        m_InstanceGUID = InstanceGUID.ToString
    End Sub
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        ' Updates that arrive before StartRuntime has registered any path are dropped silently.
        If Not m_InRuntime Then Exit Sub
        SetValues(FullTagPath, Value, Quality, TimeStamp)
    End Sub
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        Try
            ' Invoke runs SetFinalValues synchronously on the thread that owns the control's
            ' handle, so every property change happens on that thread while the caller waits.
            Me.Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
        Catch ex As Exception
            ' Invoke throws when the control has no handle yet or has been disposed, and it
            ' rethrows exceptions that escape SetFinalValues. In each of these cases the path is
            ' passed to AddRefreshTag.
            AddRefreshTag(FullTagPath)
        End Try
    End Sub
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
        ' The property blocks below are independent. Each compares FullTagPath with its own path,
        ' so one update can drive several properties, and an update that matches no path changes
        ' nothing. Only the local that matches ValueUpdateDataType is filled; the others keep
        ' their defaults and are not read for that update.
        Dim ValueUpdateDataType As UpdateDataTypes
        Dim ValueBoolean As Boolean
        Dim ValueByte As Byte
        Dim ValueDouble As Double
        Dim ValueShort As Int16
        Dim ValueInteger As Int32
        Dim ValueLong As Int64
        Dim ValueSByte As SByte
        Dim ValueSingle As Single
        Dim ValueString As String
        Dim ValueUShort As UInt16
        Dim ValueUInteger As UInt32
        Dim ValueULong As UInt64
        ' Quality is a ByVal copy, so clearing it below affects only this call. A Nothing value,
        ' or a type outside the twelve checked, makes every matching property fall back to its
        ' bad-quality setting.
        If Quality Then
            If Value Is Nothing Then
                Quality = False
            Else
                ' Types are matched exactly by GetType, with no widening. A boxed Decimal, Char or
                ' Date therefore reaches the final Else and is treated as bad quality, even when
                ' the source reported good quality.
                If Value.GetType Is GetType(Double) Then
                    ValueUpdateDataType = UpdateDataTypes.DoubleFloat
                    ValueDouble = CType(Value, Double)
                ElseIf Value.GetType Is GetType(Int32) Then
                    ValueUpdateDataType = UpdateDataTypes.IntegerNumber
                    ValueInteger = CType(Value, Int32)
                ElseIf Value.GetType Is GetType(Boolean) Then
                    ValueUpdateDataType = UpdateDataTypes.LogicalDiscrete
                    ValueBoolean = CType(Value, Boolean)
                ElseIf Value.GetType Is GetType(String) Then
                    ValueUpdateDataType = UpdateDataTypes.TextString
                    ValueString = CType(Value, String)
                ElseIf Value.GetType Is GetType(Int64) Then
                    ValueUpdateDataType = UpdateDataTypes.LongInteger
                    ValueLong = CType(Value, Int64)
                ElseIf Value.GetType Is GetType(UInt64) Then
                    ValueUpdateDataType = UpdateDataTypes.ULongInteger
                    ValueULong = CType(Value, UInt64)
                ElseIf Value.GetType Is GetType(UInt32) Then
                    ValueUpdateDataType = UpdateDataTypes.UIntegerNumber
                    ValueUInteger = CType(Value, UInt32)
                ElseIf Value.GetType Is GetType(Int16) Then
                    ValueUpdateDataType = UpdateDataTypes.ShortInteger
                    ValueShort = CType(Value, Int16)
                ElseIf Value.GetType Is GetType(UInt16) Then
                    ValueUpdateDataType = UpdateDataTypes.UShortInteger
                    ValueUShort = CType(Value, UInt16)
                ElseIf Value.GetType Is GetType(SByte) Then
                    ValueUpdateDataType = UpdateDataTypes.SByteInteger
                    ValueSByte = CType(Value, SByte)
                ElseIf Value.GetType Is GetType(Byte) Then
                    ValueUpdateDataType = UpdateDataTypes.ByteInteger
                    ValueByte = CType(Value, Byte)
                ElseIf Value.GetType Is GetType(Single) Then
                    ValueUpdateDataType = UpdateDataTypes.SingleFloat
                    ValueSingle = CType(Value, Single)
                Else
                    Quality = False
                End If
            End If
        End If

        'Set Value
        If m_ValueTagPath = FullTagPath Then
            'm_EnableSetValue = False causes the ValueOPCSystems_Tag to not udpate.
            m_EnableSetValue = False
            If Quality Then
                Try
                    ' The raw value and quality, and the type inside each case, are recorded
                    ' before conversion. They are kept even when the conversion or the assignment
                    ' then throws and the Catch shows the fallback.
                    m_LastValueValue = Value
                    m_LastValueQuality = True
                    Dim newValue As Integer
                    Select Case ValueUpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            m_LastValueDataType = UpdateDataTypes.DoubleFloat
                            ' CInt rounds halves to the even neighbour: 2.5 becomes 2 and 3.5
                            ' becomes 4. A value outside the Int32 range throws OverflowException,
                            ' which the Catch below handles.
                            newValue = CInt(ValueDouble)
                            ' ScrollBar.Value throws ArgumentOutOfRangeException outside Minimum
                            ' to Maximum. With the default limits of 0 and 100, a received 150.0
                            ' becomes 150, the setter throws, and the bar shows
                            ' m_ValueBadQualityValue.
                            Me.Value = newValue
                        Case UpdateDataTypes.IntegerNumber
                            m_LastValueDataType = UpdateDataTypes.IntegerNumber
                            newValue = ValueInteger
                            Me.Value = newValue
                        Case UpdateDataTypes.LogicalDiscrete
                            m_LastValueDataType = UpdateDataTypes.LogicalDiscrete
                            ' True becomes position 1 and False position 0, both inside the
                            ' default range.
                            If ValueBoolean Then newValue = 1 Else newValue = 0
                            Me.Value = newValue
                        Case UpdateDataTypes.TextString
                            m_LastValueDataType = UpdateDataTypes.TextString
                            ' IsNumeric accepts "12.5", but Convert.ToInt32 accepts only whole
                            ' numbers, so "12.5" throws and the Catch applies the fallback. "12"
                            ' gives 12, an empty string gives 0, and any other text, such as
                            ' "abc", gives 1.
                            If IsNumeric(ValueString) Then

                                newValue = Convert.ToInt32(ValueString)

                            ElseIf ValueString = "" Then
                                newValue = 0
                            Else
                                newValue = 1
                            End If
                            Me.Value = newValue
                        Case UpdateDataTypes.LongInteger
                            m_LastValueDataType = UpdateDataTypes.LongInteger
                            newValue = CInt(ValueLong)
                            Me.Value = newValue
                        Case UpdateDataTypes.ULongInteger
                            m_LastValueDataType = UpdateDataTypes.ULongInteger
                            ' CInt on a UInt64 or UInt32 above 2,147,483,647 throws
                            ' OverflowException, and the Catch applies the fallback.
                            newValue = CInt(ValueULong)
                            Me.Value = newValue
                        Case UpdateDataTypes.UIntegerNumber
                            m_LastValueDataType = UpdateDataTypes.UIntegerNumber
                            newValue = CInt(ValueUInteger)
                            Me.Value = newValue
                        Case UpdateDataTypes.ShortInteger
                            m_LastValueDataType = UpdateDataTypes.ShortInteger
                            ' Int16, UInt16, SByte and Byte always fit in an Integer, so for these
                            ' cases only the range check of the Value setter can fail.
                            newValue = ValueShort
                            Me.Value = newValue
                        Case UpdateDataTypes.UShortInteger
                            m_LastValueDataType = UpdateDataTypes.UShortInteger
                            newValue = ValueUShort
                            Me.Value = newValue
                        Case UpdateDataTypes.SByteInteger
                            m_LastValueDataType = UpdateDataTypes.SByteInteger
                            newValue = ValueSByte
                            Me.Value = newValue
                        Case UpdateDataTypes.ByteInteger
                            m_LastValueDataType = UpdateDataTypes.ByteInteger
                            newValue = ValueByte
                            Me.Value = newValue
                        Case UpdateDataTypes.SingleFloat
                            m_LastValueDataType = UpdateDataTypes.SingleFloat
                            newValue = CInt(ValueSingle)
                            Me.Value = newValue
                    End Select
                Catch ex As Exception
                    Me.Value = m_ValueBadQualityValue
                End Try
            Else
                'Bad Quality
                m_LastValueValue = Value
                m_LastValueQuality = False
                ' A bad-quality update leaves m_LastValueDataType alone, so a later scroll still
                ' writes in the last good type.
                Me.Value = m_ValueBadQualityValue
            End If
            'm_EnableSetValue = True allows the ValueOPCSystems_Tag to be udpated.
            m_EnableSetValue = True
        End If

        'Set Maximum
        If m_MaximumTagPath = FullTagPath Then
            ' Uses the same type conversions as the Value block, but records nothing and leaves
            ' the write gate alone.
            If Quality Then
                Try
                    Dim newValue As Integer
                    Select Case ValueUpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            newValue = CInt(ValueDouble)
                            Me.Maximum = newValue
                        Case UpdateDataTypes.IntegerNumber
                            newValue = ValueInteger
                            Me.Maximum = newValue
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then newValue = 1 Else newValue = 0
                            Me.Maximum = newValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueString) Then

                                ' Same string rule as the Value block: "7" gives 7, "" gives 0,
                                ' "on" gives 1, and "7.5" throws into the Catch.
                                newValue = Convert.ToInt32(ValueString)

                            ElseIf ValueString = "" Then
                                newValue = 0
                            Else
                                newValue = 1
                            End If
                            Me.Maximum = newValue
                        Case UpdateDataTypes.LongInteger
                            newValue = CInt(ValueLong)
                            Me.Maximum = newValue
                        Case UpdateDataTypes.ULongInteger
                            newValue = CInt(ValueULong)
                            Me.Maximum = newValue
                        Case UpdateDataTypes.UIntegerNumber
                            newValue = CInt(ValueUInteger)
                            Me.Maximum = newValue
                        Case UpdateDataTypes.ShortInteger
                            newValue = ValueShort
                            Me.Maximum = newValue
                        Case UpdateDataTypes.UShortInteger
                            newValue = ValueUShort
                            Me.Maximum = newValue
                        Case UpdateDataTypes.SByteInteger
                            newValue = ValueSByte
                            Me.Maximum = newValue
                        Case UpdateDataTypes.ByteInteger
                            newValue = ValueByte
                            Me.Maximum = newValue
                        Case UpdateDataTypes.SingleFloat
                            newValue = CInt(ValueSingle)
                            Me.Maximum = newValue
                    End Select
                Catch ex As Exception
                    Me.Value = m_ValueBadQualityValue
                    Me.Maximum = m_MaximumBadQualityValue
                End Try
            Else
                'Bad Quality
                Me.Maximum = m_MaximumBadQualityValue
            End If
        End If

        'Set Minimum
        If m_MinimumTagPath = FullTagPath Then
            ' Mirrors the Maximum block: it writes Minimum and uses m_MinimumBadQualityValue for
            ' bad quality and failed conversions.
            If Quality Then
                Try
                    Dim newValue As Integer
                    Select Case ValueUpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            newValue = CInt(ValueDouble)
                            Me.Minimum = newValue
                        Case UpdateDataTypes.IntegerNumber
                            newValue = ValueInteger
                            Me.Minimum = newValue
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then newValue = 1 Else newValue = 0
                            Me.Minimum = newValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueString) Then

                                ' A fractional numeric string such as "0.5" passes IsNumeric, but
                                ' Convert.ToInt32 throws on it, so the Catch applies the fallback
                                ' Minimum.
                                newValue = Convert.ToInt32(ValueString)

                            ElseIf ValueString = "" Then
                                newValue = 0
                            Else
                                newValue = 1
                            End If
                            Me.Minimum = newValue
                        Case UpdateDataTypes.LongInteger
                            newValue = CInt(ValueLong)
                            Me.Minimum = newValue
                        Case UpdateDataTypes.ULongInteger
                            newValue = CInt(ValueULong)
                            Me.Minimum = newValue
                        Case UpdateDataTypes.UIntegerNumber
                            newValue = CInt(ValueUInteger)
                            Me.Minimum = newValue
                        Case UpdateDataTypes.ShortInteger
                            newValue = ValueShort
                            Me.Minimum = newValue
                        Case UpdateDataTypes.UShortInteger
                            newValue = ValueUShort
                            Me.Minimum = newValue
                        Case UpdateDataTypes.SByteInteger
                            newValue = ValueSByte
                            Me.Minimum = newValue
                        Case UpdateDataTypes.ByteInteger
                            newValue = ValueByte
                            Me.Minimum = newValue
                        Case UpdateDataTypes.SingleFloat
                            newValue = CInt(ValueSingle)
                            Me.Minimum = newValue
                    End Select
                Catch ex As Exception
                    Me.Value = m_ValueBadQualityValue
                    Me.Minimum = m_MinimumBadQualityValue
                End Try
            Else
                'Bad Quality
                Me.Minimum = m_MinimumBadQualityValue
            End If
        End If

        'Set Text
        If m_TextTagPath = FullTagPath Then
            ' The timestamp check comes before the quality check. With TextShowTimeStamp on, Text
            ' shows the time even for bad quality, and a format that throws leaves Text unchanged.
            If m_TextShowTimeStamp Then
                Try
                    Me.Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception
                End Try
            ElseIf Quality Then
                Try
                    Select Case ValueUpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' With the default "0.000", 3.14159 gives "3.142". Single values use
                            ' the same format.
                            Me.Text = ValueDouble.ToString(m_TextFormatFloat)
                        Case UpdateDataTypes.IntegerNumber
                            ' All eight integer types share m_TextFormatInteger. With the default
                            ' "0", 42 gives "42".
                            Me.Text = ValueInteger.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                Me.Text = m_TextFormatBooleanTrue
                            Else
                                Me.Text = m_TextFormatBooleanFalse
                            End If
                        Case UpdateDataTypes.TextString
                            ' The pattern "Level {0} m" with "5" gives "Level 5 m". A malformed
                            ' pattern throws a FormatException, which is caught below.
                            Me.Text = String.Format(m_TextFormatString, ValueString)
                        Case UpdateDataTypes.LongInteger
                            Me.Text = ValueLong.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.ULongInteger
                            Me.Text = ValueULong.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.UIntegerNumber
                            Me.Text = ValueUInteger.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.ShortInteger
                            Me.Text = ValueShort.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.UShortInteger
                            Me.Text = ValueUShort.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.SByteInteger
                            Me.Text = ValueSByte.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.ByteInteger
                            Me.Text = ValueByte.ToString(m_TextFormatInteger)
                        Case UpdateDataTypes.SingleFloat
                            Me.Text = ValueSingle.ToString(m_TextFormatFloat)
                    End Select
                Catch ex As Exception
                    ' Any formatting exception shows the bad-quality text, so Text never keeps a
                    ' stale value after a failed update.
                    Me.Text = m_TextBadQualityText
                End Try
            Else
                'Bad Quality
                Me.Text = m_TextBadQualityText
            End If
        End If

        'Set Enabled
        If m_EnabledTagPath = FullTagPath Then
            If Quality Then
                Try
                    Select Case ValueUpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Every numeric type counts any nonzero value as true: 0.0 applies Not
                            ' m_EnabledOnTrue, while 0.1 or -3 applies m_EnabledOnTrue.
                            If ValueDouble <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' Any nonempty string counts as true, including "0" and "False". Only
                            ' an empty string takes the other branch.
                            If ValueString <> "" Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                Me.Enabled = m_EnabledOnTrue
                            Else
                                Me.Enabled = Not m_EnabledOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' Assigning a Boolean to Enabled is not expected to throw. This Catch still
                    ' applies the bad-quality state so the block always ends in a defined state.
                    Me.Enabled = m_EnabledBadQualityEnabled
                End Try
            Else
                'Bad Quality
                Me.Enabled = m_EnabledBadQualityEnabled
            End If
        End If

        'Set Location.X
        If m_Location_X_TagPath = FullTagPath Then
            If Quality Then
                Try
                    ' rawValue is filled for each type and then scaled. The Double and Single
                    ' cases skip it and scale their own value directly.
                    Dim rawValue As Double
                    Dim newValue As Integer
                    Select Case ValueUpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Int floors before the offset is added, and CInt then converts the
                            ' sum. A result beyond the Int32 range throws into the Catch, which
                            ' restores the fallback position.
                            newValue = CInt(Int(ValueDouble * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                        Case UpdateDataTypes.IntegerNumber
                            rawValue = CDbl(ValueInteger)
                            newValue = CInt(Int(rawValue * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                        Case UpdateDataTypes.LogicalDiscrete
                            ' A Boolean scales as 1 or 0, so True places Left at Int(Gain) +
                            ' Offset and False places it at the offset alone.
                            If ValueBoolean Then rawValue = 1 Else rawValue = 0
                            newValue = CInt(Int(rawValue * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueString) Then

                                rawValue = Convert.ToDouble(ValueString)

                            ElseIf ValueString = "" Then
                                rawValue = 0
                            Else
                                rawValue = 1
                            End If
                            newValue = CInt(Int(rawValue * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                        Case UpdateDataTypes.LongInteger
                            rawValue = CDbl(ValueLong)
                            newValue = CInt(Int(rawValue * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                        Case UpdateDataTypes.ULongInteger
                            rawValue = CDbl(ValueULong)
                            newValue = CInt(Int(rawValue * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                        Case UpdateDataTypes.UIntegerNumber
                            rawValue = CDbl(ValueUInteger)
                            newValue = CInt(Int(rawValue * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                        Case UpdateDataTypes.ShortInteger
                            rawValue = CDbl(ValueShort)
                            newValue = CInt(Int(rawValue * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                        Case UpdateDataTypes.UShortInteger
                            rawValue = CDbl(ValueUShort)
                            newValue = CInt(Int(rawValue * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                        Case UpdateDataTypes.SByteInteger
                            rawValue = CDbl(ValueSByte)
                            newValue = CInt(Int(rawValue * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                        Case UpdateDataTypes.ByteInteger
                            rawValue = CDbl(ValueByte)
                            newValue = CInt(Int(rawValue * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                        Case UpdateDataTypes.SingleFloat
                            ' Single times Double gives a Double. 1.5 with gain 3 and offset 0
                            ' gives Int(4.5) = 4.
                            newValue = CInt(Int(ValueSingle * m_Location_X_Gain) + m_Location_X_Offset)
                            Me.Left = newValue
                    End Select
                Catch ex As Exception
                    Me.Left = m_Location_X_BadQualityPosition
                End Try
            Else
                'Bad Quality
                Me.Left = m_Location_X_BadQualityPosition
            End If
        End If

        'Set Location.Y
        If m_Location_Y_TagPath = FullTagPath Then
            ' Same conversions and formula as Location.X, applied to Top with the Y gain, offset
            ' and fallback.
            If Quality Then
                Try
                    Dim rawValue As Double
                    Dim newValue As Integer
                    Select Case ValueUpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            newValue = CInt(Int(ValueDouble * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                        Case UpdateDataTypes.IntegerNumber
                            rawValue = CDbl(ValueInteger)
                            newValue = CInt(Int(rawValue * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then rawValue = 1 Else rawValue = 0
                            newValue = CInt(Int(rawValue * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueString) Then

                                rawValue = Convert.ToDouble(ValueString)

                            ElseIf ValueString = "" Then
                                rawValue = 0
                            Else
                                rawValue = 1
                            End If
                            newValue = CInt(Int(rawValue * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                        Case UpdateDataTypes.LongInteger
                            rawValue = CDbl(ValueLong)
                            newValue = CInt(Int(rawValue * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                        Case UpdateDataTypes.ULongInteger
                            rawValue = CDbl(ValueULong)
                            newValue = CInt(Int(rawValue * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                        Case UpdateDataTypes.UIntegerNumber
                            rawValue = CDbl(ValueUInteger)
                            newValue = CInt(Int(rawValue * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                        Case UpdateDataTypes.ShortInteger
                            rawValue = CDbl(ValueShort)
                            newValue = CInt(Int(rawValue * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                        Case UpdateDataTypes.UShortInteger
                            rawValue = CDbl(ValueUShort)
                            newValue = CInt(Int(rawValue * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                        Case UpdateDataTypes.SByteInteger
                            rawValue = CDbl(ValueSByte)
                            newValue = CInt(Int(rawValue * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                        Case UpdateDataTypes.ByteInteger
                            rawValue = CDbl(ValueByte)
                            newValue = CInt(Int(rawValue * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                        Case UpdateDataTypes.SingleFloat
                            newValue = CInt(Int(ValueSingle * m_Location_Y_Gain) + m_Location_Y_Offset)
                            Me.Top = newValue
                    End Select
                Catch ex As Exception
                    Me.Top = m_Location_Y_BadQualityPosition
                End Try
            Else
                'Bad Quality
                Me.Top = m_Location_Y_BadQualityPosition
            End If
        End If

        'Set Size.Width
        If m_Size_Width_TagPath = FullTagPath Then
            ' Same conversions and formula as Location.X, applied to Width with the width gain,
            ' offset and fallback.
            If Quality Then
                Try
                    Dim rawValue As Double
                    Dim newValue As Integer
                    Select Case ValueUpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Value 40.0 with gain 2.5 and offset 10 gives Int(100.0) + 10 = 110.
                            newValue = CInt(Int(ValueDouble * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                        Case UpdateDataTypes.IntegerNumber
                            rawValue = CDbl(ValueInteger)
                            newValue = CInt(Int(rawValue * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then rawValue = 1 Else rawValue = 0
                            newValue = CInt(Int(rawValue * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueString) Then

                                rawValue = Convert.ToDouble(ValueString)

                            ElseIf ValueString = "" Then
                                rawValue = 0
                            Else
                                rawValue = 1
                            End If
                            newValue = CInt(Int(rawValue * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                        Case UpdateDataTypes.LongInteger
                            rawValue = CDbl(ValueLong)
                            newValue = CInt(Int(rawValue * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                        Case UpdateDataTypes.ULongInteger
                            rawValue = CDbl(ValueULong)
                            newValue = CInt(Int(rawValue * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                        Case UpdateDataTypes.UIntegerNumber
                            rawValue = CDbl(ValueUInteger)
                            newValue = CInt(Int(rawValue * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                        Case UpdateDataTypes.ShortInteger
                            rawValue = CDbl(ValueShort)
                            newValue = CInt(Int(rawValue * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                        Case UpdateDataTypes.UShortInteger
                            rawValue = CDbl(ValueUShort)
                            newValue = CInt(Int(rawValue * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                        Case UpdateDataTypes.SByteInteger
                            rawValue = CDbl(ValueSByte)
                            newValue = CInt(Int(rawValue * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                        Case UpdateDataTypes.ByteInteger
                            rawValue = CDbl(ValueByte)
                            newValue = CInt(Int(rawValue * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                        Case UpdateDataTypes.SingleFloat
                            newValue = CInt(Int(ValueSingle * m_Size_Width_Gain) + m_Size_Width_Offset)
                            Me.Width = newValue
                    End Select
                Catch ex As Exception
                    Me.Width = m_Size_Width_BadQualityWidth
                End Try
            Else
                'Bad Quality
                Me.Width = m_Size_Width_BadQualityWidth
            End If
        End If

        'Set Size.Height
        If m_Size_Height_TagPath = FullTagPath Then
            ' Same conversions and formula as Location.X, applied to Height with the height gain,
            ' offset and fallback.
            If Quality Then
                Try
                    Dim rawValue As Double
                    Dim newValue As Integer
                    Select Case ValueUpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Value 0.5 with gain 101 and offset 20 gives Int(50.5) + 20 = 70.
                            newValue = CInt(Int(ValueDouble * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                        Case UpdateDataTypes.IntegerNumber
                            rawValue = CDbl(ValueInteger)
                            newValue = CInt(Int(rawValue * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then rawValue = 1 Else rawValue = 0
                            newValue = CInt(Int(rawValue * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                        Case UpdateDataTypes.TextString
                            If IsNumeric(ValueString) Then

                                rawValue = Convert.ToDouble(ValueString)

                            ElseIf ValueString = "" Then
                                rawValue = 0
                            Else
                                rawValue = 1
                            End If
                            newValue = CInt(Int(rawValue * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                        Case UpdateDataTypes.LongInteger
                            rawValue = CDbl(ValueLong)
                            newValue = CInt(Int(rawValue * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                        Case UpdateDataTypes.ULongInteger
                            rawValue = CDbl(ValueULong)
                            newValue = CInt(Int(rawValue * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                        Case UpdateDataTypes.UIntegerNumber
                            rawValue = CDbl(ValueUInteger)
                            newValue = CInt(Int(rawValue * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                        Case UpdateDataTypes.ShortInteger
                            rawValue = CDbl(ValueShort)
                            newValue = CInt(Int(rawValue * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                        Case UpdateDataTypes.UShortInteger
                            rawValue = CDbl(ValueUShort)
                            newValue = CInt(Int(rawValue * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                        Case UpdateDataTypes.SByteInteger
                            rawValue = CDbl(ValueSByte)
                            newValue = CInt(Int(rawValue * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                        Case UpdateDataTypes.ByteInteger
                            rawValue = CDbl(ValueByte)
                            newValue = CInt(Int(rawValue * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                        Case UpdateDataTypes.SingleFloat
                            newValue = CInt(Int(ValueSingle * m_Size_Height_Gain) + m_Size_Height_Offset)
                            Me.Height = newValue
                    End Select
                Catch ex As Exception
                    Me.Height = m_Size_Height_BadQualityHeight
                End Try
            Else
                'Bad Quality
                Me.Height = m_Size_Height_BadQualityHeight
            End If
        End If

        'Set Tag
        If m_TagTagPath = FullTagPath Then
            ' Same rule as for Text: the timestamp takes precedence over both value and quality. A
            ' format that throws leaves Tag unchanged.
            If m_TagShowTimeStamp Then
                Try
                    Me.Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception
                End Try
            ElseIf Quality Then
                Try
                    Select Case ValueUpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            Me.Tag = ValueDouble.ToString(m_TagFormatFloat)
                        Case UpdateDataTypes.IntegerNumber
                            Me.Tag = ValueInteger.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                Me.Tag = m_TagFormatBooleanTrue
                            Else
                                Me.Tag = m_TagFormatBooleanFalse
                            End If
                        Case UpdateDataTypes.TextString
                            ' The string is stored as received. m_TextFormatString is not applied
                            ' to Tag, and there is no Tag counterpart to it.
                            Me.Tag = ValueString
                        Case UpdateDataTypes.LongInteger
                            Me.Tag = ValueLong.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ULongInteger
                            Me.Tag = ValueULong.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.UIntegerNumber
                            Me.Tag = ValueUInteger.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ShortInteger
                            Me.Tag = ValueShort.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.UShortInteger
                            Me.Tag = ValueUShort.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.SByteInteger
                            Me.Tag = ValueSByte.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ByteInteger
                            Me.Tag = ValueByte.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.SingleFloat
                            Me.Tag = ValueSingle.ToString(m_TagFormatFloat)
                    End Select
                Catch ex As Exception
                    ' Any formatting exception stores the bad-quality text, so Tag always holds a
                    ' String after a matching update.
                    Me.Tag = m_TagBadQualityText
                End Try
            Else
                'Bad Quality
                Me.Tag = m_TagBadQualityText
            End If
        End If

        'Set Visible
        If m_VisibleTagPath = FullTagPath Then
            If Quality Then
                Try
                    Select Case ValueUpdateDataType
                        Case UpdateDataTypes.DoubleFloat
                            ' Same truth rule as Enabled: 0.0 applies Not m_VisibleOnTrue, and any
                            ' other value applies m_VisibleOnTrue.
                            If ValueDouble <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.IntegerNumber
                            If ValueInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LogicalDiscrete
                            If ValueBoolean Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.TextString
                            ' Any nonempty string, "0" included, counts as true for visibility.
                            If ValueString <> "" Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.LongInteger
                            If ValueLong <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ULongInteger
                            If ValueULong <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UIntegerNumber
                            If ValueUInteger <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ShortInteger
                            If ValueShort <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.UShortInteger
                            If ValueUShort <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SByteInteger
                            If ValueSByte <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.ByteInteger
                            If ValueByte <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                        Case UpdateDataTypes.SingleFloat
                            If ValueSingle <> 0 Then
                                Me.Visible = m_VisibleOnTrue
                            Else
                                Me.Visible = Not m_VisibleOnTrue
                            End If
                    End Select
                Catch ex As Exception
                    ' The bad-quality visibility is also used if setting Visible throws.
                    Me.Visible = m_VisibleBadQualityVisible
                End Try
            Else
                'Bad Quality
                Me.Visible = m_VisibleBadQualityVisible
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the path list in a fixed order: Value, Maximum, Minimum, Text, Enabled, Location.X,
    ''' Location.Y, Width, Height, Tag, Visible. Empty paths are skipped and duplicates are kept. If
    ''' Value and Text are both "A" and Visible is "B", the result is {"A", "A", "B"}. With nothing
    ''' bound it is a zero-length array.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        'List of paths
        Dim TagPaths(-1) As String

        'Value
        If m_ValueTagPath <> "" Then ReDim Preserve TagPaths(TagPaths.GetLength(0)) : TagPaths(TagPaths.GetLength(0) - 1) = m_ValueTagPath

        'Maximum
        If m_MaximumTagPath <> "" Then ReDim Preserve TagPaths(TagPaths.GetLength(0)) : TagPaths(TagPaths.GetLength(0) - 1) = m_MaximumTagPath

        'Minimum
        If m_MinimumTagPath <> "" Then ReDim Preserve TagPaths(TagPaths.GetLength(0)) : TagPaths(TagPaths.GetLength(0) - 1) = m_MinimumTagPath

        'Text
        If m_TextTagPath <> "" Then ReDim Preserve TagPaths(TagPaths.GetLength(0)) : TagPaths(TagPaths.GetLength(0) - 1) = m_TextTagPath

        'Enabled
        If m_EnabledTagPath <> "" Then ReDim Preserve TagPaths(TagPaths.GetLength(0)) : TagPaths(TagPaths.GetLength(0) - 1) = m_EnabledTagPath

        'Location.X
        If m_Location_X_TagPath <> "" Then ReDim Preserve TagPaths(TagPaths.GetLength(0)) : TagPaths(TagPaths.GetLength(0) - 1) = m_Location_X_TagPath

        'Location.Y
        If m_Location_Y_TagPath <> "" Then ReDim Preserve TagPaths(TagPaths.GetLength(0)) : TagPaths(TagPaths.GetLength(0) - 1) = m_Location_Y_TagPath

        'Size.Width
        If m_Size_Width_TagPath <> "" Then ReDim Preserve TagPaths(TagPaths.GetLength(0)) : TagPaths(TagPaths.GetLength(0) - 1) = m_Size_Width_TagPath

        'Size.Height
        If m_Size_Height_TagPath <> "" Then ReDim Preserve TagPaths(TagPaths.GetLength(0)) : TagPaths(TagPaths.GetLength(0) - 1) = m_Size_Height_TagPath

        'Tag
        If m_TagTagPath <> "" Then ReDim Preserve TagPaths(TagPaths.GetLength(0)) : TagPaths(TagPaths.GetLength(0) - 1) = m_TagTagPath

        'Visible
        If m_VisibleTagPath <> "" Then ReDim Preserve TagPaths(TagPaths.GetLength(0)) : TagPaths(TagPaths.GetLength(0) - 1) = m_VisibleTagPath

        ' StartRuntime tests GetLength(0) > 0 on this result, so a zero-length array means nothing
        ' is registered.
        Return TagPaths
    End Function

    ''' <summary>
    ''' Codes that pick the conversion in SetFinalValues and the write type in the Scroll handler.
    ''' NotSet is only the starting value of m_LastValueDataType.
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

    ''' <summary>
    ''' Runs when the operator scrolls, and writes the new position to ValueOPCSystems_Tag. Nothing is
    ''' written while m_EnableSetValue is False. That lasts from a change of ValueOPCSystems_Tag
    ''' until the first update for the new path has passed through SetFinalValues. Any exception
    ''' inside is swallowed, whether from a narrowing conversion or from the write itself. The
    ''' scroll bar then keeps its position, nothing is written and no error is shown.
    ''' </summary>
    Private Sub OPCControlsVScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Me.Scroll
        ' Positions reported while the gate is closed are dropped, not queued, so the first scroll
        ' after the gate opens writes only its own position.
        If Not m_EnableSetValue Then
            Exit Sub
        End If
        'Write to ValueOPCSystems_Tag if SetValue is turned on
        If m_SetValue And Not m_ValueTagPath = "" Then
            Dim AttemptWrite As Boolean = False
            ' Copied so the write goes to the path in effect when the handler started.
            Dim ValueTagPath As String = m_ValueTagPath
            Dim ValueObject As Object
            Dim ValueDouble As Double
            Dim ValueInteger As Integer
            Dim ValueBoolean As Boolean
            Dim ValueString As String
            Dim ValueLong As Int64
            Dim ValueULong As UInt64
            Dim ValueUInteger As UInt32
            Dim ValueShort As Int16
            Dim ValueUShort As UInt16
            Dim ValueSByte As SByte
            Dim ValueByte As Byte
            Dim ValueSingle As Single

            Try
                Select Case m_LastValueDataType
                    Case UpdateDataTypes.DoubleFloat
                        ' e.NewValue is the Integer position the scroll is moving to. It widens to
                        ' Double without loss.
                        ValueDouble = e.NewValue
                        ValueObject = ValueDouble
                        AttemptWrite = True
                    Case UpdateDataTypes.IntegerNumber
                        ValueInteger = e.NewValue
                        ValueObject = ValueInteger
                        AttemptWrite = True
                    Case UpdateDataTypes.LogicalDiscrete
                        ' A positive position writes True, and 0 or a negative position writes
                        ' False. With Minimum set to -10, a position of -3 writes False.
                        If e.NewValue > 0 Then
                            ValueBoolean = True
                            ValueObject = ValueBoolean
                            AttemptWrite = True
                        Else
                            ValueBoolean = False
                            ValueObject = ValueBoolean
                            AttemptWrite = True
                        End If
                    Case UpdateDataTypes.TextString
                        ' Written as decimal text: position 42 becomes "42".
                        ValueString = e.NewValue.ToString
                        ValueObject = ValueString
                        AttemptWrite = True
                    Case UpdateDataTypes.LongInteger
                        ValueLong = e.NewValue
                        ValueObject = ValueLong
                        AttemptWrite = True
                    Case UpdateDataTypes.ULongInteger
                        ValueULong = CULng(e.NewValue)
                        ValueObject = ValueULong
                        AttemptWrite = True
                    Case UpdateDataTypes.UIntegerNumber
                        ValueUInteger = CUInt(e.NewValue)
                        ValueObject = ValueUInteger
                        AttemptWrite = True
                    Case UpdateDataTypes.ShortInteger
                        ValueShort = CShort(e.NewValue)
                        ValueObject = ValueShort
                        AttemptWrite = True
                    Case UpdateDataTypes.UShortInteger
                        ValueUShort = CUShort(e.NewValue)
                        ValueObject = ValueUShort
                        AttemptWrite = True
                    Case UpdateDataTypes.SByteInteger
                        ' CSByte, CByte, CShort, CUShort, CUInt and CULng throw OverflowException
                        ' when the position does not fit the target type. For example, 200 does not
                        ' fit an SByte and -1 does not fit a Byte or any unsigned type. The Catch
                        ' below then drops the write without any message.
                        ValueSByte = CSByte(e.NewValue)
                        ValueObject = ValueSByte
                        AttemptWrite = True
                    Case UpdateDataTypes.ByteInteger
                        ValueByte = CByte(e.NewValue)
                        ValueObject = ValueByte
                        AttemptWrite = True
                    Case UpdateDataTypes.SingleFloat
                        ' Integer to Single is exact for magnitudes up to 16,777,216. Larger
                        ' positions may be rounded.
                        ValueSingle = e.NewValue
                        ValueObject = ValueSingle
                        AttemptWrite = True
                    Case Else
                        ' NotSet lands here, so before any good Value update the position is
                        ' written as a Double.
                        ValueDouble = e.NewValue
                        ValueObject = ValueDouble
                        AttemptWrite = True
                End Select

                ' Every branch above sets AttemptWrite. So once the Select finishes without an
                ' exception, a write always follows.
                If AttemptWrite Then
                    ' WriteTags takes parallel arrays, so the single path and its value both sit
                    ' at index 0.
                    Dim TagPaths(0) As String
                    Dim ValueObjects(0) As Object
                    TagPaths(0) = ValueTagPath
                    ValueObjects(0) = ValueObject
                    If m_SetValueOperatorEvent Then
                        Dim OperatorEventDescriptions(0) As String
                        Dim OperatorEventPriorities(0) As Integer
                        Dim OperatorEventGroups(0) As String
                        OperatorEventDescriptions(0) = m_SetValueOperatorEventDescription
                        OperatorEventPriorities(0) = m_SetValueOperatorEventPriority
                        OperatorEventGroups(0) = m_SetValueOperatorEventGroup
                        ' The three operator-event arrays line up with TagPaths by index. Each
                        ' holds this control's description, priority and group at index 0, read at
                        ' the moment of the write.
                        WriteTags(TagPaths, ValueObjects, False, Nothing, True, OperatorEventDescriptions, OperatorEventPriorities, OperatorEventGroups, "", "")
                    Else
                        WriteTags(TagPaths, ValueObjects, "", "")
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub
End Class
