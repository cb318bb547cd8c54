Option Explicit On
Imports belmemex.util

Namespace belmemex.accountmanager
    ''' <summary>
    ''' The account manager's own windows that the component's commands open: the account navigator, the system activity
    ''' view and the server settings; and the enterprise row a new server's first log-in needs.
    ''' </summary>
    Public Class AccountInterface
        Inherits clsAccountManagerUtil

        Private Shared _instance As AccountInterface

        Public Shared Function GetInstance() As AccountInterface
            If _instance Is Nothing Then _instance = New AccountInterface
            Return _instance
        End Function

        ''' <summary>
        ''' Opens the account navigator (frmListManager); one already open is brought forward.
        ''' </summary>
        Public Sub showAccountManager()
            If clsFormRef.frmListManager.Count > 0 Then
                CType(clsFormRef.frmListManager.Item(0), frmListManager).Select()
                Exit Sub
            End If
            Dim frm As New frmListManager
            Try
                ui.AddForm(frm)
            Catch ex As Exception
            End Try
            frm.Show()
            frm.FormInitialize()
            clsFormRef.frmListManager.Add(frm)
        End Sub

        ''' <summary>
        ''' Adds the server's enterprise (the id and name the server key gave, kept in db_info) to the enterprise table.
        ''' </summary>
        Public Sub createNewEnterprise()
            Try
                Dim db_info As DataSet = pdo.getdbInfo()
                Dim data_value As New DataSet
                data_value.ReadXml(New IO.StringReader(db_info.Tables(0).Rows(0).Item("data_value")))
                Dim enterprise_id As String = data_value.Tables("enterprise").Rows(0).Item("id").ToString
                Dim enterprise_name As String = ""
                If data_value.Tables("enterprise").Columns.Contains("name") Then enterprise_name = data_value.Tables("enterprise").Rows(0).Item("name").ToString

                Dim enterprise_ds As DataSet = pdo.getEnterpriseTemplate
                Dim enterprise_row As DataRow = enterprise_ds.Tables(0).NewRow()
                enterprise_row.Item("enterprise_id") = enterprise_id
                enterprise_row.Item("ent_db_site") = "0000000000000000"
                enterprise_row.Item("ent_db_id") = 2
                enterprise_row.Item("ent_type_code") = 3
                enterprise_row.Item("user_tag_ident") = enterprise_name
                enterprise_row.Item("name") = enterprise_name
                enterprise_ds.Tables(0).Rows.Add(enterprise_row)
                pdo.createEnterprise(enterprise_ds)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub

        ''' <summary>
        ''' Opens the current agents' activity (FormSystemActivities).
        ''' </summary>
        Public Sub showSystemActivity(ByVal incoming_account_interface_object As accountInterfaceObject)
            Dim frm As New FormSystemActivities
            frm.FormInitialize("agent")
            frm.Show()
        End Sub

        ''' <summary>
        ''' Opens the server settings (password policy, log-in method, server key, mobile services, EAC tasks).
        ''' </summary>
        Public Sub initserversettingsmanager(ByVal refs As ReferenceObjects)
            Dim frm As New FormServerSettings
            frm.setPDORef(pdo)
            frm.setAssemblyLocation = assemblyLocation
            frm.Initialize(refs)
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ShowDialog()
        End Sub
    End Class
End Namespace
