''' <summary>
''' Splash form that shows the version, licensee, application mode and model passed to its second
''' constructor, and lists the activated technologies as labels. SetActivatedTechLabel creates one
''' label per DataTable. Each label takes its text from the tech_type_name column of the table's
''' first row and is stacked 18 pixels below the previous one in PanelActivatedTech, so the third
''' table's label sits at Top 36. An empty collection leaves an empty array and adds no labels,
''' while a table with no rows raises an error when its first row is read.
''' </summary>
Public NotInheritable Class SplashScreen

    Dim lblActivatedTech(0) As Label

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The launcher's splash: the version, the licensee, the application mode and the model.
    ''' </summary>
    Public Sub New(ByVal versionText As String, ByVal licensedTo As String, ByVal appModeName As String, ByVal modelName As String)
        Me.New()
        Version.Text = versionText
        LabelLicensedTo.Text = licensedTo
        LabelAppMode.Text = appModeName
        LabelModel.Text = modelName
    End Sub

    Private Sub SplashScreen1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Public Sub SetActivatedTechLabel(ByVal TechDataTables As DataTableCollection)
        Dim iCnt As Integer = 0
        ReDim lblActivatedTech(TechDataTables.Count - 1)
        For Each DataTbl As DataTable In TechDataTables
            lblActivatedTech(iCnt) = New Label
            With lblActivatedTech(iCnt)
                .Height = 18
                .Width = 112
                .Font = New Font("Microsoft Sans Serif", 9, FontStyle.Regular)
                .Text = DataTbl.Rows(0)("tech_type_name")
                .Top = (iCnt * lblActivatedTech(iCnt).Height)
                .Left = 30
                .TextAlign = ContentAlignment.MiddleLeft
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                .Visible = True
                PanelActivatedTech.Controls.Add(lblActivatedTech(iCnt))
            End With
            iCnt += 1
        Next
    End Sub
End Class
