' Creates the search-options form and connects it to this controller. It fills the site list and
' loads station, system, search and agent preference values from the shared UI objects.
' Stand-alone options are hidden unless the app mode is 1. Sites are returned as SiteInfo values
' whose ToString gives the name, so a list displays names while each entry still carries its code.
Imports System.Data

Namespace belmemex.assetmanager.simplified

Public Structure SiteInfo
	Public SiteName As String
	Public SiteCode As String
	Public Overrides Function ToString() As String 
		Return SiteName
	End Function
End Structure

Public Class SearchOptionsController

	Private _form As FormSearchOptions
	Private _refs As ReferenceObjects

	Public Sub New(ByRef refs As Object)
        _refs = refs

		_form = New FormSearchOptions(_refs)
		' The form receives the controller before SetupSites and the preference setters run.
		_form.SetController(Me)

		_form.SetupSites()

		Dim systemPreferences As SystemPreferencesDS = _refs.ui.SystemPreferences()
		_form.SetPreferenceValues(systemPreferences.StationTester(0))
		_form.SetSystemPrefenceValues(systemPreferences.SystemPrefs(0))

		Dim userPreferences As AgentPreferences = _refs.ui.AgentPreferences()
		_form.SetSearchPreferenceValues(userPreferences.SearchOptions(0))
		_form.SetAgentSystemPrefenceValues(userPreferences.System(0))
		If _refs.UI.GetAppMode() <> 1 Then
			_form.HideStandAloneOptions()
		End If
	End Sub

	Public Function GetSiteList() As List(Of SiteInfo)
		Dim data As DataSet = _refs.ui.activeSelection.belmemexLogonSiteList
		Dim sites As New List(Of SiteInfo)
		' Only rows passing the last_upd_db_id > '0' filter are kept, and user_tag_ident becomes
		' the displayed name.
		Dim rows As DataRow() = data.Tables(0).Select("last_upd_db_id >'0'")
		For Each row As DataRow In rows
			Dim site As New SiteInfo
			site.SiteCode = row("site_code")
			site.SiteName = row("user_tag_ident")
			sites.Add(site)
		Next
		Return sites
	End Function

	Public Sub SavePreferences()

		_refs.ui.SavePreferences()
	End Sub

	Public Sub Show()
		' The form is registered with the UI before it is shown.
		_refs.ui.addform(_form)
		_form.Show(False)
	End Sub


End Class

End Namespace
