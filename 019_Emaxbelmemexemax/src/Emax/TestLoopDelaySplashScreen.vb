' Countdown form shown during a test-loop delay. It is built with the loop's start time and the
' delay in seconds. Each Timer1 tick shows the seconds left and closes the form once the delay has
' passed. The Load handler first fills the labels from the application's assembly information,
' including the label later reused for the countdown.
Imports Emax.belmemex.emax
Namespace Global.Emax
Public NotInheritable Class TestLoopDelaySplashScreen

   Private _LoopStartTime As Date
   Private _LoopDelay As Long

   Public Sub New(ByVal LoopStartTime As Date, ByVal LoopDelay As Long)

      _LoopStartTime = LoopStartTime
      _LoopDelay = LoopDelay

      ' This call is required by the designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.

   End Sub

   Private Sub TestLoopDelaySplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

      If Global.Emax.belmemex.emax.My.Application.Info.Title <> "" Then
         TimeRemaining.Text = Global.Emax.belmemex.emax.My.Application.Info.Title
      Else
         TimeRemaining.Text = System.IO.Path.GetFileNameWithoutExtension(Global.Emax.belmemex.emax.My.Application.Info.AssemblyName)
      End If

      ' The label's designer text serves as the format string, and the version parts fill its
      ' numbered placeholders.
      Version.Text = System.String.Format(Version.Text, _
                                          Global.Emax.belmemex.emax.My.Application.Info.Version.Major, _
                                          Global.Emax.belmemex.emax.My.Application.Info.Version.Minor, _
                                          Global.Emax.belmemex.emax.My.Application.Info.Version.Build, _
                                          Global.Emax.belmemex.emax.My.Application.Info.Version.Revision)
      Version.Text = System.String.Format(Version.Text, _
                                          Global.Emax.belmemex.emax.My.Application.Info.Version.Major, _
                                          Global.Emax.belmemex.emax.My.Application.Info.Version.Minor)

      Copyright.Text = Global.Emax.belmemex.emax.My.Application.Info.Copyright

   End Sub

   Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

      ' CLng rounds the elapsed time to whole seconds: with a 10-second delay and 3.4 s elapsed
      ' this gives 3, so 7 is shown, and the form closes once the rounded value reaches 10.
      Dim SecondsSinceStart As Long = CLng((Date.Now - _LoopStartTime).TotalSeconds)

      If SecondsSinceStart < _LoopDelay Then
         If TimeRemaining.ToString() <> SecondsSinceStart.ToString() Then
            TimeRemaining.Text = CStr(_LoopDelay - SecondsSinceStart)
         End If
      Else
         Me.Close()
      End If

   End Sub

   Private Sub ContinueLooping_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
      Me.Close()
   End Sub
End Class
End Namespace
