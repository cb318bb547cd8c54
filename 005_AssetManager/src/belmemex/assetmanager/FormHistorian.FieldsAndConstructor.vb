' Holds the Historian form's shared state and builds the form. The constructor runs the designer
' setup first. It then points the time-series connection token at the server read from a local
' file. Next it decides from the active historian selection whether an asset or a segment is
' shown, fills the header labels, and resolves the asset-type id through the segment. Public
' fields carry the selected KPI, measurement location, interval and aggregation for the rest of
' the class, while private fields hold chart colors, loaded ranges and rendering flags. The color
' helpers turn stored color strings into opaque six-digit hex values for the plot.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports ScottPlot
Imports ScottPlot.Plottables
Imports ScottPlot.WinForms
Imports FarPoint.Win.Spread
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports belmemex.util
Imports System.Drawing.Imaging
Imports System.Runtime.ConstrainedExecution
Imports System.Timers
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Linq

Namespace belmemex.assetmanager
    Partial Public Class FormHistorian
        Inherits BelmemexForm

#Region "TAGLIB for Location Functions, Route/Segment Manager etc."

        Public intervalSelected As INTERVALTYPE = INTERVALTYPE.Minute
        Public durationInt As Integer = 1
        Public intervalInt As Integer = 1
        Public selectedDateIndexFromCursor As Integer = 0
        ''' <summary>
        ''' Placeholder only; the constructor always overwrites it with the selected asset or
        ''' segment UUID, because one branch of its asset/segment If-Else runs on every path.
        ''' </summary>
        Public historianUUID As String = "C457DD27-B18B-486C-9908-88DAE464DBA6"
        Public historianTestTypeID As String = "13"
        ''' <summary>
        ''' Set by the constructor: True only when a segment is selected and no asset is.
        ''' </summary>
        Public isSegment As Boolean = False
        Public userCustomConfig As New clsCustomHistorian
        Public tzOffset As Integer = 0
        Public selectedKPI As Integer = 2
        Public selectedMlocID As Integer = 1754
        Public kpiRelationshipDictionary As New Dictionary(Of String, Integer)
        Public aggregationDictionary As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' Stays 1 unless the constructor's segment lookup returns a usable belmemex_as_type_id.
        ''' </summary>
        Public selectedBelmemexASTypeID As Integer = 1
        Public selectedSectionID As Integer = 1
        Public aggregateFunction As Integer = 0
        Public firstLoading As Boolean = True
#End Region

#Region "TAGLIB form functions, loading, setting item selections"

        Private _siteCode As String = ""
        Private _agentOrgSite As String = ""
        Private _agentUUID As String = ""
        Private _zoomHighlightColor As String = "#AADDFC"
        Private _buttonPressedColor As String = "#909090"
        Private _lineColor As String = "#1A73E8"
        Private _cursorLineColor As String = "#6B7280"
        Private _ipOrDuplicateEAM As Boolean = False
        Private _belmemexTestTypeDS As New DataSet
        Private _runningTaskRoutine As Boolean = False
        Private _valid As Boolean = True
        Private _useCsvHistorianSource As Boolean = False
        Private _csvHistorianFilePath As String = ""
        ''' <summary>
        ''' These four range values start as NaN, and every comparison with NaN is False, so
        ''' ordinary range checks against them fail until they are assigned.
        ''' </summary>
        Private _loadedMinOADate As Double = Double.NaN
        Private _loadedMaxOADate As Double = Double.NaN
        Private _absoluteMinOADate As Double = Double.NaN
        Private _absoluteMaxOADate As Double = Double.NaN
        Private _isFetching As Boolean = False
        Private _anchorX As Double = Double.NaN
        Private _anchorY As Double = Double.NaN
        Private _hasAnchor As Boolean = False
        Private _hoursToFetch As Integer = 24
        Private _medianCadenceMinutes As Double = 2.0
        Private _cadenceProbed As Boolean = False
        Private _lastMouseMoveRefresh As DateTime = DateTime.MinValue
        Private _lastMousePixelX As Integer = -1
        Private _firstRenderDone As Boolean = False
        Private _alarmThresholdLines As New List(Of ScottPlot.Plottables.HorizontalLine)
        Private _showAlarmLines As Boolean = True
        Private _suppressChartTypeReplot As Boolean = False
        Private _alarmThresholdMinY As Double = Double.NaN
        Private _alarmThresholdMaxY As Double = Double.NaN
        Private _latestNonNaNValue As Double = Double.NaN
        Private _cursorPillBroughtToFront As Boolean = False
        ''' <summary>
        ''' Keyed by control instance, so each control holds at most one stored font size or bounds
        ''' rectangle.
        ''' </summary>
        Private _baseFontSizes As New Dictionary(Of System.Windows.Forms.Control, Single)
        Private _textScale As Double = 1.0
        Private _baseControlBounds As New Dictionary(Of System.Windows.Forms.Control, System.Drawing.Rectangle)

        ''' <summary>
        ''' Returns an opaque "#RRGGBB" string for colorInput, or the fallback when the input is
        ''' blank, transparent or unparsable, and logs which case applied under sourceTag.
        ''' </summary>
        Private Function NormalizeColorHex(colorInput As String, fallbackHex As String, sourceTag As String) As String
            ' A blank fallback becomes "#1A73E8"; a given fallback is only trimmed, never parsed,
            ' so it is returned exactly as passed.
            Dim fallback = If(String.IsNullOrWhiteSpace(fallbackHex), "#1A73E8", fallbackHex.Trim())
            ' A Nothing input becomes "" here, so it takes the empty branch below instead of
            ' failing on Trim.
            Dim candidate = If(colorInput, "").Trim()

            If String.IsNullOrWhiteSpace(candidate) Then
                Debug.WriteLine("[Historian:Color] " & sourceTag & " empty/null. Using fallback " & fallback)
                Return fallback
            End If

            Try
                ' FromHtml accepts "#RRGGBB", the "#RGB" shorthand and known color names, so
                ' "#ABC" parses as "#AABBCC" and "red" is also accepted.
                Dim colorValue = ColorTranslator.FromHtml(candidate)
                ' A zero alpha, for example from the name "Transparent", would draw nothing, so
                ' the fallback is used instead.
                If colorValue.A = 0 Then
                    Debug.WriteLine("[Historian:Color] " & sourceTag & " is transparent ('" & candidate & "'). Using fallback " & fallback)
                    Return fallback
                End If

                ' X2 gives two uppercase hex digits per channel and alpha is dropped, so "#1a73e8"
                ' comes back as "#1A73E8" and "red" as "#FF0000".
                Return $"#{colorValue.R:X2}{colorValue.G:X2}{colorValue.B:X2}"
            Catch ex As Exception
                Debug.WriteLine("[Historian:Color] " & sourceTag & " invalid ('" & candidate & "'). Using fallback " & fallback & ". " & ex.Message)
                Return fallback
            End Try
        End Function
        ''' <summary>
        ''' Converts whatever NormalizeColorHex returns to a ScottPlot color, so a valid input
        ''' always reaches the plot as an opaque six-digit hex value.
        ''' </summary>
        Private Function GetSafePlotColor(colorInput As String, fallbackHex As String, sourceTag As String) As ScottPlot.Color
            Dim hexValue = NormalizeColorHex(colorInput, fallbackHex, sourceTag)
            Return ScottPlot.Color.FromHex(hexValue)
        End Function
        ''' <summary>
        ''' Rewrites the two fields in place, so later reads get the normalized form, and uses each
        ''' field's own default as its fallback.
        ''' </summary>
        Private Sub NormalizeRuntimeColors()
            _lineColor = NormalizeColorHex(_lineColor, "#1A73E8", "line")
            _cursorLineColor = NormalizeColorHex(_cursorLineColor, "#6B7280", "cursor")
        End Sub
#Region "Initialize Module-Level variables and declarations Area"

#End Region

#Region "Forms Controls Area"

        Sub New(ByRef referenceObject As ReferenceObjects)
            MyBase.New(referenceObject, True)
            ' Timings go only to Debug output and do not affect behavior.
            Dim ctorSW As Stopwatch = Stopwatch.StartNew()
            Debug.WriteLine($"[Historian:Timing] === CONSTRUCTOR START === {DateTime.Now.ToString("HH:mm:ss.fff")}")

            _ref = referenceObject

            'This call is required by the designer.
            Dim noAssetMessage As String
            Try
                ' Wrap InitializeComponent() so a failure in any designer-generated control
                ' is logged to the Immediate Window before it is rethrown.
                Dim icSW As Stopwatch = Stopwatch.StartNew()
                Debug.WriteLine("[Historian:Timing] About to call InitializeComponent()")
                InitializeComponent()
                icSW.Stop()
                Debug.WriteLine($"[Historian:Timing] InitializeComponent() took {icSW.ElapsedMilliseconds}ms")
            Catch ex As Exception
                Debug.WriteLine($"[Historian:ERROR] InitializeComponent() FAILED: {ex.GetType().Name} - {ex.Message}")
                Debug.WriteLine($"[Historian:ERROR] Stack trace: {ex.StackTrace}")
                Throw
            End Try
            noAssetMessage = MultiLang.Translate("Please select an asset or segment for Historian")

            ' Add any initialization after the InitializeComponent() call.
            _pl = _ref.UI.getComponentRef("ProcessLayer") ' this needs to come first so the TSTD links for Runninghour and othersdata on segment and asset level can be established
            ' Exceptions from reading the connection file are not caught here, so they escape the
            ' constructor and the form is not created.
            setTSDConnection()
            ' When neither an asset nor a segment is selected, the message is shown but
            ' construction continues; the Else branch below then uses AssetUUID.
            If _ref.UI.activeSelection.historian.AssetSelected = False AndAlso _ref.UI.activeSelection.historian.SegmentSelected = False Then
                MessageBox.Show(MultiLang.Translate("Please select an asset or segment for Historian"))
            Else
                historianUUID = _ref.UI.activeSelection.historian.AssetUUID
            End If
            ' The segment view is chosen only when a segment is selected and no asset is; if both
            ' are selected, the asset wins.
            If _ref.UI.activeSelection.historian.AssetSelected = False AndAlso _ref.UI.activeSelection.historian.SegmentSelected = True Then
                isSegment = True
                historianUUID = _ref.UI.activeSelection.historian.SegmentUUID
                MyBase.Text = "PdMAEYE Historian - " & _ref.UI.activeSelection.historian.SegmentUUID
                ' These labels exist only after InitializeComponent has run, which is why this
                ' block comes after it.
                lblSiteName.Text = referenceObject.ActiveSelection.site.site_name
                lblAssetSegmentInfo.Text = _ref.UI.activeSelection.historian.SegmentName
                lblSegName.Visible = True
                lblAssetLabel.Visible = False
            Else
                isSegment = False
                historianUUID = _ref.UI.activeSelection.historian.AssetUUID
                MyBase.Text = "PdMAEYE Historian - " & _ref.UI.activeSelection.historian.AssetUUID
                lblSiteName.Text = referenceObject.ActiveSelection.site.site_name
                lblAssetSegmentInfo.Text = _ref.UI.activeSelection.historian.AssetName
                lblSegName.Visible = False
                lblAssetLabel.Visible = True
            End If

            ' do an asset-type specific check....coming from SegmentManager, the historian.SegmentUUID is already selected - possibly we can then skip this...
            Try
                ' For an asset whose segment is not yet known, the first segment row found for
                ' that asset supplies the segment UUID; a segment selection or an already-filled
                ' SegmentUUID skips the query.
                If isSegment = False AndAlso String.IsNullOrWhiteSpace(_ref.UI.activeSelection.historian.SegmentUUID) Then
                    Dim tableListSW As Stopwatch = Stopwatch.StartNew()
                    Dim ds_segment As DataSet = PdO.getAssetOnSegmentTableList("", "", _ref.UI.activeSelection.historian.AssetUUID, "")
                    tableListSW.Stop()
                    Debug.WriteLine($"[Historian:Timing] getAssetOnSegmentTableList() took {tableListSW.ElapsedMilliseconds}ms")

                    If ds_segment IsNot Nothing AndAlso ds_segment.Tables.Count > 0 AndAlso ds_segment.Tables(0).Rows.Count > 0 Then
                        ' Written back into the shared active selection, so the asset-type lookups
                        ' below use this segment; with no rows, SegmentUUID stays blank and those
                        ' lookups receive that.
                        _ref.UI.activeSelection.historian.SegmentUUID = ds_segment.Tables(0).Rows(0)("segment_uuid").ToString
                    End If
                ElseIf isSegment Then
                    Debug.WriteLine("[Historian:Timing] getAssetOnSegmentTableList() skipped — segment already selected")
                Else
                    Debug.WriteLine("[Historian:Timing] getAssetOnSegmentTableList() skipped — SegmentUUID already available")
                End If

                Dim assetTypeSW As Stopwatch = Stopwatch.StartNew()
                ' The asset-type lookup is tried first and the channel-info lookup only when it
                ' returns no rows. Both results are read the same way, so each must expose a
                ' belmemex_as_type_id column in its first table.
                Dim ds As DataSet = PdO.getAssetTypeIdOnSegment(_ref.UI.activeSelection.historian.SegmentUUID)
                Dim fastLookupHit As Boolean = (ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0)
                If Not fastLookupHit Then ds = PdO.getChannelInfoOnSegment(_ref.UI.activeSelection.historian.SegmentUUID)
                assetTypeSW.Stop()
                Debug.WriteLine($"[Historian:Timing] asset-type lookup took {assetTypeSW.ElapsedMilliseconds}ms (fastLookup={fastLookupHit})")

                ' selectedBelmemexASTypeID keeps its default of 1 when there are no rows or the
                ' value is DBNull. A non-numeric value throws inside Convert.ToInt32, and the
                ' surrounding Try ends the lookup with the default unchanged.
                If (ds IsNot Nothing) AndAlso (ds.Tables.Count > 0) AndAlso (ds.Tables(0).Rows.Count > 0) AndAlso (Not IsDBNull(ds.Tables(0).Rows(0)("belmemex_as_type_id"))) Then
                    selectedBelmemexASTypeID = Convert.ToInt32(ds.Tables(0).Rows(0)("belmemex_as_type_id").ToString)
                End If
            Catch ex As Exception

            End Try

            ' Site and agent values are read from the passed referenceObject's ActiveSelection,
            ' not from the historian selection used above.
            _siteCode = referenceObject.ActiveSelection.site.site_code
            _agentOrgSite = referenceObject.ActiveSelection.agent.agent_org_site
            _agentUUID = referenceObject.ActiveSelection.agent.agent_uuid
            ' Runs last, after the labels and title are set, to place the form over its parent.
            Me.CenterToParent()
            ctorSW.Stop()
            Debug.WriteLine($"[Historian:Timing] === CONSTRUCTOR END === total {ctorSW.ElapsedMilliseconds}ms")
        End Sub

        ''' <summary>
        ''' Reads the first row of table tsd_connect_string from the credentials file of the UI
        ''' folder. A missing file, table or row throws here uncaught, and in that case the
        ''' connection token is left untouched.
        ''' </summary>
        Public Sub setTSDConnection()
            Dim ds_dbCredenials As DataSet = New DataSet
            Dim strDBconnString As String = ""
            Dim strDBinstanceName As String = ""
            Dim strDBloginName As String = ""
            Dim strDBpassword As String = ""
            Dim strAssemblyLocation As String = _ref.UI.getUIAssemblyLocation
            ' The file is resolved relative to the UI assembly location, not the working
            ' directory.
            Dim strDBcredentials As String = System.IO.Path.Combine(strAssemblyLocation, "mcegold.dbc")
            ' As the program finds it (OpenLoginScreen): beside a build output folder ending in "bin", else in Req.
            If Not Application.StartupPath.ToLower().EndsWith("bin") Then strDBcredentials = System.IO.Path.Combine(strAssemblyLocation, "Req", "mcegold.dbc")

            ' The helper reads the XML whatever its text encoding, so the file can be loaded
            ' without knowing how it was saved.
            ds_dbCredenials = Global.belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(strDBcredentials)

            ' Only the first row is used and any further rows are ignored; a DBNull column gives
            ' "" through ToString rather than throwing.
            strDBconnString = Convert.ToString(ds_dbCredenials.Tables("tsd_connect_string").Rows(0)("server").ToString)
            strDBinstanceName = Convert.ToString(ds_dbCredenials.Tables("tsd_connect_string").Rows(0)("database").ToString)
            strDBloginName = Convert.ToString(ds_dbCredenials.Tables("tsd_connect_string").Rows(0)("userid").ToString)
            strDBpassword = Convert.ToString(ds_dbCredenials.Tables("tsd_connect_string").Rows(0)("password").ToString)

            ' Each call overwrites every token field, so the token always reflects the latest file
            ' contents.
            _ref.Pdo._TSDconnectToken.connectMode = 1 ' note that for pmd connection connect mode is not enumeratable dbconstr_special; the mode must be set in the compoents
            _ref.Pdo._TSDconnectToken.Server = strDBconnString
            _ref.Pdo._TSDconnectToken.Database = strDBinstanceName
            _ref.Pdo._TSDconnectToken.Login = strDBloginName
            _ref.Pdo._TSDconnectToken.Password = strDBpassword
            ' Dynamic port lookup is switched off on every call, whatever it was before.
            _ref.Pdo._TSDconnectToken.useDynamicPort = False
        End Sub


#End Region

#End Region

    End Class
End Namespace
