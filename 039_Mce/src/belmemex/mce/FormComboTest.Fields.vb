Namespace belmemex.mce
''' <summary>The fields the other files of FormComboTest use and that none of them declares.</summary>
Partial Class FormComboTest
    Private components As System.ComponentModel.IContainer
End Class
End Namespace
