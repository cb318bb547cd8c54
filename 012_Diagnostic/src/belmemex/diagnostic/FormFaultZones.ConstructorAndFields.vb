' Sets up the form: the constructor passes the reference objects and True to the base form class,
' runs the designer setup, then attaches the mouse-enter handler to the menu strip, while the
' fields below hold a data set and a tooltip cell position.
Imports System.ComponentModel
Imports C1.Win.C1Chart
Imports Diagnostic.belmemex.diagnostic.RecommendationDisplay
Imports DbCommands = ZenroLin.Simplified.DbCommands
Imports Diagnostic.belmemex.dataframe
Imports Diagnostic.belmemex.opcua
Imports nrg.wave
Imports nrg.wave.timeseries
Imports ZenroLin
Imports [Shared].Diagnostic.belmemex
Imports [Shared].Diagnostic.belmemex.rawts
Imports [Shared].Math
Imports Util

Namespace belmemex.diagnostic
Partial Public Class FormFaultZones
    Inherits ClsFormControlUtil
    Implements ZenroLin.Simplified.IFormStackable

#Region " Windows Form Designer generated code "

#Region " Initialize Components "
    Public Sub New(ByRef refObjects As ReferenceObjects)
        MyBase.New(refObjects, True)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        AddHandler menuBar.MouseEnter, AddressOf menuBar_MouseEnter
    End Sub

#End Region

#End Region

#Region " Faultzone "

#Region " Init Faultzone form "

#End Region

#Region " Data calls "

#End Region

#End Region

#Region " Raw Data calls "

#Region " Threshold updates "

#End Region

#End Region

#Region " Class Level Storage"

    ''' <summary>
    ''' Created with the instance, so the data set is never Nothing before other code fills it.
    ''' </summary>
    Private _dsFaultZones As DataSet = New DataSet

    ''' <summary>
    ''' Both tooltip coordinates start at -1, which lies below any zero-based row or column index.
    ''' </summary>
    Private _ToolTipRow As Integer = -1
    Private _ToolTipCol As Integer = -1
#End Region

#Region " Menu Tool Bar and Menus "

    ''' <summary>
    ''' The initializer runs right after MyBase.New and before the rest of the constructor, so the
    ''' AddHandler call in New already has a strip to attach to.
    ''' </summary>
    Private WithEvents menuBar As New MenuStrip

#Region " MenuItems for Toolbars and tabs "

#End Region

#End Region

End Class
End Namespace
