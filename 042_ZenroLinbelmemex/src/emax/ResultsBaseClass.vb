' Holds a result's display id, fixed at construction, together with chart-layout settings: a
' primary and secondary chart group set to opposite values, a scale index, and a chart DataSet
' assigned later.
Imports Microsoft.VisualBasic
Imports System

Namespace emax
Public Class ResultsBaseClass
    ' Displayed Id
    Private _displayId As String = ""
    Public ReadOnly Property DisplayId() As String
        Get
            Return _displayId
        End Get
    End Property

    Public Function FormID(ByVal test_type_id As Integer) As String
        ' The format pads to at least two digits, so type 7 with display id "A" gives "07A", and
        ' 123 gives "123A".
        Return Format(test_type_id, "0#") & _displayId
    End Function

    ' The chart group info
    Public Property chGroup_Prm() As Byte = 0
    Public Property chGroup_Sec() As Byte = 1

    ' The Scale Index
    Public Property ScaleIndex() As Int16 = 0

    ' The DataSet projected from the XML-data
    Public Property dsChartXML() As DataSet

    Public Sub New(ByVal displayId As String, ByVal primaryChartGroupIndex As Integer, scaleIndex As Integer)
        _displayId = displayId
        ' Any nonzero index, not only 1, makes the primary group 1 and the secondary group 0.
        If primaryChartGroupIndex = 0 Then
            chGroup_Prm = 0
            chGroup_Sec = 1
        Else
            chGroup_Prm = 1
            chGroup_Sec = 0
        End If
        Me.ScaleIndex = scaleIndex
    End Sub 'New
End Class
End Namespace
