Namespace belmemex.mce
    '' Class build to handle calls for all the alert alarm actions....
    Public Class PolarizationIndexAlertAlarm
        Dim _refs As ReferenceObjects
        ''' <summary>
        ''' Shared, so each new instance replaces the component used by every instance.
        ''' </summary>
        Private Shared AA As Object
        Public Sub New(ByRef referenceObject As ReferenceObjects)
            _refs = referenceObject
            AA = _refs.UI.getComponentRef("Alert Alarm")
        End Sub

        Private Function LookupExceptionString(ByVal dataStatus As Integer, Optional ByRef colorStr As String = "") As String

            ' This function looks for a dataStatus and returns the message from the warning dataset 
            ' returns a color too...  Defaults to color blending into background...

            Try

                ' A late-bound call; any failure, including AA being Nothing, is reported and
                ' yields an empty message.
                Return AA.lookupException(dataStatus, colorStr)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                Return ""
            End Try
        End Function

    
    ''' <summary>
    ''' Keeps the test's polarization index (text, or its data status) in the data store and reports
    ''' it with its alert/alarm colour (measurement type 56).
    ''' </summary>
    Public Function AddAlarm(ByVal data As MceTestDataStore, ByVal ratio_text As String) As AlarmDisplay
        data.FinalPolarIndex = ratio_text
        Dim detection As New AlarmDetection(_refs)
        Return detection.RatioAlarm(data, ratio_text, data.PIDataStatus, 56, data.PILCStatus)
    End Function
End Class
End Namespace
