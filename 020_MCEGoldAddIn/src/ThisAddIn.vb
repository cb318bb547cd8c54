''' <summary>
''' The add-in's start, as Word starts an application-level add-in: Word hands it its application object, and the add-in
''' gives Word the ribbons it shows (the MCEGold tab). The ribbon reaches Word through Globals.
''' </summary>
Public Class ThisAddIn

    ''' <summary>The Word application the add-in runs in: its active document and selection.</summary>
    Friend Application As Word.Application

    Public Sub New(ByVal application As Word.Application)
        Me.Application = application
        Globals.Factory = New Microsoft.Office.Tools.Word.ApplicationFactory()
        Globals.ThisAddIn = Me
    End Sub

    ''' <summary>The ribbons Word shows for the add-in.</summary>
    Public Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.RibbonBase()
        Return New Microsoft.Office.Tools.Ribbon.RibbonBase() {New MCEGoldRibbon()}
    End Function

End Class

''' <summary>The add-in's shared objects: the running add-in and the factory of its ribbon and document wrappers.</summary>
Friend NotInheritable Class Globals

    Private Sub New()
    End Sub

    Friend Shared ThisAddIn As ThisAddIn
    Friend Shared Factory As Microsoft.Office.Tools.Word.ApplicationFactory

End Class
