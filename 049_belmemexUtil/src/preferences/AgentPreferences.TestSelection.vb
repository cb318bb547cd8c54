Namespace belmemex.util

    ''' <summary>
    ''' The TestSelection preferences of the simplified test selection (025): whether an MCE standard
    ''' test also performs the RTG.
    ''' </summary>
    Partial Public Class AgentPreferences

        ''' <summary>
        ''' The table is added with its first row (defaults) the first time it is asked for.
        ''' </summary>
        Public ReadOnly Property TestSelection As TestSelectionDataTable
            Get
                If Not Tables.Contains("TestSelection") Then
                    Dim table As New TestSelectionDataTable
                    Tables.Add(table)
                    table.Rows.Add(table.NewTestSelectionRow)
                End If
                Return CType(Tables("TestSelection"), TestSelectionDataTable)
            End Get
        End Property

        Public Class TestSelectionDataTable
            Inherits TypedTable(Of TestSelectionRow)
            Public Sub New()
                MyBase.New("TestSelection")
                Columns.Add("McePerformRtgInStandardTest", GetType(Boolean)).DefaultValue = False
            End Sub
            Public Function NewTestSelectionRow() As TestSelectionRow
                Return CType(NewRow(), TestSelectionRow)
            End Function
        End Class

        Public Class TestSelectionRow
            Inherits DataRow
            Protected Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public Property McePerformRtgInStandardTest As Boolean
                Get
                    Return CBool(Me("McePerformRtgInStandardTest"))
                End Get
                Set(value As Boolean)
                    Me("McePerformRtgInStandardTest") = value
                End Set
            End Property
        End Class

    End Class

End Namespace
