' Decides, in asset-manager mode only, whether the user may launch a display suite and which suite
' name ("RECON" or "SIMPLE") to run. VerifyDisplaySuite reads the default site through the
' late-bound form reference and checks the requested right. If that fails, it tries a fallback
' right or component access. Any downgrade is passed to
' InformUserNoPermissionsForSelectedDisplayMode for the user notice. The chosen name comes back
' through the ByRef parameter, and the Boolean says whether launch may go on.
#Region "Imports"

Imports belmemex.util

#End Region

Namespace belmemex.ui
Public Class DisplaySuite

    ''' <summary>
    ''' Declared as Object even though the constructor takes a MainForm, so every member call
    ''' through it is late-bound and resolved at run time; an unknown member throws and lands in
    ''' VerifyDisplaySuite's catch.
    ''' </summary>
    Private _uiRef As Object

#Region "Constructors"

    Public Sub New(ByVal references As MainForm)
        _uiRef = references
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns True to allow launch and sets suiteName only on paths that pick a suite; after the
    ''' early mode exit or for ids other than 21 or 22, the caller's value is left unchanged.
    ''' Example: id 22 without right 22 but with component access 5 gives "SIMPLE", a notice, and
    ''' True.
    ''' </summary>
    Public Function VerifyDisplaySuite(ByVal selectedDisplayModeRightId As Integer, ByRef suiteName As String) As Boolean
        If (_uiRef.appMode <> AppMode.AssetManagerMode) Then Return True

        Try
            ' Check if the user has rights to launch the suite of displays
            Dim defaultSite As String = _uiRef.getComponentRef("AssetManager").methodInterface("getDefaultSite")
            Dim isDefaultSiteEmpty = String.IsNullOrEmpty(defaultSite)
            ' Rights are checked before the empty-site test, but with an empty site the result is
            ' only logged.
            Dim hasRights As Boolean = _uiRef.CheckRights(selectedDisplayModeRightId, defaultSite)
            Debug.WriteLine(String.Format("User has right to selected mode {0}: {1}", selectedDisplayModeRightId, hasRights))

            If isDefaultSiteEmpty Then

                If _uiRef.DevelopmentMode Then
                    Debug.WriteLine("In Development Mode : Default Site is empty - skipping the check")
                    ' With no site, only ids 22 and 21 pick a suite; any other id still returns
                    ' True with suiteName unchanged.
                    Select Case selectedDisplayModeRightId
                        Case 22
                            suiteName = "RECON"
                        Case 21
                            suiteName = "SIMPLE"
                    End Select
                    Return True
                Else
                    MessageBox.Show(MultiLang.Translate("A default site is required to run MCEGold in Station Tester mode. An administrator must select a default site under Options > Asset Management Preferences while in Network Desktop mode."), MultiLang.Translate("No Default Site Selected"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

            End If

            ' Reached only with a non-empty default site.
            Select Case selectedDisplayModeRightId
                Case 22
                    If hasRights Then
                        suiteName = "RECON"
                    ElseIf _uiRef.checkComponentAccess(5) Then
                        ' Offer a lower suite of display that the user has access to
                        suiteName = "SIMPLE"
                        InformUserNoPermissionsForSelectedDisplayMode(suiteName)
                    Else
                        MessageBox.Show(MultiLang.Translate("You do not have enough rights to run in Advanced mode and do not have a Module Activation Key for Basic Mode. You will not be allowed to run MCEGold."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                Case 21
                    If hasRights Then
                        suiteName = "SIMPLE"
                    ElseIf _uiRef.CheckRights(22, defaultSite) Then
                        ' Without rights for 21 the user is moved to RECON only when rights for 22
                        ' are granted; otherwise launch is refused.
                        suiteName = "RECON"
                        InformUserNoPermissionsForSelectedDisplayMode(suiteName)
                    Else
                        MessageBox.Show(MultiLang.Translate("You currently have no rights to run MCEGold in Station Tester mode. Please contact an administrator to have rights assigned."), MultiLang.Translate("Permission Denied"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
            End Select

            Return True

        Catch ex As Exception
            ' Any failure, including a late-bound call that cannot be resolved, blocks the launch.
            Debug.DisplayError(ex, "")
            Return False
        End Try

    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Shows the notice for the suite the user is moved to; the caller passes only "RECON" or
    ''' "SIMPLE". For any other value both display names stay empty, so the denial box is followed
    ''' by the formatted notice with blank names.
    ''' </summary>
    Private Sub InformUserNoPermissionsForSelectedDisplayMode(suiteName As String)
        Dim currentDisplaySuite As String = ""
        Dim lowerDisplaySuite As String = ""

        Select Case suiteName
            Case "RECON"
                currentDisplaySuite = "Normal"
                lowerDisplaySuite = "Simplified"
            Case "SIMPLE"
                currentDisplaySuite = "Simplified"
                lowerDisplaySuite = "Normal"
            Case Else
                MessageBox.Show(MultiLang.Translate("You currently have no rights to run MCEGold in Station Tester mode. Please contact an administrator to have rights assigned."), MultiLang.Translate("Permission Denied"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Select

        MessageBox.Show(MultiLang.TranslateFormat("You do not have sufficient rights to run in the {0} display mode. As a result, MCEGold will run in the {1} display mode.", lowerDisplaySuite, currentDisplaySuite), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

#End Region

End Class
End Namespace
