''' <summary>
''' Declares the class; this declaration body adds no members or behavior.
''' </summary>
Class FormEACSiteManager

End Class
