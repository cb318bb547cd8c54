Partial Class FormCostAnalysis
	Inherits System.Windows.Forms.Form

End Class
