''' <summary>
''' Declares an empty class that only code in the same assembly can access.
''' </summary>
Friend Class FormServerSettings
End Class
