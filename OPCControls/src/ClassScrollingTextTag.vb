Imports System.Runtime.Serialization

''' <summary>
''' Holds the settings for one tag shown in a scrolling text message; the property grid defaults to
''' TagPath. Persistence uses index-suffixed keys, so the owner can store several instances in one
''' SerializationInfo by calling the indexed constructor and GetObjectData with distinct indexes.
''' </summary>
<System.Serializable(), System.ComponentModel.DefaultProperty("TagPath")> Public Class ClassScrollingTextTag
    ''' <summary>
    ''' The field defaults below are what a new instance keeps, and also what a stored record with a
    ''' version below 1 keeps.
    ''' </summary>
    Private m_TextTagPath As String = ""
    Private m_TextBadQualityText As String = "?????"
    Private m_TextFormatFloat As String = "0.000"
    Private m_TextFormatInteger As String = "0"
    Private m_TextFormatBooleanTrue As String = "True"
    Private m_TextFormatBooleanFalse As String = "False"
    Private m_TextFormatString As String = "{0}"
    Private m_TextShowTimeStamp As Boolean
    ''' <summary>
    ''' A custom DateTime format: month first, 24-hour clock because of HH, and milliseconds because
    ''' of fff.
    ''' </summary>
    Private m_TextShowTimeStampFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    Private m_Order As Integer = 0

    <System.ComponentModel.Description("Tag Path"), System.ComponentModel.Category("OPC Systems")> Property TagPath() As String
        Get
            Return m_TextTagPath
        End Get
        Set(ByVal Value As String)
            m_TextTagPath = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Text to display when Tag has bad quality")> Property BadQualityText() As String
        Get
            Return m_TextBadQualityText
        End Get
        Set(ByVal Value As String)
            m_TextBadQualityText = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Format string for Tag that has a floating point value")> Property FormatFloat() As String
        Get
            Return m_TextFormatFloat
        End Get
        Set(ByVal Value As String)
            m_TextFormatFloat = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Format string for Tag that has a integer value")> Property FormatInteger() As String
        Get
            Return m_TextFormatInteger
        End Get
        Set(ByVal Value As String)
            m_TextFormatInteger = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Text to display when Tag value is a Boolean and is True")> Property FormatBooleanTrue() As String
        Get
            Return m_TextFormatBooleanTrue
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanTrue = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Text to display when Tag value is a Boolean and is False")> Property FormatBooleanFalse() As String
        Get
            Return m_TextFormatBooleanFalse
        End Get
        Set(ByVal Value As String)
            m_TextFormatBooleanFalse = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Display Timestamp of Tag instead of the value")> Property ShowTimeStamp() As Boolean
        Get
            Return m_TextShowTimeStamp
        End Get
        Set(ByVal Value As Boolean)
            m_TextShowTimeStamp = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Format string for Timestamp when ShowTimeStamp is enabled")> Property ShowTimeStampFormat() As String
        Get
            Return m_TextShowTimeStampFormat
        End Get
        Set(ByVal Value As String)
            m_TextShowTimeStampFormat = Value
        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Order of Tag Message within the scrolling text message")> Property Order() As Integer
        Get
            Return m_Order
        End Get
        Set(ByVal Value As Integer)
            m_Order = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the tag path, so lists and the property grid show the path. An unset path shows as
    ''' an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_TextTagPath
    End Function

    ''' <summary>
    ''' Keeps every field at its declared default.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads keys suffixed with intIndex, matching GetObjectData; index 2 reads TagMessageVersion2,
    ''' TextTagPath2 and so on. GetInt32 throws if the version key is missing for that index.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext, ByVal intIndex As Integer)
        Dim intSavedTextTagMessageVersion As Integer
        '  Load state here
        intSavedTextTagMessageVersion = info.GetInt32("TagMessageVersion" & intIndex)

        ' At version 1 or greater we will bring things back
        If intSavedTextTagMessageVersion >= 1 Then
            ' Only a stored version of 1 or more restores fields. Anything lower leaves the
            ' defaults in place.
            m_TextTagPath = info.GetString("TextTagPath" & intIndex)
            m_TextBadQualityText = info.GetString("TextBadQualityText" & intIndex)
            m_TextFormatFloat = info.GetString("TextFormatFloat" & intIndex)
            m_TextFormatInteger = info.GetString("TextFormatInteger" & intIndex)
            m_TextFormatBooleanTrue = info.GetString("TextFormatBooleanTrue" & intIndex)
            m_TextFormatBooleanFalse = info.GetString("TextFormatBooleanFalse" & intIndex)
            m_TextShowTimeStamp = info.GetBoolean("TextShowTimeStamp" & intIndex)
            m_TextShowTimeStampFormat = info.GetString("TextShowTimeStampFormat" & intIndex)
            m_Order = info.GetInt32("Order" & intIndex)
        End If
    End Sub

    ''' <summary>
    ''' Writes each persisted field under the same index-suffixed keys the constructor reads.
    ''' Calling this twice with the same index on one SerializationInfo makes AddValue throw on the
    ''' duplicate names.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext, ByVal intIndex As Integer)
        Dim intTextTagMessageVersion As Integer
        '  Save state here
        intTextTagMessageVersion = 1
        ' The reader checks this value before the other keys, so adding keys needs a higher
        ' version here and a matching branch in the constructor.
        info.AddValue("TagMessageVersion" & intIndex, intTextTagMessageVersion)
        info.AddValue("TextTagPath" & intIndex, m_TextTagPath)
        info.AddValue("TextBadQualityText" & intIndex, m_TextBadQualityText)
        info.AddValue("TextFormatFloat" & intIndex, m_TextFormatFloat)
        info.AddValue("TextFormatInteger" & intIndex, m_TextFormatInteger)
        info.AddValue("TextFormatBooleanTrue" & intIndex, m_TextFormatBooleanTrue)
        info.AddValue("TextFormatBooleanFalse" & intIndex, m_TextFormatBooleanFalse)
        info.AddValue("TextShowTimeStamp" & intIndex, m_TextShowTimeStamp)
        info.AddValue("TextShowTimeStampFormat" & intIndex, m_TextShowTimeStampFormat)
        info.AddValue("Order" & intIndex, m_Order)
    End Sub
End Class
