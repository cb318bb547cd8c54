' Declares VCFFTWaterfall, a friend class in the Emax namespace with no members.
Imports Emax.belmemex.emax
Namespace Global.Emax
Friend Class VCFFTWaterfall

End Class
End Namespace
