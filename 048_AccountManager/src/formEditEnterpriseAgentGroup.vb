''' <summary>
''' Declares the assembly-internal formEditEnterpriseAgentGroup class, which has no members here.
''' </summary>
Friend Class formEditEnterpriseAgentGroup
End Class
