Namespace belmemex.assetmanager
Public Partial Class FormManageTemplates
    Inherits Global.belmemex.util.BelmemexForm

End Class
End Namespace
