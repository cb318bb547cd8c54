Option Strict Off
Option Explicit On
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports Util.clsUtil

Partial Public Class clsconvert

	Function InsertAsset(ByRef AccessOleConnection As System.Data.OleDb.OleDbConnection, ByVal MachineNum As String, ByVal AssetUUID As String, _
							ByVal ifilenum As Short, ByRef as_type_code As String) As Boolean
		Dim cmdAsset As String = ""
		Dim cmdAssetValues As String = ""
		Dim cmdSQL As String
		Dim dsResults As New DataSet
		Dim dsProbeInfo As New DataSet
		Dim dsManufacturer As New DataSet
		Dim assetTypeCode As String = ""
		Dim lc_gmt_now As String = ""
		Dim lc_gmt_last_updated As String = ""
		Dim lc_manu_date As String = ""
		Dim cmdSerialNumber As String = ""
		Dim lc_gmt_receiving As String
		Dim mtrmanuDate As Boolean


		Try

            ' get all the data for this key val
            ' this has the asset information

            cmdSQL = "Select * from [" & mGlobal_sOrigDB & "].machine where KEYVAL = ?"

            Dim seleModelInfo As New OleDb.OleDbDataAdapter(cmdSQL, AccessOleConnection)
            seleModelInfo.SelectCommand.Parameters.AddWithValue("@KEYVAL", MachineNum)
			seleModelInfo.Fill(dsResults, "Model")

			With dsResults.Tables(0).Rows(0)

				Try
					voltage = .Item("vlt")
				Catch ex As Exception

				End Try

				'Build date for formating function
				lc_gmt_now = GetNowGMT()

				lc_gmt_last_updated = ConvertToGMT(.Item("Date"))
				lc_gmt_last_updated = FormatDate(lc_gmt_last_updated, clsUtil.DateFormats.yyyyMMdd)

				' Get the default probe type from test setup

				cmdSQL = "Select DefProbeSetting from [" & mGlobal_sOrigDB & "].[Test Setup] where KEYVAL = ? and MtrSection = 51"

				Dim seleProbeInfo As New OleDb.OleDbDataAdapter(cmdSQL, AccessOleConnection)
				seleProbeInfo.SelectCommand.Parameters.AddWithValue("@KEYVAL", MachineNum)
				seleProbeInfo.Fill(dsProbeInfo, "Probe")

				' See if the prior set default probe setting exists
				' if not then set this to not trigger default probe record later 
				If IsDBNull(dsProbeInfo.Tables(0).Rows(0).Item("DefProbeSetting")) Then
					dsProbeInfo.Tables(0).Rows(0).Item("DefProbeSetting") = 0
				End If

				If dsResults.Tables(0).Rows.Count = 1 Then

					Select Case .Item("mtrtype")
						Case 1
							assetTypeCode = 737
							cmdSerialNumber = "0000000000000000"
						Case 2
							assetTypeCode = 738
							cmdSerialNumber = "0000000000000000"
						Case 3
							assetTypeCode = 1
							cmdSerialNumber = "000003F0066FD34F"
						Case 4
							assetTypeCode = 509
							cmdSerialNumber = "0000000000000000"
					End Select

					as_type_code = assetTypeCode

					If Not IsDBNull(.Item("ManuID")) Then
						mtrmanuDate = False
						cmdSQL = "Select * from manufacturer where manuid = ?"
						Dim seleManufacturer As New OleDb.OleDbDataAdapter(cmdSQL, AccessOleConnection)
						seleManufacturer.SelectCommand.Parameters.AddWithValue("@manuid", CStr(.Item("ManuID")))
						seleManufacturer.Fill(dsManufacturer, "Manu")
					Else
						mtrmanuDate = True
					End If

					If Not IsDBNull(.Item("DateMan")) Then
						lc_manu_date = ConvertToGMT(.Item("DateMan"))
						lc_manu_date = FormatDate(lc_manu_date, clsUtil.DateFormats.yyyyMMdd)
					Else
						lc_manu_date = ""
					End If

					If IsDBNull(.Item("DateInst")) Then
						lc_gmt_receiving = ""
					Else
						If CStr(.Item("DateInst")) = "" Then
							lc_gmt_receiving = ""
						Else
							lc_gmt_receiving = ConvertToGMT(.Item("DateInst"))
							lc_gmt_receiving = FormatDate(lc_gmt_receiving, clsUtil.DateFormats.yyyyMMdd)
						End If
					End If


					If IsDBNull(.Item("manumodel")) Then

						If Not mtrmanuDate Then
							cmdAssetValues = "'" & mGlobal_iSiteCode & "', '" & AssetUUID & "', '" & cmdSerialNumber & "', 0, " & assetTypeCode & ", '" & Trim(ReplaceApostrophe(.Item("Tag"))) & "', " _
								& IIf(Trim(.Item("Desc")) <> "", "'" & Trim(ReplaceApostrophe(.Item("Desc"))) & "',", "") _
								& IIf(Trim(.Item("manumodel")) <> "", "'" & Trim(ReplaceApostrophe(.Item("manumodel"))) & "',", "") _
								& IIf(Trim(.Item("machserial")) <> "", "'" & Trim(ReplaceApostrophe(.Item("machserial"))) & "',", "") _
								& IIf(Trim(.Item("AssetID")) <> "", "'" & Trim(ReplaceApostrophe(.Item("AssetID"))) & "',", "") _
								& IIf(Not IsDBNull(.Item("DateInst")), "'" & lc_gmt_receiving & "',", "") _
								& dsManufacturer.Tables(0).Rows(0).Item("lc_manu_id") & "," _
								& IIf(IsDBNull(lc_manu_date), lc_manu_date & ",", "") _
								& "'" & lc_gmt_last_updated & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1"

							cmdAsset = cmdAsset & "Insert into asset (asset_org_site, UUID, as_db_site, as_db_id, as_type_code, user_tag_ident, " _
								& IIf(Trim(.Item("Desc")) <> "", "lc_circuit, ", "") _
								& IIf(Trim(.Item("manumodel")) <> "", "model_number, ", "") _
								& IIf(Trim(.Item("machserial")) <> "", "serial_number, ", "") _
								& IIf(Trim(.Item("AssetID")) <> "", "lc_user_as_tag, ", "") _
								& IIf(Not IsDBNull(.Item("DateInst")), "lc_gmt_receiving, ", "") _
								& "lc_manu_id," _
								& IIf(IsDBNull(lc_manu_date), "lc_manu_date,", "") _
								& "gmt_last_updated, last_upd_db_site, " _
								& "last_upd_db_id, " _
								& "rstat_type_code) values (" & cmdAssetValues & ")" & vbNewLine
						Else
							cmdAssetValues = "'" & mGlobal_iSiteCode & "', '" & AssetUUID & "', '" & cmdSerialNumber & "', " & mGlobal_iDbId & ", " & assetTypeCode & ", '" & Trim(ReplaceApostrophe(.Item("Tag"))) & "', " _
								& IIf(Trim(.Item("Desc")) <> "", "'" & Trim(ReplaceApostrophe(.Item("Desc"))) & "',", "") _
								& IIf(Trim(.Item("manumodel")) <> "", "'" & Trim(ReplaceApostrophe(.Item("manumodel"))) & "',", "") _
								& IIf(Trim(.Item("machserial")) <> "", "'" & Trim(ReplaceApostrophe(.Item("machserial"))) & "',", "") _
								& IIf(Trim(.Item("AssetID")) <> "", "'" & Trim(ReplaceApostrophe(.Item("AssetID"))) & "',", "") _
								& IIf(Not IsDBNull(.Item("DateInst")), "'" & lc_gmt_receiving & "',", "") _
								& IIf(IsDBNull(lc_manu_date), lc_manu_date & ",", "") _
								& "'" & lc_gmt_last_updated & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1"

							cmdAsset = cmdAsset & "Insert into asset (asset_org_site, UUID, as_db_site, as_db_id, as_type_code, user_tag_ident, " _
								& IIf(Trim(.Item("Desc")) <> "", "lc_circuit, ", "") _
								& IIf(Trim(.Item("manumodel")) <> "", "model_number, ", "") _
								& IIf(Trim(.Item("machserial")) <> "", "serial_number, ", "") _
								& IIf(Trim(.Item("AssetID")) <> "", "lc_user_as_tag, ", "") _
								& IIf(Not IsDBNull(.Item("DateInst")), "lc_gmt_receiving, ", "") _
								& IIf(IsDBNull(lc_manu_date), "lc_manu_date,", "") _
								& "gmt_last_updated, last_upd_db_site, last_upd_db_id, " _
								& "rstat_type_code) values (" & cmdAssetValues & ")" & vbNewLine
						End If
					Else

						Select Case Trim(.Item("manumodel"))
							Case ""

								If Not mtrmanuDate Then
									cmdAssetValues = "'" & mGlobal_iSiteCode & "', '" & AssetUUID & "', '" & cmdSerialNumber & "', 0, " & assetTypeCode & ", '" & Trim(ReplaceApostrophe(.Item("Tag"))) & "', " _
										& IIf(Trim(.Item("Desc")) <> "", "'" & Trim(ReplaceApostrophe(.Item("Desc"))) & "',", "") _
										& IIf(Trim(.Item("manumodel")) <> "", "'" & Trim(ReplaceApostrophe(.Item("manumodel"))) & "',", "") _
										& IIf(Trim(.Item("machserial")) <> "", "'" & Trim(ReplaceApostrophe(.Item("machserial"))) & "',", "") _
										& IIf(Trim(.Item("AssetID")) <> "", "'" & Trim(ReplaceApostrophe(.Item("AssetID"))) & "',", "") _
										& IIf(Not IsDBNull(.Item("DateInst")), "'" & lc_gmt_receiving & "',", "") _
										& dsManufacturer.Tables(0).Rows(0).Item("lc_manu_id") & "," _
										& IIf(IsDBNull(lc_manu_date), lc_manu_date & ",", "") _
										& "'" & lc_gmt_last_updated & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1"

									cmdAsset = cmdAsset & "Insert into asset (asset_org_site, UUID, as_db_site, as_db_id, as_type_code, user_tag_ident, " _
										& IIf(Trim(.Item("Desc")) <> "", "lc_circuit, ", "") _
										& IIf(Trim(.Item("manumodel")) <> "", "model_number, ", "") _
										& IIf(Trim(.Item("machserial")) <> "", "serial_number, ", "") _
										& IIf(Trim(.Item("AssetID")) <> "", "lc_user_as_tag, ", "") _
										& IIf(Not IsDBNull(.Item("DateInst")), "lc_gmt_receiving, ", "") _
										& "lc_manu_id," _
										& IIf(IsDBNull(lc_manu_date), "lc_manu_date,", "") _
										& "gmt_last_updated, last_upd_db_site, last_upd_db_id, " _
										& "rstat_type_code) values (" & cmdAssetValues & ")" & vbNewLine

								Else
									cmdAssetValues = "'" & mGlobal_iSiteCode & "', '" & AssetUUID & "', '" & cmdSerialNumber & "', " & mGlobal_iDbId & ", " & assetTypeCode & ", '" & Trim(ReplaceApostrophe(.Item("Tag"))) & "', " _
										& IIf(Trim(.Item("Desc")) <> "", "'" & Trim(ReplaceApostrophe(.Item("Desc"))) & "',", "") _
										& IIf(Trim(.Item("manumodel")) <> "", "'" & Trim(ReplaceApostrophe(.Item("manumodel"))) & "',", "") _
										& IIf(Trim(.Item("machserial")) <> "", "'" & Trim(ReplaceApostrophe(.Item("machserial"))) & "',", "") _
										& IIf(Trim(.Item("AssetID")) <> "", "'" & Trim(ReplaceApostrophe(.Item("AssetID"))) & "',", "") _
										& IIf(Not IsDBNull(.Item("DateInst")), "'" & lc_gmt_receiving & "',", "") _
										& IIf(IsDBNull(lc_manu_date), lc_manu_date & ",", "") _
										& "'" & lc_gmt_last_updated & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1"

									cmdAsset = cmdAsset & "Insert into asset (asset_org_site, UUID, as_db_site, as_db_id, as_type_code, user_tag_ident, " _
										& IIf(Trim(.Item("Desc")) <> "", "lc_circuit, ", "") _
										& IIf(Trim(.Item("manumodel")) <> "", "model_number, ", "") _
										& IIf(Trim(.Item("machserial")) <> "", "serial_number, ", "") _
										& IIf(Trim(.Item("AssetID")) <> "", "lc_user_as_tag, ", "") _
										& IIf(Not IsDBNull(.Item("DateInst")), "lc_gmt_receiving, ", "") _
										& IIf(IsDBNull(lc_manu_date), "lc_manu_date,", "") _
										& "gmt_last_updated, last_upd_db_site, last_upd_db_id, " _
										& "rstat_type_code) values (" & cmdAssetValues & ")" & vbNewLine
								End If
							Case Else
								cmdAssetValues = "'" & mGlobal_iSiteCode & "', '" & AssetUUID & "', '" & cmdSerialNumber & "', 0, " & assetTypeCode & ", '" & Trim(ReplaceApostrophe(.Item("Tag"))) & "', " _
									& IIf(Trim(.Item("Desc")) <> "", "'" & Trim(ReplaceApostrophe(.Item("Desc"))) & "',", "") _
									& IIf(Trim(.Item("manumodel")) <> "", "'" & Trim(ReplaceApostrophe(.Item("manumodel"))) & "',", "") _
									& IIf(Trim(.Item("machserial")) <> "", "'" & Trim(ReplaceApostrophe(.Item("machserial"))) & "',", "") _
									& IIf(Trim(.Item("AssetID")) <> "", "'" & Trim(ReplaceApostrophe(.Item("AssetID"))) & "',", "") _
									& IIf(Not IsDBNull(.Item("DateInst")), "'" & lc_gmt_receiving & "',", "") _
									& dsManufacturer.Tables(0).Rows(0).Item("lc_manu_id") & "," _
									& IIf(IsDBNull(lc_manu_date), "'" & lc_manu_date & "',", "") _
									& "'" & lc_gmt_last_updated & "', '" & mGlobal_iSiteCode & "', " & mGlobal_iDbId & ", 1"

								cmdAsset = cmdAsset & "Insert into asset (asset_org_site, UUID, as_db_site, as_db_id, as_type_code, user_tag_ident, " _
									& IIf(Trim(.Item("Desc")) <> "", "lc_circuit, ", "") _
									& IIf(Trim(.Item("manumodel")) <> "", "model_number, ", "") _
									& IIf(Trim(.Item("machserial")) <> "", "serial_number, ", "") _
									& IIf(Trim(.Item("AssetID")) <> "", "lc_user_as_tag, ", "") _
									& IIf(Not IsDBNull(.Item("DateInst")), "lc_gmt_receiving, ", "") _
									& "lc_manu_id," _
									& IIf(IsDBNull(lc_manu_date), "lc_manu_date,", "") _
									& "gmt_last_updated, last_upd_db_site, " _
									& "last_upd_db_id, rstat_type_code) values (" & cmdAssetValues & ")" & vbNewLine
						End Select
					End If

					ExecuteNonQuery(_sqlConnection, cmdAsset, "")
					cmdAsset = ""
					cmdAssetValues = ""

				End If

				If assetTypeCode = 737 Then
					assetTypeCode = 1
				ElseIf assetTypeCode = 738 Then
					assetTypeCode = 2
				ElseIf assetTypeCode = 1 Then
					assetTypeCode = 3
				Else
					assetTypeCode = 4
				End If


				' Insert default probe type if set in the test setup table 
				' on this machine and sensor type
				InsertProbe(mGlobal_iSiteCode, AssetUUID, .Item("mtrtype"), dsProbeInfo.Tables(0).Rows(0).Item("DefProbeSetting"), lc_gmt_now, ifilenum)

				InsertTSValues(AccessOleConnection, mGlobal_iSiteCode, AssetUUID, MachineNum, ifilenum, assetTypeCode)

				InsertTestLocation(mGlobal_iSiteCode, AssetUUID, assetTypeCode, MachineNum, AccessOleConnection, ifilenum)

				' INSERT pre-test notes for this location 
				InsertPreTestNotes(MachineNum, AssetUUID, mGlobal_iSiteCode, AccessOleConnection, ifilenum)

				' insert asset notes
				InsertAssetNotes(MachineNum, AssetUUID, mGlobal_iSiteCode, AccessOleConnection, ifilenum)

				InsertAsset = True

			End With

		Catch ex As Exception

			InsertAsset = False

			PrintLine(ifilenum, Now & vbCrLf & "Error Occurred In Function InsertAsset: " & Err.Description & vbCrLf & "Number: " & Err.Number & vbCrLf & "Source: " & Err.Source & vbCrLf & "cmdAsset: " & cmdAsset & vbCrLf)

		End Try

	End Function


End Class
