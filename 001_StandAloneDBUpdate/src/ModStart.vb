''' <summary>
''' The start: FormUpdate is the program's one form. With -auto_run the whole update runs inside its
''' constructor, and with -auto_close (or a start-up failure) the form is closed there already:
''' then there is nothing left to show.
''' </summary>
Module ModStart

    <STAThread()> _
    Sub Main()
        Application.EnableVisualStyles()
        Dim form As New FormUpdate
        If Not form.IsDisposed Then Application.Run(form)
    End Sub

End Module
