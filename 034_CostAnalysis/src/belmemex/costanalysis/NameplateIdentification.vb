' Holds the text fields of an asset's nameplate identification as plain string properties with no
' validation. Clone copies each field into a new instance, so a copied AssetInfo does not share
' this object.
Option Explicit On
Option Strict On

Namespace belmemex.costanalysis
'''** Class: NameplateIdentification
'''** Description: Class that contains the fields from the asset nameplate identification section
'''** Notes:
'''** Modification: New class 04/22/13
Public Class NameplateIdentification
    Implements ICloneable

    ''' <summary>
    ''' Every field except _serialNum starts as an empty string. _serialNum starts as Nothing, so
    ''' SerialNumber returns Nothing until it is assigned.
    ''' </summary>
    Private _location As String = ""
    Private _motorName As String = ""
    Private _assetUUID As String = ""
    Private _circuit As String = ""
    Private _motorType As String = ""
    Private _manufacturer As String = ""
    Private _modelNum As String = ""
    Private _serialNum As String
    Private _enclosure As String = ""
    Private _insulation As String = ""
    Private _frame As String = ""

    ''' <summary>
    ''' Setters store any value, including Nothing, without checks.
    ''' </summary>
    Public Property Location() As String
        Get
            Return _location
        End Get
        Set(ByVal value As String)
            _location = value
        End Set
    End Property
    Public Property MotorName() As String
        Get
            Return _motorName
        End Get
        Set(ByVal value As String)
            _motorName = value
        End Set
    End Property
    Public Property AssetUUID() As String
        Get
            Return _assetUUID
        End Get
        Set(ByVal value As String)
            _assetUUID = value
        End Set
    End Property
    Public Property Circuit() As String
        Get
            Return _circuit
        End Get
        Set(ByVal value As String)
            _circuit = value
        End Set
    End Property
    Public Property MotorType() As String
        Get
            Return _motorType
        End Get
        Set(ByVal value As String)
            _motorType = value
        End Set
    End Property
    Public Property Manufacturer() As String
        Get
            Return _manufacturer
        End Get
        Set(ByVal value As String)
            _manufacturer = value
        End Set
    End Property
    Public Property ModelNumber() As String
        Get
            Return _modelNum
        End Get
        Set(ByVal value As String)
            _modelNum = value
        End Set
    End Property
    Public Property SerialNumber() As String
        Get
            Return _serialNum
        End Get
        Set(ByVal value As String)
            _serialNum = value
        End Set
    End Property
    Public Property Enclosure() As String
        Get
            Return _enclosure
        End Get
        Set(ByVal value As String)
            _enclosure = value
        End Set
    End Property
    Public Property Insulation() As String
        Get
            Return _insulation
        End Get
        Set(ByVal value As String)
            _insulation = value
        End Set
    End Property
    Public Property Frame() As String
        Get
            Return _frame
        End Get
        Set(ByVal value As String)
            _frame = value
        End Set
    End Property

    ''' <summary>
    ''' Copies each of the eleven properties through its setter. .NET strings are immutable, so
    ''' sharing the string references still leaves the two objects independent: assigning a property
    ''' on one does not affect the other. A SerialNumber of Nothing stays Nothing in the copy.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim nameOut As New NameplateIdentification
        With nameOut
            .Location = Location
            .MotorName = MotorName
            .AssetUUID = AssetUUID
            .Circuit = Circuit
            .MotorType = MotorType
            .Manufacturer = Manufacturer
            .ModelNumber = ModelNumber
            .SerialNumber = SerialNumber
            .Enclosure = Enclosure
            .Insulation = Insulation
            .Frame = Frame
        End With
        Return nameOut
    End Function
End Class
End Namespace
