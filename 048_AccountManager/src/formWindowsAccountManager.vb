''' <summary>
''' Declares a class with no members, accessible only within its own assembly.
''' </summary>
Friend Class formWindowsAccountManager
End Class
