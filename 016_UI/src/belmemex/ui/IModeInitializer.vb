' Declares a mode-specific tester initialization step that receives a MemoryStream.
Imports System.IO

Namespace belmemex.ui
    Public Interface IModeInitializer
        Sub RunModeSpecificTesterInitialization(ByVal reg_memory_stream As MemoryStream)
    End Interface
End Namespace
