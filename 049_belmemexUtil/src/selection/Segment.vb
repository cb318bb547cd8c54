Namespace belmemex.util.selection

    Public Class Segment
        Public segment_uuid As String = ""
        Public segment_site As String = ""
        Public name As String = ""
        Public sg_db_site As String = ""
        Public sg_db_id As String = ""
        Public sg_type_code As String = ""
        ''' <summary>A segment or a folder by its type, as the site navigator's tree tells them apart (UpdateActiveSelections sets the type).</summary>
        Public ReadOnly Property isSegment As Boolean
            Get
                Return sg_db_site = "0000000000000000"
            End Get
        End Property
        Public ReadOnly Property isFolder As Boolean
            Get
                Return sg_db_site = "000003F0066FD34F" AndAlso sg_db_id = "0"
            End Get
        End Property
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
