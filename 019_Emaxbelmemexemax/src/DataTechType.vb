Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex.emax.ActiveTestData

Module DataTechType
    ''' <summary>
    ''' Offline data is judged by its stored scalar rows, and live data (a test on demand, or EmaxDataCapture's Mode.Test) by the licence on uiRef.
    ''' uiRef is late-bound and must expose licensing.isModular.
    ''' </summary>
    Public Function IsPSeries(commonATD As clsCommon, ByRef uiRef As Object) As Boolean
        Select Case commonATD.m_Mode
            Case Mode.eOffline
                Return ATDDataIsPSeries(commonATD)
            Case Mode.eLive, Mode.Test
                Return LiveDataIsPSeries(uiRef)
        End Select

        Return False    'should be unreachable, unless an invalid mode is passed
    End Function

    Private Function ATDDataIsPSeries(commonATD As clsCommon) As Boolean
        Dim found_rows() As System.Data.DataRow
        ' One scalar row with tech type 2 is enough.
        found_rows = commonATD.m_TestDataDataSet.Tables("q_belmemex_test_scalar_data").Select("belmemex_tech_type_id = 2")

        If found_rows.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function LiveDataIsPSeries(ByRef uiRef As Object) As Boolean
        ' A non-modular licence counts as P-series.
        If uiRef.licensing.isModular = False Then
            Return True
        Else
            Return False
        End If
    End Function
End Module
