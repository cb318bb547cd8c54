' Opens the windows that create, import and edit agent accounts, each fed from the dataset carried
' in an accountInterfaceObject. Most methods build a new form, hand it the dataset, initialise it,
' centre it and show it modally. The full agent editor instead opens modelessly and is recorded in
' clsFormRef.frmEditAgent, so a second request for the same account brings the existing editor
' forward. createDefaultAdminAgent checks the agent list from pdo and only opens the creation
' wizard when no role-0 account exists.
Option Explicit On
Imports System.DirectoryServices.AccountManagement
Imports belmemex.util
Imports System.Windows.Forms.Form


Namespace belmemex.accountmanager
    Public Class AgentInterface
        Private _refs As ReferenceObjects
        Private _asiRef As ActiveSelection
        ''' <summary>
        ''' AccountManager builds a new instance for every request, passing that request's
        ''' ReferenceObjects and the shared ActiveSelection.
        ''' </summary>
        Public Sub New(ByRef refs As ReferenceObjects, ByRef asi_ref As ActiveSelection)
            _refs = refs
            _asiRef = asi_ref

        End Sub
        ''' <summary>
        ''' importWindowsAgentForm
        ''' </summary>
        ''' <param name="incoming_account_interface_object"></param>
        ''' <remarks></remarks>
        Public Sub importWindowsAgentForm(ByVal incoming_account_interface_object As accountInterfaceObject)
            Dim frm As New formWindowsAccountManager
            ' The account type is handed over before formInitialize runs, and ShowDialog then
            ' blocks until the import window closes.
            frm.setImportAccountType = incoming_account_interface_object.formManagerAccountType
            frm.formInitialize()
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ShowDialog()
        End Sub
        ''' <summary>
        ''' At most one editor per account: an open editor whose agent id matches the account's uuid
        ''' is brought forward instead of opening a second one. The dataset must contain table
        ''' "q_belmemex_belmemex_agent" with at least one row, and only row 0 is used.
        ''' </summary>
        Public Sub editpdmaAgent(ByVal incoming_account_interface_object As accountInterfaceObject)
            For Each editform As formEditBelmeMexAgent In clsFormRef.frmEditAgent
                ' The agent id of each open editor is compared with agent_uuid from row 0. For
                ' example, if an editor for "A" is open, a request for "A" selects it and returns,
                ' while a request for "B" falls through and opens a new editor.
                If editform.formid.agentid = incoming_account_interface_object.interfaceDataSet.Tables("q_belmemex_belmemex_agent").Rows(0).Item("agent_uuid").ToString Then
                    editform.Select()
                    Exit Sub
                End If
            Next
            Dim editform_inst As New formEditBelmeMexAgent
            editform_inst.setdsBelmeMexAgent = incoming_account_interface_object.interfaceDataSet
            editform_inst.FormInitialize()
            editform_inst.StartPosition = FormStartPosition.CenterScreen
            ' Show returns immediately, so several editors can stay open at once. Registering the
            ' new editor afterwards is what lets the loop above find it next time.
            editform_inst.Show()
            clsFormRef.frmEditAgent.Add(editform_inst)
        End Sub
        Public Sub editpdmaagent_sites(ByVal incoming_account_interface_object As accountInterfaceObject)
            Dim frm As New FormAgentOnSite
            frm.setdsBelmeMexAgentList = incoming_account_interface_object.interfaceDataSet
            frm.FormInitialize(False)
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ShowDialog()
        End Sub
        Public Sub editpdmaagent_groups(ByVal incoming_account_interface_object As accountInterfaceObject)
            Dim frm As New FormAgentOnGroup
            ' Only the account id from row 0 is passed on, and the same table and row requirement
            ' as in editpdmaAgent applies.
            frm.agentID = incoming_account_interface_object.interfaceDataSet.Tables("q_belmemex_belmemex_agent").Rows(0).Item("agent_uuid").ToString
            frm.FormInitialize()
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ShowDialog()
        End Sub
        Public Sub editpdmaagent_password(ByVal incoming_account_interface_object As accountInterfaceObject)
            Dim frm As New frmSetPassword
            frm.setdsBelmeMexAgentList = incoming_account_interface_object.interfaceDataSet
            frm.formInitialize()
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ShowDialog()
        End Sub
        Public Sub editpdmaagent_status(ByVal incoming_account_interface_object As accountInterfaceObject)
            Dim frm As New formChangeStatusPrompt
            frm.setdsBelmeMexAgentList_Selection = incoming_account_interface_object.interfaceDataSet
            frm.forminitialize("account")
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ShowDialog()
        End Sub
        Public Sub copypdmaagent_createnew(ByVal incoming_account_interface_object As accountInterfaceObject)
            Dim frmWizard As New frmCreateAgentWizard
            ' The dataset handed over here becomes the source the wizard copies from;
            ' createAgentWizard uses the same wizard without one.
            frmWizard.setdsBelmeMexAgentToCopy = incoming_account_interface_object.interfaceDataSet
            frmWizard.FormInitialize()
            frmWizard.StartPosition = FormStartPosition.CenterScreen
            frmWizard.ShowDialog()
        End Sub
        ''' <summary>
        ''' Where the database has no global administrator (role type 0) yet, opens the create-account wizard so that the
        ''' first administrator is made, with the password its user types.
        ''' </summary>
        Public Sub createDefaultAdminAgent()
            Dim agents As DataSet = clsAccountManagerUtil.pdo.getBelmeMexAgentList()
            ' AndAlso keeps Tables(0) from being read when the dataset is not valid. For example,
            ' rows with codes "1" and "0" give one match and nothing opens, while an invalid or
            ' empty list opens the wizard.
            If General.isValidDataset(agents) AndAlso agents.Tables(0).Select("ag_role_type_code='0'").Length > 0 Then Exit Sub
            createAgentWizard()
        End Sub
        Public Sub createAgentWizard()
            ' No source dataset is set, so the wizard starts without a copied account.
            Dim frmWizard As New frmCreateAgentWizard
            frmWizard.FormInitialize()
            frmWizard.StartPosition = FormStartPosition.CenterScreen
            frmWizard.ShowDialog()
        End Sub
    End Class
End Namespace
