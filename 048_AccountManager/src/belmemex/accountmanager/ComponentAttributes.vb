' Holds a component's descriptive settings as auto-implemented String properties with no logic;
' even ImageIndex and Order are kept as text.
Namespace belmemex.accountmanager
Public Class ComponentAttributes
    Property ServiceLocation As String
    Property Caption As String
    Property ClassName As String
    Property InterfaceLocation As String
    Property ImageList As String
    Property ImageToLoad As String
    Property ImageIndex As String
    Property ComponentName As String
    Property Order As String
End Class
End Namespace
