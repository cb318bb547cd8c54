' Passes test progress, status text and results from the code running a test to whatever handlers
' are attached, by raising one event per kind of update. Overall and sub-test progress are
' reported separately, and no state is kept between calls. Both progress methods check the value
' before raising: a negative value throws ConstraintException, and a value above 100 is capped at
' 100.
Namespace belmemex.mce
Public Class TestStatusUpdater
    Event UpdateTestProgress(ByVal percentDone As Integer)
    Event UpdateTestStatus(ByVal message As String)
    Event UpdateSubTestProgress(ByVal percentDone As Integer)
    Event UpdateSubTestStatus(ByVal message As String)
    Event TestResult(ByVal result As TestResult)

    Public Sub UpdateTestProgressChanged(ByVal percentDone As Integer)
        If percentDone < 0 Then
            Throw New ConstraintException(Global.belmemex.util.MultiLang.Translate("Percent done cannot be less than 0"))
        End If
        ' A value of 150 is raised as 100, and -1 throws before any event fires, so handlers only
        ' ever receive 0 to 100.
        If percentDone > 100 Then
            percentDone = 100
        End If
        RaiseEvent UpdateTestProgress(percentDone)
    End Sub

    Public Sub TestStatusUpdate(ByVal message As String)
        RaiseEvent UpdateTestStatus(message)
    End Sub

    Public Sub UpdateSubTestProgressChanged(ByVal percentDone As Integer)
        If percentDone < 0 Then
            Throw New ConstraintException(Global.belmemex.util.MultiLang.Translate("Percent done cannot be less than 0"))
        End If
        If percentDone > 100 Then
            percentDone = 100
        End If
        RaiseEvent UpdateSubTestProgress(percentDone)
    End Sub

    Public Sub SubTestStatusUpdate(ByVal message As String)
        RaiseEvent UpdateSubTestStatus(message)
    End Sub

    Public Sub ReportTestResult(ByVal result As TestResult)
        RaiseEvent TestResult(result)
    End Sub
End Class

End Namespace
