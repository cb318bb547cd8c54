' Holds the values a new asset is created with: name, location, creating agent, creation time, and
' asset class, type and model ids, each behind a plain get/set property. The two date methods
' chain: DateInDisplayFormat converts the string that DateInMimosaFormat builds from the stored
' DateTime.
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms

Imports Timer = System.Timers.Timer
Imports belmemex.util
Imports Timers = System.Timers
Imports System.Data.SqlClient

''' <summary>
''' As a Structure it is copied on every assignment or ByVal pass, so edits made to a copy never
''' reach the original.
''' </summary>
Public Structure AssetCreationInformation

    Private _name As String
    Private _location As String
    Private _createdBy As GuiItem
    Private _dateCreated As DateTime
    Private _belmemex_as_class_id As Integer
    Private _belmemex_as_type_id As Integer
    Private _modelId As Integer

    Public Property BelmemexAssetTypeId As Integer
        Get
            Return _belmemex_as_type_id
        End Get
        Set(ByVal value As Integer)
            _belmemex_as_type_id = value
        End Set
    End Property

    Public Property BelmemexAssetClassId As Integer
        Get
            Return _belmemex_as_class_id
        End Get
        Set(ByVal value As Integer)
            _belmemex_as_class_id = value
        End Set
    End Property

    Public Property ModelId As Integer
        Get
            Return _modelId
        End Get
        Set(ByVal value As Integer)
            _modelId = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Public Property Location As String
        Get
            Return _location
        End Get
        Set(value As String)
            _location = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Agent, but the value is kept in _createdBy.
    ''' </summary>
    Public Property Agent As GuiItem
        Get
            Return _createdBy
        End Get
        Set(value As GuiItem)
            _createdBy = value
        End Set
    End Property

    Public Property DateCreated As DateTime
        Get
            Return _dateCreated
        End Get
        Set(value As DateTime)
            _dateCreated = value
        End Set
    End Property

    Public Function DateInMimosaFormat() As String
        Return General.convertTestDateTime(_dateCreated, 0)
    End Function

    Public Function DateInDisplayFormat() As String
        ' Works from the Mimosa-format string rather than from _dateCreated itself, so both
        ' outputs rest on the same conversion.
        Return BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(DateInMimosaFormat())
    End Function

End Structure
