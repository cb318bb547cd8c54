' Declares a class that has no members, fields or methods.
Imports KeyCommon
Public Class RegFilesLoader
  
End Class
