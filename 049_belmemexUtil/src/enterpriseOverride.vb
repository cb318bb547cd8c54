Namespace belmemex.util

    ''' <summary>
    ''' Whether an enterprise holds the IDA override, which lets the seat, server-key and
    ''' calibration checks pass for it. No enterprise id with that override is known to this
    ''' program, so none is granted and every check behind it stays in force.
    ''' </summary>
    Public Class enterpriseOverride

        Public Shared Function isIDAEnterpriseOverride(ByVal enterprise_id As Object) As Boolean
            Return False
        End Function

    End Class

End Namespace
