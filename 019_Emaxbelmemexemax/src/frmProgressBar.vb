''' <summary>The progress window that EmaxInterface keeps a reference to (its field progressbar).</summary>
Public Class frmProgressBar
    Inherits Form
End Class
