Namespace belmemex.report
Partial Class DesignerForm
    Inherits System.Windows.Forms.Form

End Class
End Namespace
