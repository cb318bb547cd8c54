' Chooses a number cell type for spreadsheet cells and saves the power test data through the
' ISaveTestData contract.
Imports Emax.belmemex.emax.FactorUtil
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Emax.lib.utilities
Imports System.Drawing.Printing

Partial Public Class FormPowerResults
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    Private Function getCellTypeDefaulNumPlaces(ByVal incoming_cells As Cell,
                                                Optional ByVal def_decimal_places As Short = 2) As Object

        Try
            ' A nonzero value gets a new NumberCellType with the requested places, 2 by default; a
            ' zero value keeps the cell's current type.
            If incoming_cells.Value <> 0 Then
                Dim result As New NumberCellType()
                result.DecimalPlaces = def_decimal_places
                Return result

            End If
            Return incoming_cells.CellType

        Catch ex As Exception
            ' If comparing the value throws, the cell's existing type is kept.
            Return incoming_cells.CellType

        End Try

    End Function

#Region "Implements ISaveTestData"

    'Save data that is not in the datatable.
    Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        ' Returns True whenever SaveTest finishes without throwing.
        Return True
    End Function

#End Region

End Class
