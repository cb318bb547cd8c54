''' <summary>
''' Public class with no members, so it holds no data or behaviour.
''' </summary>
Public Class SegmentTracker

End Class
