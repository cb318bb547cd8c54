''' <summary>
''' Declares no members; finishInstallationProcess only constructs it for updates.
''' </summary>
Public Class FinalizeUpdateInstallation

End Class
