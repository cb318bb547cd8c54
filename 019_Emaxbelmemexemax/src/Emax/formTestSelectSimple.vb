' Declares an empty class visible only within its own assembly, without members.
Imports Emax.belmemex.emax
Namespace Global.Emax
Friend Class FormTestSelectSimple
End Class
End Namespace
