Imports System.Windows.Forms

' This class represents a menu item
''' <summary>
''' A MenuItem with extra public string fields that callers fill in directly.
''' </summary>
Public Class BelmemexMenuItem
    Inherits System.Windows.Forms.MenuItem

    Public name As String
    Public eventType As String
    Public type As String
    Public method As String
    Public componentName As String


End Class
