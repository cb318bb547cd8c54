Imports ZenroLin.belmemex.emax
''' <summary>
''' Nearest-point search over X values taken to be ascending, since the range check uses only
''' the first and last values. The result is an index, not an X value.
''' </summary>
Public Class ChartDataPoints

    '//////////////////////////////////////////////////////////////////
    'appears to have subs and functions for finding the data point
    'near a certain value in the current trend chart. 
    'Might be cool to get these two functions overloaded so 
    'that you can do a search using a function or object or something    
    '//////////////////////////////////////////////////////////////////
    ' This is from the C1Chart Help.  Do a "Search" from the Locate menu
    ' after the little binocular icon.   Search for:FindPoint
    '//////////////////////////////////////////////////////////////////

    Shared Function FindPoint(ByVal xPointData As C1.Win.C1Chart.ChartDataArray, ByVal XVal As Double, Optional ByVal DataMode As Mode = Mode.Curr) As Long

        ' Returns 1 when there are fewer than 3 points or XVal lies outside the first and last
        ' X values, so 1 is also the result when no search is made.
        Dim BestMag As Double           '' Best value so far, 
        Dim BestPoint As Long           '' Best X-value point (index)
        Dim TestMag As Double           '' Value under test.
        Dim TestPoint As Long           '' Index of Point under Test.

        Dim LastPoint As Long           '' Index of Last test point

        Try
            '' Default Best X Point is at "0", or one point in.  Assume 
            '' there are at least 3 points.
            BestPoint = 1

            If xPointData.Length < 3 Then Return BestPoint

            '' Deal with Boundry condition
            If XVal < xPointData(0) Or XVal > xPointData(xPointData.Length - 1) Then Return BestPoint

            '' Find the Closest location.  First, assume that there are always
            '' at least 2 points, so that we can get the distance between two
            '' points.
            Dim delX As Double
            ' The spacing comes from points 1 and 2 only. If they are equal, XVal / 0 is
            ' infinity or NaN, CLng raises OverflowException, and the Catch below logs it and
            ' rethrows.
            delX = xPointData(2) - xPointData(1)    'Make sure there is at least one point in here

            '' Start with an estimate,
            TestPoint = CLng(XVal / delX)

            ' The first guess is XVal / delX rounded by CLng, which is exact only for evenly
            ' spaced X values starting at zero. For example, spacing 0.5 and XVal 3.2 give 6.
            ' The guess is clamped to the last index, and a negative guess is mirrored to
            ' positive.
            If TestPoint > (xPointData.Length - 1) Then
                TestPoint = xPointData.Length - 1
            End If

            If TestPoint < 0 Then
                TestPoint = -TestPoint
            End If

            '' This only works for equally-spaced data points.  Luckily,
            '' that is most of the time.  Let's check to see if we hit
            '' on the nose by any chance.
            If xPointData(TestPoint) = XVal Then
                ' An exact hit leaves through Exit Try, so it skips the log call at the end of
                ' the block.
                BestPoint = TestPoint
                Exit Try
            End If

            '' OK, Now we know that it is not on the nose.  Let's see where it is
            '' If it is below where we are, drive the test point up to a larger
            '' value until we get a value smaller than the desired value
            Dim xPrevious As Double
            ' Walks down until X is below XVal or index 0 is reached, so the next walk starts
            ' at or below the target.
            While xPointData(TestPoint) >= XVal And TestPoint > 0
                xPrevious = xPointData(TestPoint)
                LastPoint = TestPoint
                TestPoint = TestPoint - 1
            End While

            '' Now drive the test point up until we get to a point well
            '' above where we want to be...
            Dim xSubsequent As Double     'Value of the point after the match.

            xSubsequent = xPointData(TestPoint)
            Dim LastPointP1 As Long         'Last point plus one
            LastPointP1 = TestPoint

            ' Walks up past every X not above XVal. LastPointP1 ends as the last index at or
            ' below XVal, and LastPoint below becomes the first index above it, or the last index.
            While TestPoint < xPointData.Length - 1 AndAlso xPointData(TestPoint) <= XVal
                xSubsequent = xPointData(TestPoint)
                LastPointP1 = TestPoint
                TestPoint = TestPoint + 1
            End While

            xPrevious = xPointData(TestPoint)
            LastPoint = TestPoint


            '' Wel, now we are in a "sandwich" condition.  
            '' One test point is above our value
            '' and next one down is below the original value.  Make sure
            '' both of these test points are Nothing.  May want to make
            '' an error condition if this is not true.
            '' Swap the values, if necessary so that the first value
            '' is lower than the second.

            Dim PreviousExtent As Double
            Dim FollowingExtent As Double


            '' we want no more than one value below the desired value.
            PreviousExtent = xPrevious - XVal
            ' PreviousExtent is the gap to the point above and FollowingExtent the gap to the
            ' point below. For example, X of 0, 1, 2, 3 with XVal 2.4 gives 0.6 and 0.4, so
            ' index 2 is chosen. A tie picks the lower point.
            FollowingExtent = XVal - xSubsequent

            '' Pick the point that is closest to match our desired
            '' input condition.  Note, might want to sometime put
            '' a restriction limit of reversing this choice if there
            '' is a data point wihin a certain distance.

            Dim TempPoint As Long

            If PreviousExtent < FollowingExtent Then
                TempPoint = LastPoint
            Else
                TempPoint = LastPointP1
            End If

            '' TempPoint should now be set to the closest match value.
            BestPoint = TempPoint
            XVal = xPointData.Item(TempPoint)

            ' The log call appears on both the normal path and the error path, so every search
            ' that gets this far is recorded with its DataMode.
            Call EmaxCalculations.LogCalculation("FindPoint", BestPoint, DataMode)
        Catch xc As Exception
            ' This overload rethrows after logging. The array overload returns BestPoint
            ' instead.
            Call Debug.DisplayError(xc, "")
            Call EmaxCalculations.LogCalculation("FindPoint", BestPoint, DataMode)
            Throw xc
        End Try
        Return BestPoint

    End Function

    ''' <summary>
    ''' Same search on a 2-D array whose row 0 holds the X values, one column per point.
    ''' </summary>
    Shared Function FindPoint(ByVal XPointData(,) As Double, ByVal XVal As Double, Optional ByVal DataMode As Mode = Mode.Curr) As Long

        Dim BestMag As Double           '' Best value so far, 
        Dim BestPoint As Long           '' Best X-value point (index)
        Dim TestMag As Double           '' Value under test.
        Dim TestPoint As Long           '' Index of Point under Test.

        Dim LastPoint As Long           '' Index of Last test point

        Try
            '' Default Best X Point is at "0", or one point in.  Assume 
            '' there are at least 3 points.
            BestPoint = 1

            If (XPointData Is Nothing) OrElse (XPointData.Length < 3) Then Return BestPoint

            '' Deal with Boundry condition
            If XVal < XPointData(0, 0) Or XVal > XPointData(0, XPointData.GetUpperBound(1)) Then Return BestPoint

            '' Find the Closest location.  First, assume that there are always
            '' at least 2 points, so that we can get the distance between two
            '' points.
            Dim delX As Double
            delX = XPointData(0, 2) - XPointData(0, 1)    'Make sure there is at least one point in here

            '' ------------------------------------------------------------------------------------
            ''
            '' If delX is 0, something is wrong!
            ''
            '' ------------------------------------------------------------------------------------
            If delX = 0 Then
                Call Debug.Danger("Was about to divide by zero in ChartDataPoints.FindPoint()")
                Return BestPoint
            End If

            '' Start with an estimate,
            TestPoint = CLng(XVal / delX)

            If TestPoint > XPointData.GetUpperBound(1) Then
                TestPoint = XPointData.GetUpperBound(1)
            End If

            If TestPoint < 0 Then
                TestPoint = -TestPoint
            End If

            '' This only works for equally-spaced data points.  Luckily,
            '' that is most of the time.  Let's check to see if we hit
            '' on the nose by any chance.
            If XPointData(0, TestPoint) = XVal Then
                BestPoint = TestPoint
                Exit Try
            End If

            '' OK, Now we know that it is not on the nose.  Let's see where it is
            '' If it is below where we are, drive the test point up to a larger
            '' value until we get a value smaller than the desired value
            Dim xPrevious As Double
            While XPointData(0, TestPoint) >= XVal And TestPoint > 0
                xPrevious = XPointData(0, TestPoint)
                LastPoint = TestPoint
                TestPoint = TestPoint - 1
            End While

            '' Now drive the test point up until we get to a point well
            '' above where we want to be...
            Dim xSubsequent As Double     'Value of the point after the match.

            xSubsequent = XPointData(0, TestPoint)
            Dim LastPointP1 As Long         'Last point plus one
            LastPointP1 = TestPoint

            While TestPoint < XPointData.GetUpperBound(1) AndAlso XPointData(0, TestPoint) <= XVal
                xSubsequent = XPointData(0, TestPoint)
                LastPointP1 = TestPoint
                TestPoint = TestPoint + 1
            End While

            xPrevious = XPointData(0, TestPoint)
            LastPoint = TestPoint


            '' Wel, now we are in a "sandwich" condition.  
            '' One test point is above our value
            '' and next one down is below the original value.  Make sure
            '' both of these test points are Nothing.  May want to make
            '' an error condition if this is not true.
            '' Swap the values, if necessary so that the first value
            '' is lower than the second.

            Dim PreviousExtent As Double
            Dim FollowingExtent As Double


            '' we want no more than one value below the desired value.
            PreviousExtent = xPrevious - XVal
            FollowingExtent = XVal - xSubsequent

            '' Pick the point that is closest to match our desired
            '' input condition.  Note, might want to sometime put
            '' a restriction limit of reversing this choice if there
            '' is a data point wihin a certain distance.

            Dim TempPoint As Long

            If PreviousExtent < FollowingExtent Then
                TempPoint = LastPoint
            Else
                TempPoint = LastPointP1
            End If

            '' TempPoint should now be set to the closest match value.
            BestPoint = TempPoint
            XVal = XPointData(0, TempPoint)

            Call EmaxCalculations.LogCalculation("FindPoint", BestPoint, DataMode)
        Catch ex As Exception
            ' Errors are reported and logged, and then BestPoint is returned, so callers get
            ' either 1 or the chosen index rather than an exception.
            Call Debug.DisplayError(ex, "")
            Call EmaxCalculations.LogCalculation("FindPoint", BestPoint, DataMode)
        End Try
        Return BestPoint

    End Function
End Class
