' Base for MCE test kinds: each runs a test against an MceTestDataStore, exposes status events and
' saves through ReferenceObjects.
Namespace belmemex.mce
Public MustInherit Class MceTestType
    Public MustOverride Function RunTest(ByRef data As MceTestDataStore, ByRef mceRun As Object) As TestResult
    Public MustOverride Property TestEvents As TestStatusUpdater
    Public MustOverride Function SaveTest(ByRef references As ReferenceObjects) As Boolean

End Class
End Namespace
