Imports belmemex.util
Imports ZenroLin.belmemex.emax

Partial Public Class EmaxCalculations
    Implements ICloneable

    Public Shared ReleaseStatus As Boolean = True

    Public Shared OnLine As Object

    Public Shared UI As Object

    ''' <summary>
    ''' Clone this instance.
    ''' </summary>
    ''' <returns>a copy of the current object</returns>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' This is a shallow copy. The instance fields are Integers and a String, so the copy
        ' shares nothing mutable with the original. Shared fields are not per-instance and are
        ' unaffected.
        Return Me.MemberwiseClone()
    End Function


    'this function converts the raw data in the table (floats)into Base64 binaries to be sent to the application side
    Public Function ConvertRawBinaryToBase64(ByRef sp_raw_dataset As DataSet) As Boolean

        Dim raw_data() As Single

        Dim row_enumerator As IEnumerator

        ' If the table is missing, the dataset is left unchanged.
        If sp_raw_dataset.Tables("belmemex_sp_raw_data") IsNot Nothing Then
            row_enumerator = sp_raw_dataset.Tables("belmemex_sp_raw_data").Rows.GetEnumerator()
            While row_enumerator.MoveNext()
                Dim row As Object = row_enumerator.Current

                ' DBNull cells are skipped and stay DBNull, so empty captures pass through
                ' unchanged.
                If row("raw_data").GetType.ToString.ToLower <> "system.dbnull" Then
                    'this came out as a Single rather than a double
                    raw_data = row("raw_data")
                    Dim return_bytes As Byte() = Nothing

                    General.IEEEtoBinary(raw_data, return_bytes)

                    Dim as_base64_string As String
                    as_base64_string = Convert.ToBase64String(return_bytes)

                    ' The caller's dataset is rewritten in place. After this the column holds
                    ' Base64 text, not the numeric array.
                    row("raw_data") = as_base64_string
                End If

            End While
        End If

    End Function

    'this function converts the raw int32 data in the table into Base64 binaries to be sent to the application side
    Public Function ConvertInt32RawBinaryToBase64(ByRef incoming_dataset As DataSet) As Boolean

        Dim raw_data() As Int32

        Dim row_enumerator As IEnumerator

        ' If the table is missing, the dataset is left unchanged.
        If incoming_dataset.Tables("belmemex_sp_raw_data") IsNot Nothing Then
            row_enumerator = incoming_dataset.Tables("belmemex_sp_raw_data").Rows.GetEnumerator()
            While row_enumerator.MoveNext()
                Dim row As Object = row_enumerator.Current

                ' DBNull cells are skipped and stay DBNull.
                If row("raw_data").GetType.ToString.ToLower <> "system.dbnull" Then
                    raw_data = row("raw_data")
                    Dim return_bytes As Byte() = Nothing

                    General.IEEE32toBinary(raw_data, return_bytes)

                    Dim as_base64_string As String
                    as_base64_string = Convert.ToBase64String(return_bytes)

                    ' The caller's dataset is rewritten in place. After this the column holds
                    ' Base64 text, not the Int32 array.
                    row("raw_data") = as_base64_string
                End If

            End While
        End If

    End Function

    ''' <summary>
    ''' This copies the shared defaults in com into the per-test structure chosen by m_TestTypeId.
    ''' Test types not listed here are left untouched.
    ''' </summary>
    Private Function FillATDBasedOnTest(ByRef active_test_data As ActiveTestData) As Boolean
        'because emax is using the BOD as the data model (the RAW data is stored in the BOD),
        'we can not directly use the emax backfill data code.
        'the following code is designed to allow the eam backfilling in this object to work.

        Select Case active_test_data.com.m_TestTypeId
            Case eTestTypes.EccentricityA_Test
                active_test_data.eccen.CurrentScaleFactorA = active_test_data.com.defCSFactorA
                active_test_data.eccen.CurrentScaleFactorB = active_test_data.com.defCSFactorB
                active_test_data.eccen.CurrentScaleFactorC = active_test_data.com.defCSFactorC
                active_test_data.eccen.CurrentTransformer = active_test_data.com.defCurrentTransScale
                active_test_data.eccen.ProbeSetting = active_test_data.com.defProbeSetting
                active_test_data.eccen.rawData = active_test_data.com.defRawData
            Case eTestTypes.DCRamp_Test, eTestTypes.InrushA_Test, eTestTypes.MrIA_Test
                active_test_data.inrush.CurrentScaleFactorA = active_test_data.com.defCSFactorA
                active_test_data.inrush.CurrentScaleFactorB = active_test_data.com.defCSFactorB
                active_test_data.inrush.CurrentScaleFactorC = active_test_data.com.defCSFactorC
                active_test_data.inrush.CurrentTransformer = active_test_data.com.defCurrentTransScale
                active_test_data.inrush.Channel = active_test_data.com.defChannel
                active_test_data.inrush.ProbeSetting = active_test_data.com.defProbeSetting
                ' The default raw data goes to RMSData or RawData depending on capture type. For
                ' any other capture type neither is set.
                If active_test_data.inrush.CaptureType = eInRushCaptureType.RMS Then
                    active_test_data.inrush.RMSData = active_test_data.com.defRawData
                ElseIf active_test_data.inrush.CaptureType = eInRushCaptureType.RAW Then
                    active_test_data.inrush.RawData = active_test_data.com.defRawData
                End If
                active_test_data.inrush.PhaseConfiguration = active_test_data.com.defPhaseConfiguration
                active_test_data.inrush.PhaseAngle = active_test_data.com.defPhaseAngle
                active_test_data.inrush.MissingCurrents = active_test_data.com.defMissingCurrents
            Case eTestTypes.Power_Test, eTestTypes.StepVolt_Test, eTestTypes.SurgeComparison_Test
                active_test_data.power.VoltageScaleFactorA = active_test_data.com.defVSFactorA
                active_test_data.power.VoltageScaleFactorB = active_test_data.com.defVSFactorB
                active_test_data.power.VoltageScaleFactorC = active_test_data.com.defVSFactorC
                active_test_data.power.CurrentScaleFactorA = active_test_data.com.defCSFactorA
                active_test_data.power.CurrentScaleFactorB = active_test_data.com.defCSFactorB
                active_test_data.power.CurrentScaleFactorC = active_test_data.com.defCSFactorC
                active_test_data.power.CurrentTransformer = active_test_data.com.defCurrentTransScale
                active_test_data.power.PotentialTransformer = active_test_data.com.defPotentialTransScale
                active_test_data.power.PhaseConfiguration = active_test_data.com.defPhaseConfiguration
                active_test_data.power.PhaseRotationSeq = active_test_data.com.defPhaseRotationSeq
                active_test_data.power.PhaseAngle = active_test_data.com.defPhaseAngle
                active_test_data.power.MissingCurrents = active_test_data.com.defMissingCurrents
                active_test_data.power.ProbeSetting = active_test_data.com.defProbeSetting

                active_test_data.power.RawData = active_test_data.com.defRawData 'we might have issues here since the data structure is different from that of BelmeMex EMAX legacy data.

            Case eTestTypes.RotorEvaluation_Test, eTestTypes.FluxTrac_Test
                active_test_data.RotEval.CurrentScaleFactorA = active_test_data.com.defCSFactorA
                active_test_data.RotEval.CurrentScaleFactorB = active_test_data.com.defCSFactorB
                active_test_data.RotEval.CurrentScaleFactorC = active_test_data.com.defCSFactorC
                active_test_data.RotEval.CurrentTransformer = active_test_data.com.defCurrentTransScale
                active_test_data.RotEval.ProbeSetting = active_test_data.com.defProbeSetting
                active_test_data.RotEval.rawData = active_test_data.com.defRawData
            ' Demod only takes scale factor A, the transformer and the probe setting; no raw data
            ' or phase settings are copied.
            Case eTestTypes.Demod_Test
                active_test_data.demod.CurrentScaleFactorA = active_test_data.com.defCSFactorA
                active_test_data.demod.CurrentTransformer = active_test_data.com.defCurrentTransScale
                active_test_data.demod.ProbeSetting = active_test_data.com.defProbeSetting
        End Select

    End Function


    ''' <summary>
    ''' Processes the EAM capture.
    ''' </summary>
    ''' <param name="show_capture_data_internal_bod">The show capture data internal bod.</param>
    ''' <param name="asset_org_site">The asset org site.</param>
    ''' <param name="asset_uuid">The asset uuid.</param>
    ''' <param name="pdo">The PDO.</param>
    ''' <param name="costAnalysis">The cost analysis.</param>
    ''' <param name="charting">The charting.</param>
    ''' <param name="scm_config_dataset">The scm configuration dataset.</param>
    ''' <param name="sections_summary_dataset">The sections summary dataset.</param>
    ''' <returns>the complete processed eam capture data</returns>
    Public Function ProcessEAMCapture(
                            ByVal show_capture_data_internal_bod As String,
                            ByVal asset_org_site As String,
                            ByVal asset_uuid As String,
                            ByVal pdo As Object,
                            ByVal costAnalysis As Object,
                            ByVal charting As Object,
                            ByVal scm_config_dataset As DataSet,
                            ByVal sections_summary_dataset As DataSet
                        )

        Try
            Dim active_test_data As New ActiveTestData
            active_test_data = ProcessEAMCaptureATD(show_capture_data_internal_bod, asset_org_site, asset_uuid, pdo, costAnalysis, charting, scm_config_dataset, sections_summary_dataset, "", False)

            ' The XML comes from the template dataset held on the processed test data, not from
            ' the scm_config_dataset argument.
            Dim scm_config_dataset_xml As String = active_test_data.com.m_TestDataTemplate.GetXml

            Return scm_config_dataset_xml

        Catch ex As Exception
            ' Any failure comes back as text starting with "ProcessEAMRequest - EX:" instead of an
            ' exception, so callers must check for this prefix before parsing the result as XML.
            Return "ProcessEAMRequest - EX:" & ex.ToString()
        End Try

    End Function

    'takes a managed array of int32's and prints them out with one column per channel. this is to be used as a diagnostic tool.
    Public Sub createDiagnosticModeCSV(ByVal num_array() As Int32, ByVal number_of_channels As Integer, ByVal csv_name As String)
        ' Errors such as a missing c:\misc folder are swallowed, and the caller gets no sign that
        ' no file was written.
        Try
            Dim counter As Integer = 1

            Dim file_path As String
            ' The timestamp only goes down to the second, so two calls with the same csv_name in
            ' the same second write to the same path, and StreamWriter overwrites the earlier
            ' file.
            file_path = "c:\misc\EAMData" & csv_name & DateTime.Now.ToString("yyyy_MM_dd__T_HH_mm_ss") & ".csv"

            Dim sw As New IO.StreamWriter(file_path)

            ' Only 1, 3 and 6 channels get a header row; any other count writes data with no
            ' header.
            If number_of_channels = 1 Then
                sw.WriteLine("Channel 1")
            ElseIf number_of_channels = 3 Then
                sw.WriteLine("Channel 1, Channel 2, Channel 3")
            ElseIf number_of_channels = 6 Then
                sw.WriteLine("V1, C1, V2, C2, V3, C3")
            End If

            For Each element In num_array
                ' A newline follows every number_of_channels values and a comma follows the rest.
                ' With 6 values and 3 channels this gives two rows "a,b,c". If the count is not a
                ' multiple, the last row ends in a comma with no newline. If number_of_channels is
                ' 0 or less, counter never matches and every value lands on one line.
                If counter = number_of_channels Then
                    sw.Write(element.ToString & System.Environment.NewLine)
                    counter = 1
                Else
                    sw.Write(element.ToString & ",")
                    counter += 1
                End If
            Next

            sw.Close()
        Catch ex As Exception

        End Try
    End Sub

    'takes a managed array of doubles and prints them out with one column per channel. this is to be used as a diagnostic tool.
    Public Sub createAdjustedDiagnosticModeCSV(ByVal num_array() As Double, ByVal number_of_channels As Integer, ByVal csv_name As String)
        Try
            Dim counter As Integer = 1

            ' This is a relative path, so the file lands in the process's current working
            ' directory.
            Dim sw As New IO.StreamWriter("EAMData" & csv_name & DateTime.Now.ToString("yyyy_MM_dd__T_HH_mm_ss") & ".csv")

            If number_of_channels = 1 Then
                sw.WriteLine("Channel 1")
            ElseIf number_of_channels = 3 Then
                sw.WriteLine("Channel 1, Channel 2, Channel 3")
            ElseIf number_of_channels = 6 Then
                sw.WriteLine("V1, C1, V2, C2, V3, C3")
            End If

            For Each element In num_array

                ' A newline follows every number_of_channels values and a comma follows the rest.
                ' With 6 values and 3 channels this gives two rows. If number_of_channels is 0 or
                ' less, everything stays on one line.
                If counter = number_of_channels Then
                    sw.Write(element.ToString & System.Environment.NewLine)
                    counter = 1
                Else
                    sw.Write(element.ToString & ",")
                    counter += 1
                End If
            Next

            sw.Close()
        Catch ex As Exception

        End Try

    End Sub


End Class
