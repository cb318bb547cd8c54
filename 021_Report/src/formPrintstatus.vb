Imports belmemex.util

Public Class formPrintstatus
    Private _isCancelled As Boolean = False
    Private _pages As Integer
    Private _TotalItems As Integer
    Private _CurrentAssetName As String
    Private _AssetsCompleted As Integer
    Private _CurrentIncrement As Integer
    Private _points As Integer
    Private _EligibleItems As Integer


    Public ReadOnly Property isCancelled() As Boolean
        Get
            Return _isCancelled
        End Get
    End Property

    Public WriteOnly Property setPageCount() As Integer
        Set(ByVal value As Integer)
            ' Only the first non-zero page count after a reset is kept; later values are ignored
            ' until resetForm sets _pages back to 0.
            If _pages = 0 Then
                _pages = value

                If _pages > 0 And _EligibleItems > 0 Then
                    Call setTotalPoints()
                End If
            End If
        End Set
    End Property

    Public WriteOnly Property setItemsSelectedTotal() As Integer
        Set(ByVal value As Integer)
            _TotalItems = value
            LabelTotalAssets.Text = _TotalItems
        End Set
    End Property


    Public WriteOnly Property setCurrentAssetName() As String
        Set(ByVal value As String)
            _CurrentAssetName = value
            LabelAssetName.Text = MultiLang.TranslateFormat("Current Asset {0}", _CurrentAssetName)
            Call Refresh()
        End Set
    End Property

    Public WriteOnly Property set_AssetsCompleted() As Integer
        Set(ByVal value As Integer)
            _AssetsCompleted = value
            LabelCompletedAssets.Text = _AssetsCompleted
        End Set
    End Property

    ''' <summary>
    ''' The assigned value is ignored; any assignment advances the count by one.
    ''' </summary>
    Public WriteOnly Property incrementByOne() As Boolean
        Set(ByVal value As Boolean)

            _CurrentIncrement += 1
            'this is done so that the progress bar does not progress faster than the calculated points till complete. If somehow you have
            'a situation where an asset puts out more points (not sure how that would happen) it will not over run the bar.

            If _CurrentIncrement > _points Then

            Else
                opb.opt_Increment = 1 'increment the progress bar by one
            End If

            Call Refresh()
        End Set
    End Property
    Public ReadOnly Property getTotalPoints() As Integer
        Get
            Return _points
        End Get
    End Property
    Public WriteOnly Property setItemsEligibleTotal() As Integer
        Set(ByVal value As Integer)
            _EligibleItems = value
            LabelEligibleAssets.Text = _EligibleItems


            ' Points are computed by whichever of the page or eligible counts arrives last, and
            ' only once both are above zero.
            If _pages > 0 And _EligibleItems > 0 Then
                'calculate the total number of points being applied to the progress bar
                Call setTotalPoints()
            End If
        End Set
    End Property
    ''' <summary>
    ''' _pages is cleared so the next setPageCount is accepted. isCancelled is not cleared here.
    ''' </summary>
    Public WriteOnly Property resetForm() As Boolean
        Set(ByVal value As Boolean)
            _CurrentIncrement = 0
            setItemsSelectedTotal = 0
            setCurrentAssetName = ""
            set_AssetsCompleted = 0
            setItemsEligibleTotal = 0
            _pages = 0
        End Set
    End Property
    ''' <summary>
    ''' Turns off the designer's automatic animation and starts the bar at zero, so only
    ''' incrementByOne moves it.
    ''' </summary>
    Public Sub forminitialize()
        opb.opt_AutoProgress = False
        opb.opt_Position = 0
    End Sub

    ''' <summary>
    ''' Total progress points are eligible assets times (pages * 4 + 1); for example 3 pages and 10
    ''' eligible assets give 10 * 13 = 130.
    ''' </summary>
    Private Sub setTotalPoints()

        Dim ReportGroups As Integer

        ReportGroups = (_pages * 4) + 1

        _points = _EligibleItems * ReportGroups

        'set the new progress bar increment point
        opb.opt_IncrementTotal = _points
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        ' This only sets the flag; the print loop must read isCancelled to stop.
        _isCancelled = True
        LabelAssetName.Text = MultiLang.Translate("Cancelling Print")
        Call Refresh()
    End Sub

End Class
