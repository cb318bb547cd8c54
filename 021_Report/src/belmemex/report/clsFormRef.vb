' Keeps a shared, process-wide array of DesignerForm instances and broadcasts selection changes to
' them. Adding and removing both rebuild the array without Nothing entries. notifyCurrentObjects
' calls each form's AssetSelectionNotification. All three public methods catch and discard any
' exception.
Option Strict Off
Option Explicit On

Namespace belmemex.report
Public Class clsFormRef
	
	Friend Shared DesignerForms() As Object
	
	Public Shared Sub ADD_DesignerForm(ByRef dfToRemove As DesignerForm)
		Try
			' The upper bound equals the number of non-Nothing entries, which leaves one spare
			' slot for the new form. With two existing forms, the new array has indices 0 to 2 and
			' the new form goes at index 2.
			Dim myList(getActualObjectsInList(DesignerForms)) As DesignerForm
			Dim myCount As Short = 0
			If DesignerForms IsNot Nothing Then
				For Each tempObj As Object In DesignerForms
					If tempObj IsNot Nothing Then
						myList(myCount) = tempObj
						myCount += 1
					End If
				Next tempObj
			End If
			myList(myCount) = dfToRemove
			DesignerForms = myList
		Catch ex As Exception
		End Try
	End Sub
	
	Public Shared Sub remove_DesignerForm(ByVal dfToRemove As DesignerForm)
		Try
			Dim i As Short
			Dim myList() As DesignerForm
			Dim myCount As Short
			' Forms whose MyFomID matches are disposed and cleared, and the array is then rebuilt
			' one slot shorter. With three forms and one match, the two remaining forms fill
			' indices 0 and 1.
			For i = 0 To DesignerForms.GetUpperBound(0)
				If DesignerForms(i).MyFomID = dfToRemove.MyFomID Then
					DesignerForms(i).Dispose()
					DesignerForms(i) = Nothing
				End If
			Next i
			ReDim myList(DesignerForms.GetUpperBound(0) - 1)
			myCount = 0
			If DesignerForms IsNot Nothing Then
				For Each tempDF As DesignerForm In DesignerForms
					If tempDF IsNot Nothing Then
						myList(myCount) = tempDF
						myCount += 1
					End If
				Next tempDF
			End If
			DesignerForms = myList
		Catch ex As Exception
		End Try
	End Sub
	
	Public Shared Sub notifyCurrentObjects()
		Try
			If DesignerForms IsNot Nothing Then
				For Each tempDF As DesignerForm In DesignerForms
					If tempDF IsNot Nothing Then
						tempDF.AssetSelectionNotification()
					End If
				Next tempDF
			End If
		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' Counts non-Nothing entries, and a Nothing array counts as zero, so the first
	''' ADD_DesignerForm call creates a one-slot array.
	''' </summary>
	Private Shared Function getActualObjectsInList(ByVal objs() As Object) As Integer
		Try
			Dim myCount As Integer = 0
			If objs IsNot Nothing Then
				For Each tempObj1 As Object In objs
					If tempObj1 IsNot Nothing Then myCount += 1
				Next tempObj1
			End If
			getActualObjectsInList = myCount
		Catch ex As Exception
		End Try
	End Function
End Class
End Namespace
