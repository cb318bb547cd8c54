''' <summary>
''' Declares the assembly-internal FormPasswordManager class, with no members in this body.
''' </summary>
Friend Class FormPasswordManager
End Class
