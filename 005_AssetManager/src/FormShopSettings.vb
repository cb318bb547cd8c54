''' <summary>
''' Declares the FormShopSettings class, and this declaration adds no members.
''' </summary>
Class FormShopSettings

End Class
