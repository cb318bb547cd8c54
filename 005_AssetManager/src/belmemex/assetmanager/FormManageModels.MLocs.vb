Imports System.Windows.Forms
Imports System.ComponentModel

Namespace belmemex.assetmanager

    Partial Public Class FormManageModels
        Inherits Global.belmemex.util.BelmemexForm

#Region " Windows Form Designer generated code "
#End Region

    End Class 'FormManageModels
End Namespace
