' Handles mouse clicks, drag feedback and context-menu setup on the report designer surface, and
' resolves report field placeholders to asset text. Clicks and drags pass a pointer position to
' controlAt to find the report control underneath. Clicks go through ValidateClickedControl, which
' selects the control, draws a blue highlight with HighlightShape and passes the control to the
' parent DesignerForm. Drags go through ValidateDraggedOverControl to HighlightDragOverShape,
' which draws a green highlight. Each highlight keeps its shape and that shape's original line
' color in shared fields. getFieldString reads _dsAssetList, which Load_dsAssetList fills, so that
' load must run before asset lookups return text.
Imports GrapeCity.ActiveReports.SectionReportModel
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects

Namespace belmemex.report
Partial Public Class belmemexDesigner
    Inherits GrapeCity.ActiveReports.Design.Designer

#Region "base methods"

    ''' <summary>
    ''' Sets the drop effect shown when a drag enters. Copy is the default; it becomes None only
    ''' when the pending drag item is the spread with ID "1314" and the pointer is not over the
    ''' control named "BigChart". The item is read from _ui's drag list, not from e.Data, which is
    ''' only checked for holding a string.
    ''' </summary>
    Private Sub MyBase_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs)
        Me.BringToFront()
        Dim rc As DragDropEffects = DragDropEffects.Copy

        If Not e.Data Is Nothing Then
            If e.Data.GetDataPresent(DataFormats.StringFormat) Then
                Dim belmemex_drag As methodInterfaceObjects.BelmemexRefType = _ui.activeselection.reportitems_dragdrop.dragitemslist
                ' ObjectType is compared case-insensitively through ToLower, while ObjectID must
                ' match exactly.
                If (belmemex_drag.ObjectType.ToLower() = "spread") And (belmemex_drag.ObjectID = "1314") Then
                    Dim shape_control As ARControl = Me.controlAt(New Point(e.X, e.Y))
                    If shape_control Is Nothing OrElse shape_control.Name <> "BigChart" Then
                        rc = DragDropEffects.None
                    End If
                End If
            End If
        End If
        e.Effect = rc
    End Sub

    ''' <summary>
    ''' Applies the same Copy/None rule as DragEnter on every move. A refused drop also skips the
    ''' drag-over highlight, so no green border appears where the drop would be rejected.
    ''' </summary>
    Private Sub MyBase_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs)
        Dim bValidate As Boolean = True
        Me.BringToFront()
        Dim rc As DragDropEffects = DragDropEffects.Copy

        If Not e.Data Is Nothing Then
            If e.Data.GetDataPresent(DataFormats.StringFormat) Then
                Dim belmemex_drag As methodInterfaceObjects.BelmemexRefType = _ui.activeselection.reportitems_dragdrop.dragitemslist
                If (belmemex_drag.ObjectType.ToLower() = "spread") And (belmemex_drag.ObjectID = "1314") Then
                    Dim shape_control As ARControl = Me.controlAt(New Point(e.X, e.Y))
                    If shape_control Is Nothing OrElse shape_control.Name <> "BigChart" Then
                        rc = DragDropEffects.None
                        bValidate = False
                    End If
                End If
            End If
        End If
        If bValidate Then
            ' DragEventArgs carry screen coordinates, so they are converted to client coordinates
            ' before the highlight lookup.
            Dim p As Point = Me.PointToClient(New Point(e.X, e.Y))
            ValidateDraggedOverControl(p.X, p.Y)
        End If

        e.Effect = rc
    End Sub

    ''' <summary>
    ''' Converts the client-relative mouse position to screen coordinates, so ValidateClickedControl
    ''' receives the same kind of point that OnClick passes from Control.MousePosition.
    ''' </summary>
    Private Sub MyBase_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim screen_pt As Point = Me.PointToScreen(e.Location)
        ValidateClickedControl(screen_pt.X, screen_pt.Y)
    End Sub

    ''' <summary>
    ''' Chooses which menu items are visible for the shape under the cursor. Only controls whose
    ''' name starts with "ShapeBorder" (InStr returns 1) get tailored items. Every other path leaves
    ''' inhibitContextMenu False, and the Finally block then shows only MINothing.
    ''' </summary>
    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs) Handles ContextMenu1.Popup
        Dim inhibitContextMenu As Boolean
        Try
            Dim currentcontrol As Object = Me.controlAt(New Point(Control.MousePosition.X, Control.MousePosition.Y))
            If currentcontrol Is Nothing Then
                ' This Return still runs the Finally block, so an empty spot gets the default
                ' MINothing-only menu.
                Return
            Else
                If InStr(currentcontrol.name, "ShapeBorder") <> 1 Then Return
            End If

            Dim shape_control As ARControl = currentcontrol
            _contextMenuControlName = currentcontrol.name
            _contextMenuSectionName = shape_control.Parent.name
            ' "ShapeBorder_ " is 13 characters long, and Mid is 1-based, so this takes the text
            ' after "ShapeBorder_" (12 characters). For example, "ShapeBorder_Remarks" gives
            ' "Remarks".
            Dim selected_shape As String = Mid(currentcontrol.name, "ShapeBorder_ ".Length)
            If shape_control.Parent.Type = GrapeCity.ActiveReports.Document.Section.SectionType.Detail Then
                Select Case selected_shape.ToLower
                    ' For a remarks shape in the detail section, MIPaste is set False and then
                    ' True; the later assignment wins, so Paste is the only item left visible.
                    Case "remarks"
                        inhibitContextMenu = True
                        MIPaste.Visible = False
                        MICPicture.Visible = False
                        MICSpread.Visible = False
                        MIInsert.Visible = False
                        MICPicture.Visible = False
                        MICSpread.Visible = False
                        MIOpen.Visible = False
                        MIPaste.Visible = True
                        MINothing.Visible = False
                    Case Else
                        inhibitContextMenu = True
                        MIPaste.Visible = True
                        MICPicture.Visible = True
                        MICSpread.Visible = True
                        MIInsert.Visible = True
                        MICPicture.Visible = True
                        MICSpread.Visible = True
                        MIOpen.Visible = True
                        MIPaste.Visible = True
                        MINothing.Visible = False
                End Select
            Else
                Select Case selected_shape.ToLower
                    Case "header_logo"
                        inhibitContextMenu = True
                        MINothing.Visible = False
                        MIInsert.Visible = True
                        MICPicture.Visible = True
                        MICSpread.Visible = False
                        MIOpen.Visible = False
                        MIPaste.Visible = False
                    ' MICPicture and MICSpread are not touched here, so they keep whatever
                    ' visibility the previous popup gave them.
                    Case Else
                        inhibitContextMenu = True
                        MINothing.Visible = True
                        MIPaste.Visible = False
                        MIOpen.Visible = False
                        MIInsert.Visible = False
                End Select
            End If
        Catch ex As Exception

        Finally
            ' Runs on the early Returns and on swallowed exceptions too. Any case that did not set
            ' inhibitContextMenu falls back to the MINothing-only menu.
            If Not (inhibitContextMenu) Then
                MINothing.Visible = True
                MIInsert.Visible = False
                MIPaste.Visible = False
                MIOpen.Visible = False
            End If
        End Try

    End Sub

    Private Sub belmemexDesigner_DragLeave(sender As Object, e As System.EventArgs) Handles Me.DragLeave
        ' Leaving the designer clears the drag-over highlight through HighlightDragOverShape.
        HighlightDragOverShape(Nothing)
    End Sub

    ''' <summary>
    ''' Uses the cursor's screen position, matching MouseDown, to select and highlight the control
    ''' under the pointer.
    ''' </summary>
    Protected Overrides Sub OnClick(e As System.EventArgs)
        ValidateClickedControl(Control.MousePosition.X, Control.MousePosition.Y)
    End Sub

    ''' <summary>
    ''' Resolves the control at a screen point, adjusts it by section, then selects and highlights
    ''' it and tells the DesignerForm. Any exception, including a parent form that is not a
    ''' DesignerForm, is swallowed, leaving whatever state was reached.
    ''' </summary>
    Private Sub ValidateClickedControl(x_point As Integer, y_point As Integer)
        Try
            Dim selected_control As ARControl = Me.controlAt(New Point(x_point, y_point))

            Dim select_shape As GrapeCity.ActiveReports.Document.Section.SectionType
            If selected_control IsNot Nothing Then

                ' dont selected control that belmemex does not support.. restrict selected control to the right cell at most
                select_shape = selected_control.Parent.Type
                Select Case select_shape
                    Case GrapeCity.ActiveReports.Document.Section.SectionType.Detail

                    ' Clicks in group, page or report footers return before Selection.Select, so
                    ' the previous selection and highlight stay as they were.
                    Case GrapeCity.ActiveReports.Document.Section.SectionType.GroupFooter, GrapeCity.ActiveReports.Document.Section.SectionType.PageFooter, GrapeCity.ActiveReports.Document.Section.SectionType.ReportFooter
                        Exit Sub
                    Case Else
                        ' In header and other non-detail sections, a non-logo control whose name
                        ' contains "right" is swapped for its "Left" counterpart, but only when
                        ' that sibling is a Shape exactly 8 wide. Replace is case-sensitive, so
                        ' only the "Right" spelling is rewritten.
                        If InStr(selected_control.Name.ToLower, "logo") = 0 Then
                            If InStr(selected_control.Name.ToLower, "right") > 0 Then
                                Dim newControlName As String = Replace(selected_control.Name, "Right", "Left")
                                Dim tmpShapeL As Shape = TryCast(selected_control.Parent.Controls(newControlName), Shape)
                                If tmpShapeL IsNot Nothing AndAlso tmpShapeL.Width = 8 Then
                                    selected_control = tmpShapeL
                                End If
                                tmpShapeL = Nothing
                            End If
                        End If
                End Select
            End If

            ' A Nothing control is passed on as well, so a click on empty space in a non-footer
            ' section still reaches selection.
            Me.Selection.Select(selected_control)

            ' Returning here when the same shape is clicked again skips the re-highlight and
            ' avoids a repeated UpdateDesigner call.
            If currentHighLightedShape Is selected_control Then Return

            ' TryCast gives Nothing for controls that are not Shapes, which clears any existing
            ' blue highlight instead of adding one.
            HighlightShape(TryCast(selected_control, Shape))

            Dim designer_form As DesignerForm = Me.ParentForm
            designer_form.UpdateDesigner(selected_control)
            designer_form = Nothing

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears the selection and the blue highlight, then tells the parent form that nothing is
    ''' selected. The ParentForm check lets this run while the designer is not hosted.
    ''' </summary>
    Public Sub ClearSelectedControl()
        Me.Selection.Clear()
        HighlightShape(Nothing)
        If Me.ParentForm IsNot Nothing Then

            Dim designer_form As DesignerForm = Me.ParentForm
            designer_form.UpdateDesigner(Nothing)
            designer_form = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Shapes are compared by Name, not by reference, so passing the already highlighted shape
    ''' changes nothing. A new shape gets LineWeight +2 and Blue after its color is saved. Clearing
    ''' undoes exactly that: -2 and the saved color.
    ''' </summary>
    Public Sub HighlightShape(arc_shape As Shape)
        '  Checks to see if the passed in shape is different from the currently selected shape
        ' Removes any highlighting that may currently exists
        Dim remove_image_flag As Boolean = False
        Dim add_image_flag As Boolean = False

        If arc_shape Is Nothing Then
            If currentHighLightedShape IsNot Nothing Then
                remove_image_flag = True
            End If
            add_image_flag = False
        Else
            If currentHighLightedShape Is Nothing Then
                add_image_flag = True
            Else
                If arc_shape.Name <> currentHighLightedShape.Name Then
                    remove_image_flag = True
                    add_image_flag = True
                End If
            End If
        End If

        If remove_image_flag Then
            ' Only when clearing without a replacement, the designer itself takes focus.
            If arc_shape Is Nothing Then Me.Select()
            currentHighLightedShape.LineWeight -= 2
            currentHighLightedShape.LineColor = currentHighLightedShapeOrigColor
            currentHighLightedShape = Nothing
        End If

        If add_image_flag Then
            currentHighLightedShape = arc_shape
            currentHighLightedShape.BringToFront()

            currentHighLightedShapeOrigColor = currentHighLightedShape.LineColor
            currentHighLightedShape.LineWeight += 2
            currentHighLightedShape.LineColor = Color.Blue
        End If
    End Sub



    ''' <summary>
    ''' Calls the base first so DragOver subscribers run before the green highlight is updated from
    ''' the event's coordinates.
    ''' </summary>
    Protected Overrides Sub OnDragOver(drg_event As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(drg_event)
        ValidateDraggedOverControl(drg_event.X, drg_event.Y)
    End Sub

    Private Sub ValidateDraggedOverControl(x_point As Integer, y_point As Integer)
        Dim drag_over_control As ARControl = Me.controlAt(New Point(x_point, y_point))

        ' A reference check skips redundant work on every drag-move event; HighlightDragOverShape
        ' also compares by name.
        If DragOverHighLightedShape Is drag_over_control Then Exit Sub

        HighlightDragOverShape(drag_over_control)
    End Sub

    ''' <summary>
    ''' Mirrors HighlightShape for drag-over, using green and its own fields. Shapes whose name
    ''' contains "Header" or "Remarks" are rejected before any change, so an existing green
    ''' highlight stays on the previous shape.
    ''' </summary>
    Private Sub HighlightDragOverShape(arc_shape As Shape)
        '  Checks to see if the passed in shape is different from the currently selected shape
        ' Removes any highlighting that may currently exists
        Dim remove_image_flag As Boolean = False
        Dim add_image_flag As Boolean = False

        If arc_shape IsNot Nothing Then
            If Not (InStr(arc_shape.Name, "Header") = 0 And InStr(arc_shape.Name, "Remarks") = 0) Then Return
        End If

        If arc_shape Is Nothing Then
            If DragOverHighLightedShape IsNot Nothing Then
                remove_image_flag = True
            End If
            add_image_flag = False
        Else
            If DragOverHighLightedShape Is Nothing Then
                add_image_flag = True
            Else
                If arc_shape.Name <> DragOverHighLightedShape.Name Then
                    remove_image_flag = True
                    add_image_flag = True
                End If
            End If
        End If

        If remove_image_flag Then
            ' The line weight is not changed when the drag shape is also the selected shape, so
            ' the +2 is never applied twice. Its saved color is then the blue selection color, so
            ' removing the green border brings the blue one back.
            If DragOverHighLightedShape IsNot currentHighLightedShape Then DragOverHighLightedShape.LineWeight -= 2
            DragOverHighLightedShape.LineColor = DragOverHighLightedShapeOrigColor
            DragOverHighLightedShape = Nothing
        End If

        If add_image_flag Then
            DragOverHighLightedShape = arc_shape
            DragOverHighLightedShape.BringToFront()

            DragOverHighLightedShapeOrigColor = DragOverHighLightedShape.LineColor

            If DragOverHighLightedShape IsNot currentHighLightedShape Then DragOverHighLightedShape.LineWeight += 2
            DragOverHighLightedShape.LineColor = Color.Green
        End If
    End Sub


#End Region

#Region "moved from report detail"

    ''' <summary>
    ''' Maps a "[!...]" placeholder to display text; unknown placeholders give "". Asset lookups
    ''' prefer the parameters when either one is not Nothing, and otherwise use the
    ''' _assetUUID/_assetOrgSite fields. A lookup with no matching row fails at index (0), is
    ''' caught, and returns "".
    ''' </summary>
    Friend Function getFieldString(field_variable As String, Optional asset_org_site As String = Nothing, Optional asset_uuid As String = Nothing) As String
        Try
            Dim strReturnValue As String = ""

            Select Case field_variable
                Case "[!CreateDate]"
                    ' Current time is taken in UTC, then converted and formatted for display. The
                    ' result starts with a single space.
                    Dim ct As DateTime = Now.ToUniversalTime
                    strReturnValue = " " & BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(ct)
                Case "[!SubmittedBy]"
                    strReturnValue = _ui.activeselection.agent.agent_name.ToString
                Case "[!AssetName]"
                    ' In VB, a Nothing string equals "", so this fallback to _repDetails applies
                    ' whether the four values are Nothing or empty.
                    If asset_uuid = "" And asset_org_site = "" And _assetUUID = "" And _assetOrgSite = "" Then
                        asset_uuid = _repDetails.asset_UUID
                        asset_org_site = _repDetails.asset_org_site
                    End If

                    If _repDetails.isPrintOnly Then
                        strReturnValue = "Multi Asset Report"
                    ElseIf _dsAssetList IsNot Nothing Then
                        If asset_uuid IsNot Nothing Or asset_org_site IsNot Nothing Then
                            strReturnValue = _dsAssetList.Tables("Asset").Select("asset_org_site='" & asset_org_site & "' and asset_UUID='" & asset_uuid & "'")(0)("user_tag_ident").ToString
                        ElseIf Not (_assetUUID Is Nothing And _assetOrgSite Is Nothing) Then
                            strReturnValue = _dsAssetList.Tables("Asset").Select("asset_org_site='" & _assetOrgSite & "' and asset_UUID='" & _assetUUID & "'")(0)("user_tag_ident").ToString
                        Else
                            asset_uuid = _repDetails.asset_UUID
                            asset_org_site = _repDetails.asset_org_site
                        End If
                    End If

                    ' This runs last, so any report that is not single-motor shows "Multi Asset
                    ' Report" whatever was looked up above.
                    If Not _repDetails.isSingleMotor Then
                        strReturnValue = "Multi Asset Report"
                    End If

                Case "[!UserAssetID]"
                    ' Unlike the neighbouring cases, _dsAssetList is not checked for Nothing here;
                    ' if it is Nothing the exception goes to the Catch, and the result is "".
                    If asset_uuid IsNot Nothing Or asset_org_site IsNot Nothing Then
                        strReturnValue = _dsAssetList.Tables("Asset").Select("asset_org_site='" & asset_org_site & "' and asset_UUID='" & asset_uuid & "'")(0)("lc_user_as_tag")
                    ElseIf Not (_assetUUID Is Nothing And _assetOrgSite Is Nothing) Then
                        strReturnValue = _dsAssetList.Tables("Asset").Select("asset_org_site='" & _assetOrgSite & "' and asset_UUID='" & _assetUUID & "'")(0)("lc_user_as_tag")
                    End If

                Case "[!AssetLocation]"
                    If asset_uuid IsNot Nothing Or asset_org_site IsNot Nothing Then
                        strReturnValue = General.GetAssetParentDisplayPath(pdo, asset_uuid, asset_org_site, vbNullString)
                    ElseIf Not (_assetUUID Is Nothing And _assetOrgSite Is Nothing) Then
                        strReturnValue = General.GetAssetParentDisplayPath(pdo, _assetUUID, _assetOrgSite, vbNullString)
                    End If
                Case "[!AssetNameAndLocation]"
                    If asset_uuid IsNot Nothing Or asset_org_site IsNot Nothing Then
                        strReturnValue = General.GetAssetParentDisplayPath(pdo, asset_uuid, asset_org_site, vbNullString)
                    ElseIf Not (_assetUUID Is Nothing And _assetOrgSite Is Nothing) Then
                        strReturnValue = General.GetAssetParentDisplayPath(pdo, _assetUUID, _assetOrgSite, vbNullString)
                    End If
                    ' The tag is appended to the parent path with the platform separator. For
                    ' example, a path "Plant\Line1" and a tag "M-101" give "Plant\Line1\M-101" on
                    ' Windows.
                    If _dsAssetList IsNot Nothing Then
                        If asset_uuid IsNot Nothing Or asset_org_site IsNot Nothing Then
                            strReturnValue = strReturnValue & IO.Path.DirectorySeparatorChar & _dsAssetList.Tables("Asset").Select("asset_org_site='" & asset_org_site & "' and asset_UUID='" & asset_uuid & "'")(0)("user_tag_ident").ToString
                        ElseIf Not (_assetUUID Is Nothing And _assetOrgSite Is Nothing) Then
                            strReturnValue = strReturnValue & IO.Path.DirectorySeparatorChar & _dsAssetList.Tables("Asset").Select("asset_org_site='" & _assetOrgSite & "' and asset_UUID='" & _assetUUID & "'")(0)("user_tag_ident").ToString
                        End If
                    End If

                Case "[!AssetCondition]"
                    If _dsAssetList IsNot Nothing Then
                        If asset_uuid IsNot Nothing Or asset_org_site IsNot Nothing Then
                            strReturnValue = _dsAssetList.Tables("Asset").Select("asset_org_site='" & asset_org_site & "' and asset_UUID='" & asset_uuid & "'")(0)("belmemex_health_name").ToString
                        ElseIf Not (_assetUUID Is Nothing And _assetOrgSite Is Nothing) Then
                            strReturnValue = _dsAssetList.Tables("Asset").Select("asset_org_site='" & _assetOrgSite & "' and asset_UUID='" & _assetUUID & "'")(0)("belmemex_health_name").ToString
                        End If
                    End If

            End Select
            getFieldString = strReturnValue
        Catch ex As Exception
            getFieldString = ""
        End Try
    End Function
#End Region

#Region "hasbeen rewritten"
    ' this is for asset lists
    Friend Sub Load_dsAssetList()
        ' Loads only when at least one of _assetUUID and _assetOrgSite is set; otherwise
        ' _dsAssetList keeps its previous value.
        If Not (_assetUUID Is Nothing And _assetOrgSite Is Nothing) Then
            _dsAssetList = _pdo.getAssetsList(_assetOrgSite, _assetUUID)
        End If
    End Sub
#End Region


End Class
End Namespace
