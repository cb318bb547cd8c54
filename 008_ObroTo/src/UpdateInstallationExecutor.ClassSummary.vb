''' <summary>
''' -code for the update
''' -code only for the update to mcegold updating from 3.2.10 and higher
''' </summary>
''' <remarks></remarks>
Public Class UpdateInstallationExecutor

End Class
