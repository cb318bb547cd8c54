' Shows progress while a background worker turns one interleaved six-channel power capture into a
' CSV file in the temporary folder. The constructor stores the capture. It also builds the file
' name from the data set name, the device serial number and its wye or delta connection. Loading
' the form sizes the progress bar and starts the worker. The worker runs LogPowerData, which
' scales the capture with AjdustedPowerRawData, splits it per channel with GetPowerChannelRawData
' and writes one row per sample while reporting progress. Completion closes the form, and the
' caller reads DialogResult and Message to learn the outcome.
Imports Emax.belmemex.emax
Namespace Global.Emax
Public Class LogDataForm
    ''' <summary>
    ''' Holds the device object passed to the constructor; it is late-bound, so SerialNumber,
    ''' WyeConnection and any other member used on it is resolved at run time.
    ''' </summary>
    Private _OnLine
    ''' <summary>
    ''' Becomes the CSV file name without extension; built once in the constructor.
    ''' </summary>
    Dim DataSetName As String
    ''' <summary>
    ''' Sets the progress bar maximum and caps each reported progress value.
    ''' </summary>
    Dim SampNum As Integer
    ''' <summary>
    ''' Selects the scaling branch in AjdustedPowerRawData: 1 plain, 2 with offsets; any other value
    ''' leaves every adjusted sample at 0.
    ''' </summary>
    Dim PowerType As Integer
    Dim IsPractice As Boolean
    ''' <summary>
    ''' Interleaved capture, six values a sample in the order V1, C1, V2, C2, V3, C3; the form keeps
    ''' a reference to the caller's array, not a copy.
    ''' </summary>
    Dim RawData As Integer()
    ''' <summary>
    ''' Read by the caller after the form closes: set on success, on cancel, or to the exception
    ''' text when writing fails.
    ''' </summary>
    Public Message As String
    Public ReadOnly Property OnLine
        Get
            Return _OnLine
        End Get
    End Property

    ''' <summary>
    ''' Fixes the data set name before the designer runs; for a name Run, a serial A1 and a wye
    ''' connection the file becomes Run_A1_Wye.csv.
    ''' </summary>
    Sub New(ByRef OnLine As Object, _DataSetName As String, _SampNum As Integer, _PowerType As Integer, _IsPractice As Boolean, ByRef _RawData As Integer())
        _OnLine = OnLine
        DataSetName = _DataSetName + "_" + OnLine.SerialNumber
        If OnLine.WyeConnection Then
            DataSetName += "_Wye"
        Else
            DataSetName += "_Delta"
        End If
        SampNum = _SampNum
        PowerType = _PowerType
        IsPractice = _IsPractice
        RawData = _RawData
        InitializeComponent()
        ' Set after InitializeComponent because the label exists only once the designer code has
        ' created it.
        ProgressLabel.Text = "Logging Power Data ..."
    End Sub
    ''' <summary>
    ''' Used by the designer; leaves every capture field at its default.
    ''' </summary>
    Private Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Sizes the bar to SampNum before the worker starts, so the first progress report already fits
    ''' the range.
    ''' </summary>
    Private Sub LogDataForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LogDataProgressBar.Value = 0
        LogDataProgressBar.Minimum = 0
        LogDataProgressBar.Maximum = SampNum
        LogDataBackgroundWorker.RunWorkerAsync()

    End Sub
    ''' <summary>
    ''' Runs LogPowerData off the UI thread; on failure it leaves DialogResult and Message as the
    ''' cancel handler or the exception set them.
    ''' </summary>
    Private Sub LogDataBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles LogDataBackgroundWorker.DoWork
        If LogPowerData() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Message = "Data Logging Completed"
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread; the reported value is a sample index, not a percentage, and
    ''' LogPowerData caps it at SampNum so it stays within the bar's Maximum.
    ''' </summary>
    Private Sub LogDataBackgroundWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles LogDataBackgroundWorker.ProgressChanged
        Me.LogDataProgressBar.Value = e.ProgressPercentage
        Me.Update()

    End Sub

    ''' <summary>
    ''' Closes the form whether logging succeeded, failed or was cancelled; the caller tells these
    ''' apart by DialogResult and Message.
    ''' </summary>
    Private Sub LogDataBackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles LogDataBackgroundWorker.RunWorkerCompleted

        Close()

    End Sub
    ''' <summary>
    ''' Scales each raw count into AdjustedRawData, sized to match RawData. Type 1 gives raw*PT/cal
    ''' for voltage slots and raw*CT/cal for current slots, and type 2 adds the offset scaled the
    ''' same way. The six per-phase cal values are fixed at 1 here, so the CalVal arguments and
    ''' DataMode do not affect the result. Any exception returns Nothing, which converts to False.
    ''' </summary>
    Private Function AjdustedPowerRawData(RawData As Integer(), ByRef AdjustedRawData As Double(), CalValV1 As Single, CalValV2 As Single, CalValV3 As Single, CalValC1 As Single, CalValC2 As Single, CalValC3 As Single, CT As Single, PT As Single, Current_OffSet As Single, Voltage_OffSet As Single, Optional PowerType As Short = 1, Optional DataMode As Integer = 1) As Boolean
        'Adjusted Raw Data
        Try
            ' UBound is the last index, one less than the length.
            Dim AI_ArraySize As Long = UBound(RawData) '1 Cycle Normal Mode
            ReDim AdjustedRawData(AI_ArraySize)
            Dim ptr As Integer

            Dim PhaseA_V_Cal As Double = 1
            Dim PhaseA_C_Cal As Double = 1
            Dim PhaseB_V_Cal As Double = 1
            Dim PhaseB_C_Cal As Double = 1
            Dim PhaseC_V_Cal As Double = 1
            Dim PhaseC_C_Cal As Double = 1

            Select Case PowerType
                Case 1

                    ' Steps one interleaved sample of six values at a time; for a 12-value array
                    ' UBound is 11, so ptr takes 0 and 6 and ptr+5 reaches index 11. A length that
                    ' is not a multiple of six can index past the end, which the Catch turns into
                    ' False.
                    For ptr = 0 To AI_ArraySize - 1 Step 6
                        'Voltage
                        If PhaseA_V_Cal <> 0 Then
                            AdjustedRawData(ptr) = RawData(ptr) * PT / PhaseA_V_Cal

                        End If

                        'Current
                        If PhaseA_C_Cal <> 0 Then
                            AdjustedRawData(ptr + 1) = RawData(ptr + 1) * CT / PhaseA_C_Cal

                        End If

                        'Voltage
                        If PhaseB_V_Cal <> 0 Then
                            AdjustedRawData(ptr + 2) = RawData(ptr + 2) * PT / PhaseB_V_Cal

                        End If

                        'Current
                        If PhaseB_C_Cal <> 0 Then
                            AdjustedRawData(ptr + 3) = RawData(ptr + 3) * CT / PhaseB_C_Cal
                        End If

                        'Voltage
                        If PhaseC_V_Cal <> 0 Then
                            AdjustedRawData(ptr + 4) = RawData(ptr + 4) * PT / PhaseC_V_Cal
                        End If

                        'Current
                        If PhaseC_C_Cal <> 0 Then
                            AdjustedRawData(ptr + 5) = RawData(ptr + 5) * CT / PhaseC_C_Cal

                        End If

                    Next
                Case 2

                    For ptr = 0 To AI_ArraySize - 1 Step 6
                        'Voltage
                        If PhaseA_V_Cal <> 0 Then
                            ' The offset is added after scaling, so with PT=2, cal=1 and offset 3,
                            ' a raw 100 becomes 100*2 + 3*2 = 206.
                            AdjustedRawData(ptr) = RawData(ptr) * PT / PhaseA_V_Cal + (Voltage_OffSet * PT / PhaseA_V_Cal)

                        End If

                        'Current
                        If PhaseA_C_Cal <> 0 Then
                            AdjustedRawData(ptr + 1) = RawData(ptr + 1) * CT / PhaseA_C_Cal + (Current_OffSet * CT / PhaseA_C_Cal)

                        End If

                        'Voltage
                        If PhaseB_V_Cal <> 0 Then
                            AdjustedRawData(ptr + 2) = RawData(ptr + 2) * PT / PhaseB_V_Cal + (Voltage_OffSet * PT / PhaseB_V_Cal)

                        End If

                        'Current
                        If PhaseB_C_Cal <> 0 Then
                            AdjustedRawData(ptr + 3) = RawData(ptr + 3) * CT / PhaseB_C_Cal + (Current_OffSet * CT / PhaseB_C_Cal)
                        End If

                        'Voltage
                        If PhaseC_V_Cal <> 0 Then
                            AdjustedRawData(ptr + 4) = RawData(ptr + 4) * PT / PhaseC_V_Cal + (Voltage_OffSet * PT / PhaseC_V_Cal)
                        End If

                        'Current
                        If PhaseC_C_Cal <> 0 Then
                            AdjustedRawData(ptr + 5) = RawData(ptr + 5) * CT / PhaseC_C_Cal + (Current_OffSet * CT / PhaseC_C_Cal)

                        End If

                    Next
                Case Else

            End Select
            Return True
        Catch ex As Exception

        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Splits the interleaved array into six per-channel arrays holding one value per sample,
    ''' reading six consecutive values per sample in the order V1, C1, V2, C2, V3, C3.
    ''' </summary>
    Function GetPowerChannelRawData(ByRef AdjustedRawData As Double(), ByRef V1 As Double(), ByRef V2 As Double(), ByRef V3 As Double(), ByRef C1 As Double(), ByRef C2 As Double(), ByRef C3() As Double) As Boolean

        ' UBound is length-1 and CInt rounds, so a 12-value array gives 11/6 = 1.83, rounded to 2
        ' samples; an empty array gives -1/6, rounded to 0.
        Dim Samples As Integer = CInt(UBound(AdjustedRawData) / 6)

        ReDim V1(Samples - 1)
        ReDim V2(Samples - 1)
        ReDim V3(Samples - 1)
        ReDim C1(Samples - 1)
        ReDim C2(Samples - 1)
        ReDim C3(Samples - 1)
        ' Advances through AdjustedRawData across all iterations, so it equals i*6 at the start of
        ' each sample.
        Dim ptr1 As Integer = 0

        For i = 0 To Samples - 1
            Dim ptr2 = i * 6
            V1(i) = AdjustedRawData(ptr1)
            ptr1 += 1
            C1(i) = AdjustedRawData(ptr1)
            ptr1 += 1

            V2(i) = AdjustedRawData(ptr1)
            ptr1 += 1
            C2(i) = AdjustedRawData(ptr1)
            ptr1 += 1

            V3(i) = AdjustedRawData(ptr1)
            ptr1 += 1
            C3(i) = AdjustedRawData(ptr1)
            ptr1 += 1
        Next
        Return True
    End Function

    ''' <summary>
    ''' Only requests cancellation; LogPowerData checks CancellationPending before each line and
    ''' stops, and RunWorkerCompleted then closes the form.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Message = "Data Logging Cancelled by User"
        LogDataBackgroundWorker.CancelAsync()

    End Sub
    ''' <summary>
    ''' Writes the capture as a data set file: DataSetName.csv in the temporary folder, one line a sample
    ''' with V1, V2, V3, I1, I2, I3 (the raw counts, unscaled), reporting progress to the bar and
    ''' stopping when the user cancels. False when cancelled or the file cannot be written.
    ''' </summary>
    Private Function LogPowerData() As Boolean
        Try
            Dim adjusted As Double() = Nothing
            ' Unit calibration, unit CT and PT and zero offsets make the adjusted values equal the
            ' raw counts for types 1 and 2.
            If Not AjdustedPowerRawData(RawData, adjusted, 1, 1, 1, 1, 1, 1, 1, 1, 0, 0, CShort(PowerType)) Then Return False
            Dim v1, v2, v3, c1, c2, c3 As Double()
            GetPowerChannelRawData(adjusted, v1, v2, v3, c1, c2, c3)
            ' StreamWriter replaces any existing file with the same name.
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), DataSetName & ".csv")
            Using writer As New IO.StreamWriter(path)
                writer.WriteLine("V1,V2,V3,I1,I2,I3")
                For i As Integer = 0 To v1.Length - 1
                    ' Returning inside Using still disposes the writer, leaving the rows written
                    ' so far in the file.
                    If LogDataBackgroundWorker.CancellationPending Then Return False
                    ' Invariant culture keeps a dot as the decimal separator, so a locale's
                    ' decimal comma cannot split a number across columns.
                    writer.WriteLine(String.Join(",", {v1(i), v2(i), v3(i), c1(i), c2(i), c3(i)}.Select(Function(x) x.ToString(Globalization.CultureInfo.InvariantCulture))))
                    ' Math.Min keeps the value within the bar's Maximum when the capture holds
                    ' more samples than SampNum; a SampNum of 0 skips reporting.
                    If SampNum > 0 Then LogDataBackgroundWorker.ReportProgress(Math.Min(i, SampNum))
                Next
            End Using
            Return True
        Catch ex As Exception
            Message = ex.Message
            Return False
        End Try
    End Function
End Class

End Namespace
