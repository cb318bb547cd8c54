' Declares a tester initialization that takes a MemoryStream, plus a Boolean SerialIdMatchesDssId
' check.
Imports System.IO

Namespace belmemex.ui
    Public Interface ITechnologyInitializer
        Sub RunTesterInitialization(ByVal msReg As MemoryStream)
        Function SerialIdMatchesDssId() As Boolean
    End Interface
End Namespace
