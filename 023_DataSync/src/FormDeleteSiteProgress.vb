Imports System.Data.Common
Imports belmemex.util

Public Class FormDeleteSiteProgress
  Private _PDO As Object
  Private _assemblyLocation As String

  Public Sub setPDORef(ByRef pdo_ref As Object)
    _PDO = pdo_ref
  End Sub

  Private _siteCode As String
  Public Property site_code As String
    Get
      Return _siteCode
    End Get
    Set(value As String)
      _siteCode = value
    End Set
  End Property
  Private _siteName As String
  Public Property site_name As String
    Get
      Return _siteName
    End Get
    Set(value As String)
      _siteName = value
    End Set
  End Property

  Public Property assemblyLocation As String
    Get
      Return _assemblyLocation
    End Get
    Set(value As String)
      _assemblyLocation = value
    End Set
  End Property

  ''' <summary>
  ''' site_code and setPDORef must be set before this, since the deletion starts on the next timer
  ''' tick.
  ''' </summary>
  Public Sub initialize()
    Timer_DeleteSite.Enabled = True
  End Sub

  Private Sub DeleteSite()
    Dim ds_asset As New DataSet
    ' Late-bound call on an Object; a failure here or in the Select below is reported and the
    ' deletion stops.
    Dim asset_rows As DataRow() = Nothing
    Try
      ds_asset = _PDO.getSiteAssetAndSegment(_siteCode)

      asset_rows = ds_asset.Tables(0).Select("type = 'A'")
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(ex.Message)
      Me.Close()
      Return
    End Try

    'delete asset if there is any
    If asset_rows.Length > 0 Then
      'set maximum progress bar to number of assets + sg + site
      DeleteProgressBar.Maximum = (asset_rows.Length) + 3

      ' Each asset has its own Try; a failed asset is reported and the deletion stops before the
      ' site is purged.
      For Each data_row As DataRow In asset_rows
        Try
          'progress bar message
          labelTask.Text = MultiLang.TranslateFormat("Deleting Asset - {0}", data_row("user_tag_ident"))
          System.Windows.Forms.Application.DoEvents()

          'delete asset
          _PDO.removeAsset(data_row("child_site"), data_row("child_id").ToString)

          'value of progress bar
          DeleteProgressBar.Value += 1
          System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
          System.Windows.Forms.MessageBox.Show(ex.Message)
          Me.Close()
          Return
        End Try
      Next
    End If

    ' With 4 assets the maximum is 7; the assets bring the bar to 4 and segments add 2 to reach 6.
    Try
      'delete segment
      If ds_asset.Tables("as_and_sg_child").Rows.Count > 0 Then
        'message that we are deleting segment
        labelTask.Text = MultiLang.Translate("Deleting Segments")
        System.Windows.Forms.Application.DoEvents()

        'delete segment
        _PDO.removeAllSegmentsBySite(_siteCode)

        'value of progress bar
        DeleteProgressBar.Value += 2
        System.Windows.Forms.Application.DoEvents()
      End If

    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(ex.Message)
      Me.Close()
      Return
    End Try

    Try
      'remove all AGENT ON SITE and AGENT GROUP ON SITE
      labelTask.Text = MultiLang.Translate("Purging Site")
      System.Windows.Forms.Application.DoEvents()

      'start AGENT ON SITE
      Dim ds_agent_on_site As DataSet = _PDO.getAgentOnSiteList(_siteCode)
      If ds_agent_on_site.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then
        _PDO.removeAgentOnSite(ds_agent_on_site)
      End If
      'end AGENT ON SITE
      'start AGENT GROUP ON SITE
      Dim ds_asset_group_on_site As DataSet = _PDO.getAgentGroupOnSiteList(_siteCode)
      For Each data_row As DataRow In ds_asset_group_on_site.Tables("q_belmemex_agent_group_on_site").Rows
        _PDO.removeAgentGroup(data_row("agent_group_id"))
      Next
      'end AGENT GROUP ON SITE
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(ex.Message)
      Me.Close()
      Return
    End Try

    Try
      'label message change
      labelTask.Text = MultiLang.Translate("Removing Site")
      System.Windows.Forms.Application.DoEvents()

      'change site status to mark it as logically deleted
      Dim ds_site As DataSet = _PDO.getSitesList(_siteCode)
      ' Takes the first row of the result; if none comes back, the error is reported and the site
      ' stays unmarked.
      ds_site.Tables("site").Rows(0).Item("rstat_type_code") = 3
      _PDO.editSite(ds_site, _siteCode)
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(ex.Message)
    End Try

    ' Closing ends the dialog; the caller disposes the form.
    Me.Close()

  End Sub

  Private Sub Timer_DeleteSite_Tick(sender As Object, e As EventArgs) Handles Timer_DeleteSite.Tick
    ' Disabled before the work starts so the tick runs the deletion only once; the timer lets the
    ' window show before the work blocks the UI thread.
    Timer_DeleteSite.Enabled = False

    DeleteSite()
  End Sub
End Class
