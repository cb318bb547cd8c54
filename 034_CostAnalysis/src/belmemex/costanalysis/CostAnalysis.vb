Option Explicit On
Imports belmemex.util


Namespace belmemex.costanalysis
''' <summary>
''' Entry component for the plug-in. It routes menu calls by name and hands its references to the
''' shared CostAnalysisInterface.
''' </summary>
Public Class CostAnalysis
    'class file for the base component 
    Private _ui           'reference to user interface
    Private _pdo     ' reference to data handler
    Private _report       ' reference to report generator
    ''' <summary>
    ''' This is a singleton, so every CostAnalysis instance shares it. Each "showcostanalysis" call
    ''' overwrites the references it holds.
    ''' </summary>
    Private _componentInterface As CostAnalysisInterface = CostAnalysisInterface.GetInstance()

    ''' <summary>
    ''' Shared, so setting the location on any instance changes it for all instances.
    ''' </summary>
    Public Shared assemblyLocation As String
    Friend Shared name As String = "CostAnalysis"

    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set
    End Property


    ' set reference to data handler 
    Public Sub setpdoRef(ByRef pdo As Object)
        _pdo = pdo
    End Sub

    ' set reference to user interface 
    Public Sub setUiRef(ByRef UI As Object)
        _ui = UI
    End Sub
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal Value As Object)
            _report = Value
        End Set
    End Property


    ' handles all interface calls
    ' Parameters:
    ' interface name - (string) name of method to be called 
    ' arglist - (stack) arguments to method
    ' Return: (generic) return values as defined by individual methods
    Public Function methodInterface(ByVal interface_name As String, ByRef menu_item_ref_array_list As Object) As Object


        ' These are read for every interface name, so activeSelection.asset must be set whenever
        ' this is called.
        Dim original_asset_uuid As String = _ui.activeSelection.asset.asset_UUID
        Dim original_asset_org_site As String = _ui.activeSelection.asset.asset_org_site
        ' The name is trimmed and lower-cased, so " ShowCostAnalysis " matches. Unknown names
        ' return Nothing.
        interface_name = interface_name.Trim.ToLower()
        Select Case interface_name
            'calls a method that shows the Cost Analysis form
            Case "showcostanalysis"
                ' The message appears only when an id is missing and the node is not an asset. An
                ' asset node with a missing id still goes on to the type check.
                If (original_asset_uuid Is Nothing Or original_asset_org_site Is Nothing) Then
                    If Not _ui.activeSelection.nodeType = "asset" Then
                        MessageBox.Show(MultiLang.Translate("You must first select an asset."), MultiLang.Translate("Asset Selection Required"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return Nothing
                    End If
                End If

                ' Only asset type 1 continues. Every other type gets the message and Nothing.
                If Not _ui.activeSelection.asset.belmemex_as_type_id = 1 Then
                    MessageBox.Show(MultiLang.Translate("Energy Cost Analysis is only available for AC Induction Motors") + vbNewLine + MultiLang.Translate("Please select a motor that fits this criteria"), MultiLang.Translate("Not an AC Induction Motor"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return Nothing
                End If
                ' The references are pushed before the form is built, so it never uses ones left
                ' over from an earlier call.
                _componentInterface.setUiRef(_ui)
                _componentInterface.setpdoRef(_pdo)
                _componentInterface.setReportRef = _report
                _componentInterface.setLocation = assemblyLocation
                _componentInterface.initFormCostAnalysis()

                Exit Select


        End Select

        'return value
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns -1 when ui_ref is Nothing. Nameplate data is read for the asset given by
    ''' original_asset_org_site and asset_uuid, and setpdoRef must have been called first.
    ''' </summary>
    Public Function CalculateEfficiency(ByVal original_asset_org_site As String, ByVal asset_uuid As String, ByVal actual_rpm As Single, ByVal actual_voltage As Single, ByVal ui_ref As Object) As Double
        If (ui_ref Is Nothing) Then Return -1
        Dim frequency_val As Integer
        Dim nameplate_speed, nameplate_efficiency, nameplate_voltage As Double
        Try
            ' A code with no row makes the (0) index throw, and the exception goes back to the
            ' caller.
            Dim ds As DataSet = _pdo.getAssetNumData(original_asset_org_site, asset_uuid, "16,118,98,4")
            nameplate_speed = ds.Tables("as_num_data").Select("an_type_code = '16'")(0)("data_value")
            nameplate_efficiency = ds.Tables("as_num_data").Select("an_type_code = '118'")(0)("data_value")
            nameplate_voltage = ds.Tables("as_num_data").Select("an_type_code = '98'")(0)("data_value")
            ' The stored value is converted to Integer, so it is rounded (59.5 gives 60).
            frequency_val = ds.Tables("as_num_data").Select("an_type_code = '4'")(0)("data_value")
            Return AssetCalculations.CalculateEfficiency(frequency_val, nameplate_speed, actual_rpm, nameplate_efficiency, nameplate_voltage, actual_voltage)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Has no return type, so it returns Object, and callers must convert it.
    ''' </summary>
    Public Function CalculateEfficiency(ByVal frequency_val As Integer, ByVal nameplate_speed As Single, ByVal actual_rpm As Single, ByVal nameplate_efficiency As Single, ByVal nameplate_voltage As Single, ByVal actual_voltage As Single)
        Try
            Return AssetCalculations.CalculateEfficiency(frequency_val, nameplate_speed, actual_rpm, nameplate_efficiency, nameplate_voltage, actual_voltage)
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
