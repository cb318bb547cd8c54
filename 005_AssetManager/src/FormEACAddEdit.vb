''' <summary>
''' Declares the class without adding any fields, methods or behavior.
''' </summary>
Class FormEACAddEdit

End Class
