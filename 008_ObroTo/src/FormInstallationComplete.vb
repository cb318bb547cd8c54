''' <summary>
''' The last page of a clean installation: FinalizeInstallation writes what it did (the licence, the
''' post-installation steps) on messageLabel while the page is shown in the main form.
''' </summary>
Public Class FormInstallationComplete

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

End Class
