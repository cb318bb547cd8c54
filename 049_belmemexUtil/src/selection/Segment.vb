Namespace belmemex.util.selection

    Public Class Segment
        Public segment_uuid As String = ""
        Public segment_site As String = ""
        Public name As String = ""
        Public sg_db_site As String = ""
        Public sg_db_id As String = ""
        Public sg_type_code As String = ""
        Public isSegment As Boolean
        Public isFolder As Boolean
        Public isDriveSegment As Boolean
        Public hasEAMAttached As Boolean
        Public eamUUID As Guid = Guid.Empty
        Public channelUUID As String = ""
        ' PdMAEYE tasks queued for this segment (bus task ids) and the one waited for.
        Public taskList As New List(Of Guid)
        Public taskListOnDemand As New List(Of Guid)
        Public currentTaskUUID As Object
        Public currentOnDemandTestTaskUUID As Object
        Public receivedCurrentTask As Boolean

        ''' <summary>A copy of this selection, kept by a form while the active selection changes.</summary>
        Public Function copy() As Segment
            Dim c = CType(MemberwiseClone(), Segment)
            c.taskList = New List(Of Guid)(taskList)
            c.taskListOnDemand = New List(Of Guid)(taskListOnDemand)
            Return c
        End Function
    End Class

End Namespace
