' Binds a Windows Forms status bar to live OPC Systems values, letting Text, Enabled, Left, Top,
' Width, Height, Tag and Visible each follow one tag path. Every OPC setter stores its setting and
' calls StartRuntime. Outside design mode, and once a path exists, StartRuntime hands
' ListOfTagPaths, a random instance id and the UpdateValues delegate to AddControlGUID. Updates
' then flow UpdateValues, SetValues (Invoke onto the control's thread), SetFinalValues, which
' types the value once and applies it to each property whose path matches. Failures fall back to
' per-property bad-quality settings.
Option Explicit On

Imports System.Drawing.Design
Imports System.Security.Cryptography
Imports OPCSystemsInterface

''' <summary>
''' Inherits StatusBar, so all ordinary status bar behaviour stays in place, and reuses the
''' StatusBar toolbox image through ToolboxBitmap; the members below only add the tag-driven
''' properties and the update path.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(StatusBar))> Public Class OPCControlsStatusBar
    Inherits StatusBar
#Region " Component Designer generated code "

    ''' <summary>
    ''' Order matters here: VB runs field initializers right after MyBase.New, so
    ''' ControlUpdateDelegate, delegateCallback and the design-mode cache fields already exist when
    ''' Init calls StartRuntime. No tag path is set yet at this point, so that first StartRuntime
    ''' finds an empty list and returns; the control only reaches AddControlGUID later, when a path
    ''' property is assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Init()
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed cleanup runs only on explicit disposal; when disposing is False this block is
        ' skipped and only the base class is disposed.
        If disposing Then
            If Components IsNot Nothing Then
                Components.Dispose()
            End If
            ' RemoveControlGUID is called only if StartRuntime actually reached AddControlGUID,
            ' which m_InRuntime records, so an instance that never had a path, or lived only in a
            ' designer, makes no removal call.
            If m_InRuntime AndAlso Not IsDesignerHosted() Then
                RemoveControlGUID(m_InstanceGUID)
            End If
        End If
        ' Sits outside the If so the base StatusBar is disposed in both the explicit and the
        ' finalizer case.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

#Region "Variables"

    ''' <summary>
    ''' Instance id built once by CreateNewGUID; the same string is given to AddControlGUID and
    ''' later to RemoveControlGUID, pairing the two calls. It starts as Nothing, which VB's string =
    ''' treats as equal to "", so Init's check still sees it as empty.
    ''' </summary>
    Private m_InstanceGUID As String

    ''' <summary>
    ''' Set True the first time StartRuntime calls AddControlGUID with a non-empty path list and
    ''' never reset in this class; UpdateValues ignores updates while it is False, and Dispose uses
    ''' it to decide whether RemoveControlGUID is needed.
    ''' </summary>
    Private m_InRuntime As Boolean

    'Contains path of Text Property OPCSystems Input Parameter path
    Private m_TextTagPath As String = ""

    'Text to display when OPCSystems Input Parameter has bad quality
    Private m_TextBadQualityText As String = "?????"

    'Format Text to display when OPCSystems Input Parameter value is a Float number
    Private m_TextFormatFloat As String = "0.000"

    'Format text to display when OPCSystems Input Parameter value is an Integer number
    Private m_TextFormatInteger As String = "0"

    'Format Text to display when OPCSystems Input Parameter value is a Boolean and True
    Private m_TextFormatBooleanTrue As String = "True"

    'Format Text to display when OPCSystems Input Parameter value is a Boolean and False
    Private m_TextFormatBooleanFalse As String = "False"

    'Format Text to display when OPCSystems Input Parameter value is a String
    Private m_TextFormatString As String = "{0}"

    'Show Date and Time of value instead of value in Text property
    Private m_TextShowTimeStamp As Boolean

    'Format of Date and Time of value when Text_ShowTimeStamp is set to True
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    'Contains path of Enabled Property OPCSystems Input Parameter path
    Private m_EnabledTagPath As String = ""

    'Enabled when Enabled_TagPath Quality is Bad
    Private m_EnabledBadQualityEnabled As Boolean = True

    'Enabled true when Enabled_TagPath is True
    Private m_EnabledOnTrue As Boolean = True

    'Contains path of Location.X Property OPCSystems Input Parameter path
    Private m_Location_X_TagPath As String = ""

    'Location.X when Location_X_TagPath Quality is Bad
    Private m_Location_X_BadQualityPosition As Integer = 0

    'Gain Multiplied to Location_X_TagPath for final Location.X Position
    Private m_Location_X_Gain As Double = 1

    'Offset Added to Location_X_TagPath for final Location.X Position
    Private m_Location_X_Offset As Integer = 0

    'Contains path of Location.Y Property OPCSystems Input Parameter path
    Private m_Location_Y_TagPath As String = ""

    'Location.Y when Location_Y_TagPath Quality is Bad
    Private m_Location_Y_BadQualityPosition As Integer = 0

    'Gain Multiplied to Location_Y_TagPath for final Location.Y Position
    Private m_Location_Y_Gain As Double = 1

    'Offset Added to Location_Y_TagPath for final Location.Y Position
    Private m_Location_Y_Offset As Integer = 0

    'Contains path of Size Width Property OPCSystems Input Parameter path
    Private m_Size_Width_TagPath As String = ""

    'Width when Size_Width_TagPath Quality is Bad
    Private m_Size_Width_BadQualityWidth As Integer = 100

    'Gain Multiplied to Size_Width_TagPath for final Width
    Private m_Size_Width_Gain As Double = 1

    'Offset Added to Size_Width_TagPath for final Width
    Private m_Size_Width_Offset As Integer = 0

    'Contains path of Size_Height Property OPCSystems Input Parameter path
    Private m_Size_Height_TagPath As String = ""

    'Height when Size_Height_TagPath Quality is Bad
    Private m_Size_Height_BadQualityHeight As Integer = 16

    'Gain Multiplied to Size_Height_TagPath for final Height
    Private m_Size_Height_Gain As Double = 1

    'Offset Added to Size_Height_TagPath for final Height
    Private m_Size_Height_Offset As Integer = 0

    'Contains path of Tag Property OPCSystems Input Parameter path
    Private m_TagTagPath As String = ""

    'Tag to display when OPCSystems Input Parameter has bad quality
    Private m_TagBadQualityText As String = "?????"

    'Format Tag to display when OPCSystems Input Parameter value is a Float number
    Private m_TagFormatFloat As String = "0.000"

    'Format tag to display when OPCSystems Input Parameter value is an Integer number
    Private m_TagFormatInteger As String = "0"

    'Format Tag to display when OPCSystems Input Parameter value is a Boolean and True
    Private m_TagFormatBooleanTrue As String = "True"

    'Format Tag to display when OPCSystems Input Parameter value is a Boolean and False
    Private m_TagFormatBooleanFalse As String = "False"

    'Show Date and Time of value instead of value in Tag property
    Private m_TagShowTimeStamp As Boolean

    'Format of Date and Time of value when Tag_ShowTimeStamp is set to True
    Private m_TagShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"

    'Contains path of Visible Property OPCSystems Input Parameter path
    Private m_VisibleTagPath As String = ""

    'Visible when Visible_TagPath Quality is Bad
    Private m_VisibleBadQualityVisible As Boolean = True

    'Visible true when Visible_TagPath is True
    Private m_VisibleOnTrue As Boolean = True

#End Region

#Region "Properties"

    ''' <summary>
    ''' The getter always returns True and the empty setter discards whatever is assigned, so the
    ''' property stays read/write in the property grid while its value never changes.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Description("SyncConnection property always enabled.")> _
    <System.ComponentModel.Category("OPC Systems")> _
    Public Property SyncConnection() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' Do Nothing
        End Set
    End Property

    ''' <summary>
    ''' Each *_Tag property follows this pattern: the grid offers OPCControlsTagPathEditor, and the
    ''' setter resets the bound property to its bad-quality value before storing the new path and
    ''' calling StartRuntime.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Text Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Property TextOPCSystems_Tag() As String
        Get
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            ' Only when the path really changes at run time is Text reset to the bad-quality text,
            ' so a value from the old path does not stay on screen until the first update for the
            ' new one. Because VB's <> treats Nothing and "" as equal, assigning an empty path to
            ' an empty path does nothing here.
            If Value <> m_TextTagPath AndAlso Not IsDesignerHosted() Then Text = m_TextBadQualityText
            m_TextTagPath = Value
            ' StartRuntime rebuilds the list from all eight path fields, so clearing this path to
            ' "" removes it from the list passed to AddControlGUID on this call.
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Nothing here reapplies the current value: SetFinalValues reads this text on its next call
    ''' for the path, so a change shows with the next update rather than immediately.
    ''' </summary>
    <System.ComponentModel.DefaultValue("?????"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Text to display when OPC Systems Tag and Parameter for TextOPCSystems_Tag has bad quality")> _
    Property TextOPCSystemsBadQualityText() As String
        Get
            Return m_TextBadQualityText
        End Get
        Set(ByVal Value As String)
            m_TextBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Used as a .NET numeric format for both Double and Single values; for example 12.34567 with
    ''' "0.000" gives "12.346", and with "0.0" gives "12.3".
    ''' </summary>
    <System.ComponentModel.DefaultValue("0.000"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is a Float number")> _
    Property TextOPCSystemsFormatFloat() As String
        Get
            Return m_TextFormatFloat
        End Get
        Set(ByVal Value As String)
            m_TextFormatFloat = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Applied to all eight integer types SetFinalValues recognises (Int32, Int64, UInt64, UInt32,
    ''' Int16, UInt16, SByte, Byte); with "0" the value 42 shows as "42", while "000" would give
    ''' "042".
    ''' </summary>
    <System.ComponentModel.DefaultValue("0"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is an Integer number")> _
    Property TextOPCSystemsFormatInteger() As String
        Get
            Return m_TextFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TextFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Boolean values bypass any format string: this text is copied into Text as it stands, so
    ''' setting it to "Running" makes a True value display exactly "Running".
    ''' </summary>
    <System.ComponentModel.DefaultValue("True"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Text to display when TextOPCSystems_Tag value is a Boolean and True")> _
    Property TextOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TextFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue("False"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Text to display when TextOPCSystems_Tag value is a Boolean and False")> _
    Property TextOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TextFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Passed to String.Format with the received string as argument {0}; for example "Level: {0} m"
    ''' with the value "high" gives "Level: high m". A pattern that String.Format rejects raises
    ''' FormatException, which SetFinalValues catches and replaces with the bad-quality text.
    ''' </summary>
    <System.ComponentModel.DefaultValue("{0}"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Format Text to display when TextOPCSystems_Tag value is a String.  Place static text before and after {0} for additional display text.")> _
    Property TextOPCSystemsFormatString() As String
        Get
            Return m_TextFormatString
        End Get
        Set(ByVal Value As String)
            m_TextFormatString = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' When True, SetFinalValues writes the update's timestamp for every update on the Text path,
    ''' before quality is looked at, so even a bad-quality or Nothing value still shows its time.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Show Date and Time of value instead of value in Text property")> _
    Property TextShowTimeStamp() As Boolean
        Get
            Return m_TextShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TextShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' A .NET DateTime custom format string; if DateTime.ToString rejects it, SetFinalValues
    ''' catches the exception with an empty handler and Text keeps its previous content.
    ''' </summary>
    <System.ComponentModel.DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Format of Date and Time of value when TextShowTimeStamp is set to True")> _
    Property TextShowTimeStampFormat() As String
        Get
            Return m_TextShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TextShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Enabled Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Property EnabledOPCSystems_Tag() As String
        Get
            Return m_EnabledTagPath
        End Get
        Set(ByVal Value As String)
            ' On a path change at run time Enabled takes the bad-quality state until the first
            ' value for the new path arrives.
            If Value <> m_EnabledTagPath AndAlso Not IsDesignerHosted() Then Enabled = m_EnabledBadQualityEnabled
            m_EnabledTagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Fallback for bad quality, a Nothing value, a value of an unhandled type, or an exception
    ''' while applying the value.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Enabled when EnabledOPCSystems_Tag Quality is Bad")> _
    Property EnabledOPCSystemsBadQualityEnabled() As Boolean
        Get
            Return m_EnabledBadQualityEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledBadQualityEnabled = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Zero, False and the empty string count as false, anything else as true; with this set to
    ''' False the mapping inverts, so a value of 0 enables the status bar and a value of 5 disables
    ''' it.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Enabled when EnabledOPCSystems_Tag is True.  Set to False to Enable StatusBar when EnabledOPCSystems_Tag is False.")> _
    Property EnabledOPCSystemsOnTrue() As Boolean
        Get
            Return m_EnabledOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledOnTrue = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Location.X Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Property Location_X_OPCSystems_Tag() As String
        Get
            Return m_Location_X_TagPath
        End Get
        Set(ByVal Value As String)
            ' Same reset on path change, here moving the left edge to the bad-quality position.
            If Value <> m_Location_X_TagPath AndAlso Not IsDesignerHosted() Then Left = m_Location_X_BadQualityPosition
            m_Location_X_TagPath = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Location.X when Location_X_OPCSystems_Tag Quality is Bad")> _
    Property Location_X_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_X_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            m_Location_X_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Worked example: value 12.7, gain 2.5, offset 10 gives Int(31.75) + 10 = 41. Int rounds
    ''' toward negative infinity, so a value of -3.2 with gain 1 and offset 0 gives -4, not -3.
    ''' </summary>
    <System.ComponentModel.DefaultValue(1.0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Gain Multiplied to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
    Property Location_X_OPCSystemsGain() As Double
        Get
            Return m_Location_X_Gain
        End Get
        Set(ByVal Value As Double)
            m_Location_X_Gain = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Added after Int, so the offset is always whole pixels and is never scaled by the gain; a
    ''' value of 0 with offset 20 places the left edge at 20.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Offset Added to Location_X_OPCSystems_Tag for final Location.X Position.  Location.X = Int(Gain * Value) + Offset")> _
    Property Location_X_OPCSystemsOffset() As Integer
        Get
            Return m_Location_X_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Location_X_Offset = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Location.Y Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Property Location_Y_OPCSystems_Tag() As String
        Get
            Return m_Location_Y_TagPath
        End Get
        Set(ByVal Value As String)
            ' On a path change at run time Top moves to the bad-quality position until a value for
            ' the new path arrives.
            If Value <> m_Location_Y_TagPath AndAlso Not IsDesignerHosted() Then Top = m_Location_Y_BadQualityPosition
            m_Location_Y_TagPath = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Location.Y when Location_Y_OPCSystems_Tag Quality is Bad")> _
    Property Location_Y_OPCSystemsBadQualityPosition() As Integer
        Get
            Return m_Location_Y_BadQualityPosition
        End Get
        Set(ByVal Value As Integer)
            m_Location_Y_BadQualityPosition = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Same mapping as the X gain; for example value 200, gain -1 and offset 400 gives Top = 200,
    ''' and value 100 gives 300, so a negative gain moves the bar up as the value grows.
    ''' </summary>
    <System.ComponentModel.DefaultValue(1.0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Gain Multiplied to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
    Property Location_Y_OPCSystemsGain() As Double
        Get
            Return m_Location_Y_Gain
        End Get
        Set(ByVal Value As Double)
            m_Location_Y_Gain = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Offset Added to Location_Y_OPCSystems_Tag for final Location.Y Position.  Location.Y = Int(Gain * Value) + Offset")> _
    Property Location_Y_OPCSystemsOffset() As Integer
        Get
            Return m_Location_Y_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Location_Y_Offset = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Size Width Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Property Size_Width_OPCSystems_Tag() As String
        Get
            Return m_Size_Width_TagPath
        End Get
        Set(ByVal Value As String)
            ' On a path change at run time Width drops to the bad-quality width until a value for
            ' the new path arrives.
            If Value <> m_Size_Width_TagPath AndAlso Not IsDesignerHosted() Then Width = m_Size_Width_BadQualityWidth
            m_Size_Width_TagPath = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Also the result for any exception while converting or assigning the width, not only for bad
    ''' quality.
    ''' </summary>
    <System.ComponentModel.DefaultValue(100), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Width when Size_Width_OPCSystems_Tag Quality is Bad")> _
    Property Size_Width_OPCSystemsBadQualityWidth() As Integer
        Get
            Return m_Size_Width_BadQualityWidth
        End Get
        Set(ByVal Value As Integer)
            m_Size_Width_BadQualityWidth = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Example: value 75.9 with gain 2 and offset 0 gives Int(151.8) = 151; whatever CInt produces
    ''' is assigned to Width as is, and an exception from CInt or from the assignment falls back to
    ''' the bad-quality width.
    ''' </summary>
    <System.ComponentModel.DefaultValue(1.0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Gain Multiplied to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
    Property Size_Width_OPCSystemsGain() As Double
        Get
            Return m_Size_Width_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Width_Gain = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Offset Added to Size_Width_OPCSystems_Tag for final Width.  Width = Int(Gain * Value) + Offset")> _
    Property Size_Width_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Width_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Size_Width_Offset = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Size Height Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Property Size_Height_OPCSystems_Tag() As String
        Get
            Return m_Size_Height_TagPath
        End Get
        Set(ByVal Value As String)
            ' On a path change at run time Height drops to the bad-quality height until a value
            ' for the new path arrives.
            If Value <> m_Size_Height_TagPath AndAlso Not IsDesignerHosted() Then Height = m_Size_Height_BadQualityHeight
            m_Size_Height_TagPath = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue(16), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Height when Size_Height_OPCSystems_Tag Quality is Bad")> _
    Property Size_Height_OPCSystemsBadQualityHeight() As Integer
        Get
            Return m_Size_Height_BadQualityHeight
        End Get
        Set(ByVal Value As Integer)
            m_Size_Height_BadQualityHeight = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Example: value 41 with gain 0.5 and offset 4 gives Int(20.5) + 4 = 24.
    ''' </summary>
    <System.ComponentModel.DefaultValue(1.0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Gain Multiplied to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
    Property Size_Height_OPCSystemsGain() As Double
        Get
            Return m_Size_Height_Gain
        End Get
        Set(ByVal Value As Double)
            m_Size_Height_Gain = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Offset Added to Size_Height_OPCSystems_Tag for final Height.  Height = Int(Gain * Value) + Offset")> _
    Property Size_Height_OPCSystemsOffset() As Integer
        Get
            Return m_Size_Height_Offset
        End Get
        Set(ByVal Value As Integer)
            m_Size_Height_Offset = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Tag receives a String from this binding, replacing whatever object was stored in Tag before.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Tag Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Property TagOPCSystems_Tag() As String
        Get
            Return m_TagTagPath
        End Get
        Set(ByVal Value As String)
            ' The reset writes the bad-quality text into Tag, so Tag already holds a String before
            ' any update arrives.
            If Value <> m_TagTagPath AndAlso Not IsDesignerHosted() Then Tag = m_TagBadQualityText
            m_TagTagPath = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue("?????"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Tag to display when OPC Systems Tag and Parameter for TagOPCSystems_Tag has bad quality")> _
    Property TagOPCSystemsBadQualityText() As String
        Get
            Return m_TagBadQualityText
        End Get
        Set(ByVal Value As String)
            m_TagBadQualityText = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' Same numeric formatting as the Text float format but kept separately, so Text and Tag can
    ''' show one value with different precision.
    ''' </summary>
    <System.ComponentModel.DefaultValue("0.000"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Format Tag to display when TagOPCSystems_Tag value is a Float number")> _
    Property TagOPCSystemsFormatFloat() As String
        Get
            Return m_TagFormatFloat
        End Get
        Set(ByVal Value As String)
            m_TagFormatFloat = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue("0"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Format Tag to display when TagOPCSystems_Tag value is an Integer number")> _
    Property TagOPCSystemsFormatInteger() As String
        Get
            Return m_TagFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TagFormatInteger = Value
            StartRuntime()
        End Set
    End Property

    ''' <summary>
    ''' As with Text, the Boolean texts are stored in Tag literally with no formatting.
    ''' </summary>
    <System.ComponentModel.DefaultValue("True"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Tag to display when TagOPCSystems_Tag value is a Boolean and True")> _
    Property TagOPCSystemsFormatBooleanTrue() As String
        Get
            Return m_TagFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanTrue = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue("False"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Tag to display when TagOPCSystems_Tag value is a Boolean and False")> _
    Property TagOPCSystemsFormatBooleanFalse() As String
        Get
            Return m_TagFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TagFormatBooleanFalse = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' When True, every update on the Tag path stores its timestamp string in Tag, whatever the
    ''' quality or value.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Show Date and Time of value instead of value in Tag property")> _
    Property TagShowTimeStamp() As Boolean
        Get
            Return m_TagShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TagShowTimeStamp = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue("MM/dd/yyyy HH:mm:ss.fff"), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Format of Date and Time of value when TagShowTimeStamp is set to True")> _
    Property TagShowTimeStampFormat() As String
        Get
            Return m_TagShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TagShowTimeStampFormat = Value
            StartRuntime()
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(OPCControlsTagPathEditor), GetType(UITypeEditor)), _
        System.ComponentModel.Description("OPC Systems Tag and Parameter for Visible Property"), _
        System.ComponentModel.Category("OPC Systems"), _
        System.ComponentModel.DefaultValue("")> _
        Property VisibleOPCSystems_Tag() As String
        Get
            Return m_VisibleTagPath
        End Get
        Set(ByVal Value As String)
            ' On a path change at run time Visible takes the bad-quality setting until a value for
            ' the new path arrives.
            If Value <> m_VisibleTagPath AndAlso Not IsDesignerHosted() Then Visible = m_VisibleBadQualityVisible
            m_VisibleTagPath = Value
            StartRuntime()
        End Set
    End Property
    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Visible when VisibleOPCSystems_Tag Quality is Bad")> _
    Property VisibleOPCSystemsBadQualityVisible() As Boolean
        Get
            Return m_VisibleBadQualityVisible
        End Get
        Set(ByVal Value As Boolean)
            m_VisibleBadQualityVisible = Value
            StartRuntime()
        End Set
    End Property
    ''' <summary>
    ''' Uses the same truthiness rule as Enabled: zero, False and "" are false, anything else true,
    ''' and this flag chooses which of the two shows the bar.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Category("OPC Systems"), _
    System.ComponentModel.Description("Visible when VisibleOPCSystems_Tag is True.  Set to False to Show StatusBar when VisibleOPCSystems_Tag is False.")> _
    Property VisibleOPCSystemsOnTrue() As Boolean
        Get
            Return m_VisibleOnTrue
        End Get
        Set(ByVal Value As Boolean)
            m_VisibleOnTrue = Value
            StartRuntime()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Runs once from the constructor; the empty check means an instance gets its id only once,
    ''' before the first StartRuntime.
    ''' </summary>
    Private Sub Init()
        If m_InstanceGUID = "" Then CreateNewGUID()
        StartRuntime()
    End Sub

    ''' <summary>
    ''' Called from the constructor and from every OPC property setter, so while a form sets its
    ''' properties this runs many times, and each call with a non-empty list passes the whole
    ''' current list to AddControlGUID again. Design-time instances and instances without an id
    ''' return before any list is built.
    ''' </summary>
    Private Sub StartRuntime()
        If IsDesignerHosted() Then Exit Sub
        If m_InstanceGUID = "" Then Exit Sub
        Dim ThePaths() As String = ListOfTagPaths()
        ' With no path set the list is empty, AddControlGUID is not called and m_InRuntime keeps
        ' its value; e.g. only Text = "A" gives {"A"} and a call.
        If ThePaths.GetLength(0) > 0 Then
            AddControlGUID(ThePaths, m_InstanceGUID, ControlUpdateDelegate)
            m_InRuntime = True
        End If
    End Sub

    ''' <summary>
    ''' A thin wrapper, so every design-mode check in the class goes through the cached
    ''' IsInDesignMode result.
    ''' </summary>
    Private Function IsDesignerHosted() As Boolean
        Return IsInDesignMode()
    End Function

    ''' <summary>
    ''' Cache for IsInDesignMode; both fields are initialized before the constructor body runs, so
    ''' the first check from Init starts from an empty cache.
    ''' </summary>
    Private m_DesignModeHasBeenChecked As Boolean = False
    Private m_InDesignMode As Boolean = False

    ''' <summary>
    ''' LicenseManager.UsageMode reports Designtime while a designer is creating components, which
    ''' is when the first call happens (from the constructor through Init). Caching the answer keeps
    ''' the same result for later calls from setters and Dispose, after that creation context has
    ''' ended.
    ''' </summary>
    Friend Function IsInDesignMode() As Boolean
        If m_DesignModeHasBeenChecked Then Return m_InDesignMode
        Try
            If System.ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime Then
                m_InDesignMode = True
            Else
                m_InDesignMode = False
            End If
        Catch ex As Exception
            ' If reading UsageMode throws, True is returned without setting the cache flag, so
            ' this call acts as design time and the next call tries again.
            Return True
        End Try
        m_DesignModeHasBeenChecked = True
        Return m_InDesignMode
    End Function

    ''' <summary>
    ''' Fills 16 bytes from the cryptographic random generator and wraps them in a Guid; ToString
    ''' yields the 36-character hyphenated form (32 hex digits in five groups).
    ''' </summary>
    Private Sub CreateNewGUID()
        Dim bytes(15) As Byte
        Dim guidResult As System.Guid
        Dim rngcsp As New RNGCryptoServiceProvider()
        ' Fill the array with a random value.
        rngcsp.GetBytes(bytes)
        ' The provider is needed for this one GetBytes call only, so it is disposed straight
        ' after.
        rngcsp.Dispose()
        guidResult = New Guid(bytes)
        m_InstanceGUID = guidResult.ToString
    End Sub

    ''' <summary>
    ''' Reached through ControlUpdateDelegate, the delegate given to AddControlGUID; updates that
    ''' arrive before the instance is running are ignored. The switch onto the control's thread
    ''' happens in SetValues, so this method touches no control state itself.
    ''' </summary>
    Friend Sub UpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        If Not m_InRuntime Then Exit Sub
        SetValues(FullTagPath, Value, Quality, TimeStamp)
    End Sub

    ''' <summary>
    ''' The signature matches SetFinalValues so Invoke can pass the four arguments as an Object
    ''' array in the same order.
    ''' </summary>
    Public Delegate Sub SetValuesCallback(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
    ''' <summary>
    ''' Built once as a field, so each update reuses one delegate instead of allocating a new one.
    ''' </summary>
    Private delegateCallback As New SetValuesCallback(AddressOf SetFinalValues)
    ''' <summary>
    ''' Handed to AddControlGUID in StartRuntime; as a field initializer it already exists when the
    ''' constructor calls Init.
    ''' </summary>
    Private ControlUpdateDelegate As New DelegateControlUpdateValues(AddressOf UpdateValues)
    ''' <summary>
    ''' Control.Invoke runs SetFinalValues synchronously on the thread that owns the control's
    ''' handle, which is required because it writes Text, Left, Visible and other control
    ''' properties. Invoke throws when the handle does not exist yet or is gone, and also passes on
    ''' any exception escaping SetFinalValues; in both cases the path goes to AddRefreshTag instead.
    ''' </summary>
    Private Sub SetValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        Try
            Invoke(delegateCallback, New Object() {FullTagPath, Value, Quality, TimeStamp})
        Catch ex As Exception
            AddRefreshTag(FullTagPath)
        End Try
    End Sub
    ''' <summary>
    ''' One label per runtime type SetFinalValues recognises. DoubleFloat is 0, the default of
    ''' TypeOfValue, but TypeOfValue is read only while Quality is still True, and that means one of
    ''' the type branches set it.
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
    ''' Works in two phases: the value is typed once into one of the local variables, then each of
    ''' the eight sections compares its own path with FullTagPath and applies that typed value.
    ''' Several properties may share one path; each matching section is updated from the same call,
    ''' in the order Text, Enabled, Left, Top, Width, Height, Tag, Visible.
    ''' </summary>
    Private Sub SetFinalValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As DateTime)
        Dim TypeOfValue As UpdateDataTypes
        Dim L_Logical As Boolean
        Dim L_Byte As Byte, L_Double As Double, L_Short As Short, L_Integer As Integer, L_Long As Long, L_SByte As SByte, L_Single As Single, L_String As String
        Dim L_UShort As UShort, L_UInteger As UInteger, L_ULong As ULong
        ' Types are matched exactly with GetType Is, so only these twelve types count; Decimal,
        ' Date, Char, arrays or a boxed enum fall to the final Else and are treated as bad
        ' quality.
        If Quality = True Then
            If Value Is Nothing Then
                ' A good-quality Nothing is turned into bad quality so every matching section
                ' shows its fallback instead of a default number.
                Quality = False
            ElseIf Value.GetType Is GetType(System.Double) Then
                TypeOfValue = UpdateDataTypes.DoubleFloat
                L_Double = CDbl(Value)
            ElseIf Value.GetType Is GetType(System.Int32) Then
                TypeOfValue = UpdateDataTypes.IntegerNumber
                L_Integer = CInt(Value)
            ElseIf Value.GetType Is GetType(System.Boolean) Then
                TypeOfValue = UpdateDataTypes.LogicalDiscrete
                L_Logical = CBool(Value)
            ElseIf Value.GetType Is GetType(System.String) Then
                TypeOfValue = UpdateDataTypes.TextString
                L_String = CStr(Value)
            ElseIf Value.GetType Is GetType(System.Int64) Then
                TypeOfValue = UpdateDataTypes.LongInteger
                L_Long = CLng(Value)
            ElseIf Value.GetType Is GetType(System.UInt64) Then
                TypeOfValue = UpdateDataTypes.ULongInteger
                L_ULong = CULng(Value)
            ElseIf Value.GetType Is GetType(System.UInt32) Then
                TypeOfValue = UpdateDataTypes.UIntegerNumber
                L_UInteger = CUInt(Value)
            ElseIf Value.GetType Is GetType(System.Int16) Then
                TypeOfValue = UpdateDataTypes.ShortInteger
                L_Short = CShort(Value)
            ElseIf Value.GetType Is GetType(System.UInt16) Then
                TypeOfValue = UpdateDataTypes.UShortInteger
                L_UShort = CUShort(Value)
            ElseIf Value.GetType Is GetType(System.SByte) Then
                TypeOfValue = UpdateDataTypes.SByteInteger
                L_SByte = CSByte(Value)
            ElseIf Value.GetType Is GetType(System.Byte) Then
                TypeOfValue = UpdateDataTypes.ByteInteger
                L_Byte = CByte(Value)
            ElseIf Value.GetType Is GetType(System.Single) Then
                TypeOfValue = UpdateDataTypes.SingleFloat
                L_Single = CSng(Value)
            Else
                Quality = False
            End If
        End If

        'Text_TagPath
        If m_TextTagPath = FullTagPath Then
            ' The timestamp option is checked before quality on purpose of the branch order: a
            ' bad-quality update still shows its time, and a rejected format leaves Text unchanged
            ' because the handler is empty.
            If m_TextShowTimeStamp = True Then
                Try
                    Text = TimeStamp.ToString(m_TextShowTimeStampFormat)
                Catch ex As Exception
                End Try
            ElseIf Quality Then
                Try
                ' Each case reads the local filled during typing; a format exception from ToString
                ' or String.Format drops to the handler below and shows the bad-quality text.
                Select Case TypeOfValue
                    Case UpdateDataTypes.DoubleFloat
                        Text = L_Double.ToString(m_TextFormatFloat)
                    Case UpdateDataTypes.IntegerNumber
                        Text = L_Integer.ToString(m_TextFormatInteger)
                    Case UpdateDataTypes.LogicalDiscrete
                        If L_Logical = True Then Text = m_TextFormatBooleanTrue Else Text = m_TextFormatBooleanFalse
                    Case UpdateDataTypes.TextString
                        Text = String.Format(m_TextFormatString, L_String)
                    Case UpdateDataTypes.LongInteger
                        Text = L_Long.ToString(m_TextFormatInteger)
                    Case UpdateDataTypes.ULongInteger
                        Text = L_ULong.ToString(m_TextFormatInteger)
                    Case UpdateDataTypes.UIntegerNumber
                        Text = L_UInteger.ToString(m_TextFormatInteger)
                    Case UpdateDataTypes.ShortInteger
                        Text = L_Short.ToString(m_TextFormatInteger)
                    Case UpdateDataTypes.UShortInteger
                        Text = L_UShort.ToString(m_TextFormatInteger)
                    Case UpdateDataTypes.SByteInteger
                        Text = L_SByte.ToString(m_TextFormatInteger)
                    Case UpdateDataTypes.ByteInteger
                        Text = L_Byte.ToString(m_TextFormatInteger)
                    Case UpdateDataTypes.SingleFloat
                        Text = L_Single.ToString(m_TextFormatFloat)
                End Select
                Catch ex As Exception
                    Text = m_TextBadQualityText
                End Try
            Else
                    ' Reached for bad quality, a Nothing value or an unhandled type.
                    Text = m_TextBadQualityText
            End If
        End If

        'Enabled_TagPath
        If m_EnabledTagPath = FullTagPath Then
            If Quality Then
                Try
                Select Case TypeOfValue
                    Case UpdateDataTypes.DoubleFloat
                        ' Numeric truthiness: only exact zero counts as false, so 0.0001 enables
                        ' as true, and a NaN value, which is not equal to 0, also counts as true.
                        If L_Double = 0 Then Enabled = Not m_EnabledOnTrue Else Enabled = m_EnabledOnTrue
                    Case UpdateDataTypes.IntegerNumber
                        If L_Integer = 0 Then Enabled = Not m_EnabledOnTrue Else Enabled = m_EnabledOnTrue
                    Case UpdateDataTypes.LogicalDiscrete
                        If L_Logical = True Then Enabled = m_EnabledOnTrue Else Enabled = Not m_EnabledOnTrue
                    Case UpdateDataTypes.TextString
                        ' Only the empty string counts as false; "0" or "False" are non-empty and
                        ' count as true.
                        If L_String = "" Then Enabled = Not m_EnabledOnTrue Else Enabled = m_EnabledOnTrue
                    Case UpdateDataTypes.LongInteger
                        If L_Long = 0 Then Enabled = Not m_EnabledOnTrue Else Enabled = m_EnabledOnTrue
                    Case UpdateDataTypes.ULongInteger
                        If L_ULong = 0 Then Enabled = Not m_EnabledOnTrue Else Enabled = m_EnabledOnTrue
                    Case UpdateDataTypes.UIntegerNumber
                        If L_UInteger = 0 Then Enabled = Not m_EnabledOnTrue Else Enabled = m_EnabledOnTrue
                    Case UpdateDataTypes.ShortInteger
                        If L_Short = 0 Then Enabled = Not m_EnabledOnTrue Else Enabled = m_EnabledOnTrue
                    Case UpdateDataTypes.UShortInteger
                        If L_UShort = 0 Then Enabled = Not m_EnabledOnTrue Else Enabled = m_EnabledOnTrue
                    Case UpdateDataTypes.SByteInteger
                        If L_SByte = 0 Then Enabled = Not m_EnabledOnTrue Else Enabled = m_EnabledOnTrue
                    Case UpdateDataTypes.ByteInteger
                        If L_Byte = 0 Then Enabled = Not m_EnabledOnTrue Else Enabled = m_EnabledOnTrue
                    Case UpdateDataTypes.SingleFloat
                        If L_Single = 0 Then Enabled = Not m_EnabledOnTrue Else Enabled = m_EnabledOnTrue
                End Select
                Catch ex As Exception
                    ' An exception while setting Enabled falls back to the bad-quality state.
                    Enabled = m_EnabledBadQualityEnabled
                End Try
            Else
                Enabled = m_EnabledBadQualityEnabled
            End If
        End If

        'Location.X_TagPath
        If m_Location_X_TagPath = FullTagPath Then
            If Quality Then
                Try
                Select Case TypeOfValue
                    Case UpdateDataTypes.DoubleFloat
                        ' Value times gain is a Double, Int floors it, the offset is added, and
                        ' CInt converts; a result outside the Int32 range, e.g. 3E9, makes CInt
                        ' throw OverflowException, which the handler turns into the bad-quality
                        ' position.
                        Left = CInt(Int(L_Double * m_Location_X_Gain) + m_Location_X_Offset)
                    Case UpdateDataTypes.IntegerNumber
                        Left = CInt(Int(L_Integer * m_Location_X_Gain) + m_Location_X_Offset)
                    Case UpdateDataTypes.LogicalDiscrete
                        Dim L_Value As Double
                        ' A Boolean maps to 1 or 0 before scaling, so with gain 100 and offset 0
                        ' True gives 100 and False gives 0.
                        If L_Logical = True Then L_Value = 1 Else L_Value = 0
                        Left = CInt(Int(L_Value * m_Location_X_Gain) + m_Location_X_Offset)
                    Case UpdateDataTypes.TextString
                        Dim L_Value As Double
                        If IsNumeric(L_String) Then L_Value = Convert.ToDouble(L_String) Else If L_String <> "" Then L_Value = 1 Else L_Value = 0
                        Left = CInt(Int(L_Value * m_Location_X_Gain) + m_Location_X_Offset)
                    Case UpdateDataTypes.LongInteger
                        Left = CInt(Int(L_Long * m_Location_X_Gain) + m_Location_X_Offset)
                    Case UpdateDataTypes.ULongInteger
                        ' ULong times Double gives a Double, so very large values lose precision
                        ' before Int, and a product beyond the Int32 range overflows in CInt and
                        ' reaches the handler.
                        Left = CInt(Int(L_ULong * m_Location_X_Gain) + m_Location_X_Offset)
                    Case UpdateDataTypes.UIntegerNumber
                        Left = CInt(Int(L_UInteger * m_Location_X_Gain) + m_Location_X_Offset)
                    Case UpdateDataTypes.ShortInteger
                        Left = CInt(Int(L_Short * m_Location_X_Gain) + m_Location_X_Offset)
                    Case UpdateDataTypes.UShortInteger
                        Left = CInt(Int(L_UShort * m_Location_X_Gain) + m_Location_X_Offset)
                    Case UpdateDataTypes.SByteInteger
                        Left = CInt(Int(L_SByte * m_Location_X_Gain) + m_Location_X_Offset)
                    Case UpdateDataTypes.ByteInteger
                        Left = CInt(Int(L_Byte * m_Location_X_Gain) + m_Location_X_Offset)
                    Case UpdateDataTypes.SingleFloat
                        Left = CInt(Int(L_Single * m_Location_X_Gain) + m_Location_X_Offset)
                End Select
                Catch ex As Exception
                    Left = m_Location_X_BadQualityPosition
                End Try
            Else
                ' Reached for bad quality, a Nothing value or an unhandled type.
                Left = m_Location_X_BadQualityPosition
            End If
        End If

        'Location.Y_TagPath
        If m_Location_Y_TagPath = FullTagPath Then
            If Quality Then
                Try
                Select Case TypeOfValue
                    Case UpdateDataTypes.DoubleFloat
                        ' Same formula as Left; with value 50, gain 2 and offset -10 Top becomes
                        ' 90.
                        Top = CInt(Int(L_Double * m_Location_Y_Gain) + m_Location_Y_Offset)
                    Case UpdateDataTypes.IntegerNumber
                        Top = CInt(Int(L_Integer * m_Location_Y_Gain) + m_Location_Y_Offset)
                    Case UpdateDataTypes.LogicalDiscrete
                        Dim L_Value As Double
                        If L_Logical = True Then L_Value = 1 Else L_Value = 0
                        Top = CInt(Int(L_Value * m_Location_Y_Gain) + m_Location_Y_Offset)
                    Case UpdateDataTypes.TextString
                        Dim L_Value As Double
                        ' Same string rule as for Left: numeric text converts, other text is 1, ""
                        ' is 0.
                        If IsNumeric(L_String) Then L_Value = Convert.ToDouble(L_String) Else If L_String <> "" Then L_Value = 1 Else L_Value = 0
                        Top = CInt(Int(L_Value * m_Location_Y_Gain) + m_Location_Y_Offset)
                    Case UpdateDataTypes.LongInteger
                        Top = CInt(Int(L_Long * m_Location_Y_Gain) + m_Location_Y_Offset)
                    Case UpdateDataTypes.ULongInteger
                        Top = CInt(Int(L_ULong * m_Location_Y_Gain) + m_Location_Y_Offset)
                    Case UpdateDataTypes.UIntegerNumber
                        Top = CInt(Int(L_UInteger * m_Location_Y_Gain) + m_Location_Y_Offset)
                    Case UpdateDataTypes.ShortInteger
                        Top = CInt(Int(L_Short * m_Location_Y_Gain) + m_Location_Y_Offset)
                    Case UpdateDataTypes.UShortInteger
                        Top = CInt(Int(L_UShort * m_Location_Y_Gain) + m_Location_Y_Offset)
                    Case UpdateDataTypes.SByteInteger
                        Top = CInt(Int(L_SByte * m_Location_Y_Gain) + m_Location_Y_Offset)
                    Case UpdateDataTypes.ByteInteger
                        Top = CInt(Int(L_Byte * m_Location_Y_Gain) + m_Location_Y_Offset)
                    Case UpdateDataTypes.SingleFloat
                        Top = CInt(Int(L_Single * m_Location_Y_Gain) + m_Location_Y_Offset)
                End Select
                Catch ex As Exception
                    Top = m_Location_Y_BadQualityPosition
                End Try
            Else
                ' Reached for bad quality, a Nothing value or an unhandled type.
                Top = m_Location_Y_BadQualityPosition
            End If
        End If

        'Size_Width_TagPath
        If m_Size_Width_TagPath = FullTagPath Then
            If Quality Then
                Try
                Select Case TypeOfValue
                    Case UpdateDataTypes.DoubleFloat
                        ' Example: value 75.9 with gain 2 and offset 0 gives Int(151.8) = 151.
                        Width = CInt(Int(L_Double * m_Size_Width_Gain) + m_Size_Width_Offset)
                    Case UpdateDataTypes.IntegerNumber
                        Width = CInt(Int(L_Integer * m_Size_Width_Gain) + m_Size_Width_Offset)
                    Case UpdateDataTypes.LogicalDiscrete
                        Dim L_Value As Double
                        If L_Logical = True Then L_Value = 1 Else L_Value = 0
                        Width = CInt(Int(L_Value * m_Size_Width_Gain) + m_Size_Width_Offset)
                    Case UpdateDataTypes.TextString
                        Dim L_Value As Double
                        ' Same string rule: "30" with gain 3 gives 90, and "on" gives 3 because
                        ' non-numeric text counts as 1.
                        If IsNumeric(L_String) Then L_Value = Convert.ToDouble(L_String) Else If L_String <> "" Then L_Value = 1 Else L_Value = 0
                        Width = CInt(Int(L_Value * m_Size_Width_Gain) + m_Size_Width_Offset)
                    Case UpdateDataTypes.LongInteger
                        Width = CInt(Int(L_Long * m_Size_Width_Gain) + m_Size_Width_Offset)
                    Case UpdateDataTypes.ULongInteger
                        Width = CInt(Int(L_ULong * m_Size_Width_Gain) + m_Size_Width_Offset)
                    Case UpdateDataTypes.UIntegerNumber
                        Width = CInt(Int(L_UInteger * m_Size_Width_Gain) + m_Size_Width_Offset)
                    Case UpdateDataTypes.ShortInteger
                        Width = CInt(Int(L_Short * m_Size_Width_Gain) + m_Size_Width_Offset)
                    Case UpdateDataTypes.UShortInteger
                        Width = CInt(Int(L_UShort * m_Size_Width_Gain) + m_Size_Width_Offset)
                    Case UpdateDataTypes.SByteInteger
                        Width = CInt(Int(L_SByte * m_Size_Width_Gain) + m_Size_Width_Offset)
                    Case UpdateDataTypes.ByteInteger
                        Width = CInt(Int(L_Byte * m_Size_Width_Gain) + m_Size_Width_Offset)
                    Case UpdateDataTypes.SingleFloat
                        Width = CInt(Int(L_Single * m_Size_Width_Gain) + m_Size_Width_Offset)
                End Select
                Catch ex As Exception
                    Width = m_Size_Width_BadQualityWidth
                End Try
            Else
                ' Reached for bad quality, a Nothing value or an unhandled type.
                Width = m_Size_Width_BadQualityWidth
            End If
        End If

        'Size_Height_TagPath
        If m_Size_Height_TagPath = FullTagPath Then
            If Quality Then
                Try
                Select Case TypeOfValue
                    Case UpdateDataTypes.DoubleFloat
                        ' Example: value 10 with gain 1.5 and offset 6 gives Int(15) + 6 = 21.
                        Height = CInt(Int(L_Double * m_Size_Height_Gain) + m_Size_Height_Offset)
                    Case UpdateDataTypes.IntegerNumber
                        Height = CInt(Int(L_Integer * m_Size_Height_Gain) + m_Size_Height_Offset)
                    Case UpdateDataTypes.LogicalDiscrete
                        Dim L_Value As Double
                        If L_Logical = True Then L_Value = 1 Else L_Value = 0
                        Height = CInt(Int(L_Value * m_Size_Height_Gain) + m_Size_Height_Offset)
                    Case UpdateDataTypes.TextString
                        Dim L_Value As Double
                        ' Same string rule as the other geometry sections; an empty string yields
                        ' just the offset.
                        If IsNumeric(L_String) Then L_Value = Convert.ToDouble(L_String) Else If L_String <> "" Then L_Value = 1 Else L_Value = 0
                        Height = CInt(Int(L_Value * m_Size_Height_Gain) + m_Size_Height_Offset)
                    Case UpdateDataTypes.LongInteger
                        Height = CInt(Int(L_Long * m_Size_Height_Gain) + m_Size_Height_Offset)
                    Case UpdateDataTypes.ULongInteger
                        Height = CInt(Int(L_ULong * m_Size_Height_Gain) + m_Size_Height_Offset)
                    Case UpdateDataTypes.UIntegerNumber
                        Height = CInt(Int(L_UInteger * m_Size_Height_Gain) + m_Size_Height_Offset)
                    Case UpdateDataTypes.ShortInteger
                        Height = CInt(Int(L_Short * m_Size_Height_Gain) + m_Size_Height_Offset)
                    Case UpdateDataTypes.UShortInteger
                        Height = CInt(Int(L_UShort * m_Size_Height_Gain) + m_Size_Height_Offset)
                    Case UpdateDataTypes.SByteInteger
                        Height = CInt(Int(L_SByte * m_Size_Height_Gain) + m_Size_Height_Offset)
                    Case UpdateDataTypes.ByteInteger
                        Height = CInt(Int(L_Byte * m_Size_Height_Gain) + m_Size_Height_Offset)
                    Case UpdateDataTypes.SingleFloat
                        Height = CInt(Int(L_Single * m_Size_Height_Gain) + m_Size_Height_Offset)
                End Select
                Catch ex As Exception
                    Height = m_Size_Height_BadQualityHeight
                End Try
            Else
                ' Reached for bad quality, a Nothing value or an unhandled type.
                Height = m_Size_Height_BadQualityHeight
            End If
        End If

        'Tag
        If m_TagTagPath = FullTagPath Then
            ' As for Text, the timestamp wins over quality and a rejected format leaves Tag
            ' unchanged.
            If m_TagShowTimeStamp = True Then
                Try
                    Tag = TimeStamp.ToString(m_TagShowTimeStampFormat)
                Catch ex As Exception
                End Try
            ElseIf Quality Then
                Try
                    Select Case TypeOfValue
                        Case UpdateDataTypes.DoubleFloat
                            ' Tag receives the formatted String rather than the raw number, so
                            ' code that reads Tag must treat it as text.
                            Tag = L_Double.ToString(m_TagFormatFloat)
                        Case UpdateDataTypes.IntegerNumber
                            Tag = L_Integer.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.LogicalDiscrete
                            If L_Logical = True Then Tag = m_TagFormatBooleanTrue Else Tag = m_TagFormatBooleanFalse
                        Case UpdateDataTypes.TextString
                            ' Strings go into Tag unchanged; unlike Text there is no format
                            ' pattern for string values.
                            Tag = L_String
                        Case UpdateDataTypes.LongInteger
                            Tag = L_Long.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ULongInteger
                            Tag = L_ULong.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.UIntegerNumber
                            Tag = L_UInteger.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ShortInteger
                            Tag = L_Short.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.UShortInteger
                            Tag = L_UShort.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.SByteInteger
                            Tag = L_SByte.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.ByteInteger
                            Tag = L_Byte.ToString(m_TagFormatInteger)
                        Case UpdateDataTypes.SingleFloat
                            Tag = L_Single.ToString(m_TagFormatFloat)
                    End Select
                Catch ex As Exception
                    Tag = m_TagBadQualityText
                End Try
            Else
                ' Reached for bad quality, a Nothing value or an unhandled type.
                Tag = m_TagBadQualityText
            End If
        End If

        'Visible_TagPath
        If m_VisibleTagPath = FullTagPath Then
            If Quality Then
                Try
                Select Case TypeOfValue
                    Case UpdateDataTypes.DoubleFloat
                        ' Same truthiness as Enabled: only exact zero is false, any other number
                        ' is true.
                        If L_Double = 0 Then Visible = Not m_VisibleOnTrue Else Visible = m_VisibleOnTrue
                    Case UpdateDataTypes.IntegerNumber
                        If L_Integer = 0 Then Visible = Not m_VisibleOnTrue Else Visible = m_VisibleOnTrue
                    Case UpdateDataTypes.LogicalDiscrete
                        If L_Logical = True Then Visible = m_VisibleOnTrue Else Visible = Not m_VisibleOnTrue
                    Case UpdateDataTypes.TextString
                        ' Only "" is false; any non-empty text, including "0", counts as true.
                        If L_String = "" Then Visible = Not m_VisibleOnTrue Else Visible = m_VisibleOnTrue
                    Case UpdateDataTypes.LongInteger
                        If L_Long = 0 Then Visible = Not m_VisibleOnTrue Else Visible = m_VisibleOnTrue
                    Case UpdateDataTypes.ULongInteger
                        If L_ULong = 0 Then Visible = Not m_VisibleOnTrue Else Visible = m_VisibleOnTrue
                    Case UpdateDataTypes.UIntegerNumber
                        If L_UInteger = 0 Then Visible = Not m_VisibleOnTrue Else Visible = m_VisibleOnTrue
                    Case UpdateDataTypes.ShortInteger
                        If L_Short = 0 Then Visible = Not m_VisibleOnTrue Else Visible = m_VisibleOnTrue
                    Case UpdateDataTypes.UShortInteger
                        If L_UShort = 0 Then Visible = Not m_VisibleOnTrue Else Visible = m_VisibleOnTrue
                    Case UpdateDataTypes.SByteInteger
                        If L_SByte = 0 Then Visible = Not m_VisibleOnTrue Else Visible = m_VisibleOnTrue
                    Case UpdateDataTypes.ByteInteger
                        If L_Byte = 0 Then Visible = Not m_VisibleOnTrue Else Visible = m_VisibleOnTrue
                    Case UpdateDataTypes.SingleFloat
                        If L_Single = 0 Then Visible = Not m_VisibleOnTrue Else Visible = m_VisibleOnTrue
                End Select
                Catch ex As Exception
                    Visible = m_VisibleBadQualityVisible
                End Try
            Else
                ' Reached for bad quality, a Nothing value or an unhandled type.
                Visible = m_VisibleBadQualityVisible
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects the non-empty paths in the fixed order Text, Enabled, X, Y, Width, Height, Tag,
    ''' Visible. Duplicates are kept: Text = "A" and Visible = "B" gives {"A","B"}, while Text and
    ''' Tag both "A" gives {"A","A"}.
    ''' </summary>
    Private Function ListOfTagPaths() As String()
        Dim Paths() As String = {}
        ' ReDim Preserve with an upper bound equal to the current length grows the array by one
        ' element, and the new last slot then receives the path; at most eight such steps occur.
        If m_TextTagPath <> "" Then ReDim Preserve Paths(Paths.GetLength(0)) : Paths(Paths.GetLength(0) - 1) = m_TextTagPath
        If m_EnabledTagPath <> "" Then ReDim Preserve Paths(Paths.GetLength(0)) : Paths(Paths.GetLength(0) - 1) = m_EnabledTagPath
        If m_Location_X_TagPath <> "" Then ReDim Preserve Paths(Paths.GetLength(0)) : Paths(Paths.GetLength(0) - 1) = m_Location_X_TagPath
        If m_Location_Y_TagPath <> "" Then ReDim Preserve Paths(Paths.GetLength(0)) : Paths(Paths.GetLength(0) - 1) = m_Location_Y_TagPath
        If m_Size_Width_TagPath <> "" Then ReDim Preserve Paths(Paths.GetLength(0)) : Paths(Paths.GetLength(0) - 1) = m_Size_Width_TagPath
        If m_Size_Height_TagPath <> "" Then ReDim Preserve Paths(Paths.GetLength(0)) : Paths(Paths.GetLength(0) - 1) = m_Size_Height_TagPath
        If m_TagTagPath <> "" Then ReDim Preserve Paths(Paths.GetLength(0)) : Paths(Paths.GetLength(0) - 1) = m_TagTagPath
        If m_VisibleTagPath <> "" Then ReDim Preserve Paths(Paths.GetLength(0)) : Paths(Paths.GetLength(0) - 1) = m_VisibleTagPath
        ' Returns a zero-length array when no path is set, which StartRuntime tests with
        ' GetLength(0) > 0.
        Return Paths
    End Function
End Class
