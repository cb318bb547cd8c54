' Declares ContinuousPower, a friend class in the Emax namespace with no members.
Imports Emax.belmemex.emax
Namespace Global.Emax
Friend Class ContinuousPower
End Class
End Namespace
