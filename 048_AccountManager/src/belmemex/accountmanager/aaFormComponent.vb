' Holds plain records with public fields. One record describes a tree node or link element read
' from XML, together with its backing DataRow. The other pairs a link label's text with its tag.
Imports belmemex.data
Imports belmemex.util.MultiLang
Imports belmemex.util

Namespace belmemex.accountmanager

    Public Class NodeXMLInfo
        Public Name As String
        Public Caption As String
        Public NodeType As String 'ctrlElement.elementType(linklabel, node)
        Public Type As String
        Public method As String
        Public icon As String
        Public ContextMenu As String 'Stores the Context Menue from XML
        Public DataRow As DataRow
    End Class

    Public Class LinkLabelSetup
        Public text As String
        Public tag As String
    End Class
End Namespace
