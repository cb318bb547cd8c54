''' <summary>
''' A single Boolean Save method whose optional arguments default to False, Nothing and True.
''' </summary>
Public Interface ISaveData
    Function Save(Optional ByVal FillDataSetOnly As Boolean = False, Optional _pdo As Object = Nothing, Optional _save As Boolean = True) As Boolean
End Interface
