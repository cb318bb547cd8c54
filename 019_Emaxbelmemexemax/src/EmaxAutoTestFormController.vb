' Keeps a set of child forms embedded in a FormAutoTestContainer and answers the container's tile,
' maximize and closing requests. Each form is stored in _formDict under a string key, and its
' remembered bounds and window state are stored in _formStateMemory under the same key; the two
' dictionaries gain and lose entries together. AddFormToWorkspace registers a form, embeds it,
' shows it and hooks its Disposed and ResizeEnd events, so a disposed form drops out of both
' dictionaries. Those handlers look entries up by the form's Name, so a key only stays in sync
' when it equals the Name. When the container closes, unsaved test data is offered for saving
' before every form is closed.
Imports System.Windows.Forms
Imports System.Windows.Forms.Form
Imports System.ComponentModel
Imports System.Reflection
Imports belmemex.util

Public Class EmaxAutoTestFormController

    ''' <summary>
    ''' Owner of the workspace; it is set only by the constructor, which rejects Nothing.
    ''' </summary>
    Private _autoTestContainer As FormAutoTestContainer
    ''' <summary>
    ''' Registered child forms by key; insertion happens only in AddFormToWorkspace and AddForm.
    ''' </summary>
    Private _formDict As Dictionary(Of String, Form)
    ''' <summary>
    ''' Bounds and window state remembered per key, read when a form is restored from a
    ''' panel-filling size.
    ''' </summary>
    Private _formStateMemory As Dictionary(Of String, PreviousWindowState)

    ''' <summary>
    ''' Fails fast on a missing container and subscribes to its three request events before either
    ''' dictionary exists.
    ''' </summary>
    Public Sub New(ByRef autoTestContainer As FormAutoTestContainer)
        'need a parent container to put the children forms into
        If autoTestContainer IsNot Nothing Then
            Me._autoTestContainer = autoTestContainer
            autoTestContainer.Show(False)
        Else
            Throw New ArgumentNullException("AutoTestContainer cannot be null")
        End If

        'general constuctor stuff, initializing data containers, attach event handlers etc
        AddHandler Me._autoTestContainer.TileWindowsRequestEvent, AddressOf TileWindowsHandler
        AddHandler Me._autoTestContainer.MaximizeWindowsRequestEvent, AddressOf MaximizeWindowsHandler
        AddHandler Me._autoTestContainer.ClosingContainerFormRequestEvent, AddressOf ClosingContainerFormHandler

        Me._formDict = New Dictionary(Of String, Form)
        Me._formStateMemory = New Dictionary(Of String, PreviousWindowState)

    End Sub

    ''' <summary>
    ''' An already registered key only redisplays the stored form, and the form passed in is
    ''' ignored. A new key with a Nothing form does nothing. Otherwise the form's current size,
    ''' location and window state are remembered, with details marked off.
    ''' </summary>
    Public Sub AddFormToWorkspace(key As String, ByRef form As Form)

        'check to see if the form is already in the dictionary & display it 
        If Me._formDict.ContainsKey(key) Then
            Me.DisplayForm(key)
            Return
        End If

        'if the form is not in the dictionary, then add it to the dictionary and display it
        If form IsNot Nothing Then
            Me._formDict.Add(key, form)
            Me._formStateMemory.Add(key, New PreviousWindowState(form.Size, form.Location, False, form.WindowState))
            AddHandler form.Disposed, AddressOf Me.FormHasDisposed
            AddHandler form.ResizeEnd, AddressOf Me.FormResizeEndHandler
            Me._autoTestContainer.AddFormToWorkspace(form)
            Me.DisplayForm(key)
        End If

    End Sub

    ''' <summary>
    ''' Late-bound calls go through Object, so every member after the ChangeSpeed check is resolved
    ''' at run time. Each form is updated only when its current speed differs from the new one. Test
    ''' types other than the three listed are skipped.
    ''' </summary>
    Public Sub UpdateSpeedOnForms(speed As Single)

        For Each item As Object In Me._formDict.Values
            If item.GetType.GetMethod("ChangeSpeed") IsNot Nothing Then
                Select Case CInt(item.getactivetestdata.com.m_testtypeid)
                    Case 14 '15 Degree Eccentricity
                        If item.activetestdata.roteval.speed <> speed Then
                            item.changespeed(speed, False)
                        End If
                    Case 11 'Full Eccentricity
                        If item.activetestdata.eccen.Speed <> speed Then
                            item.changespeed(speed)
                        End If
                    Case 15 'Demod
                        If item.activetestdata.demod.Speed <> speed Then
                            item.changespeed(speed)
                        End If
                End Select

            End If
        Next

    End Sub

    ''' <summary>
    ''' Places forms on a 2 by 3 grid, with each cell a third of the workspace width and half its
    ''' height. For example, a 900x600 workspace gives 300x300 cells, and the cell at j=1, k=2 lands
    ''' at (600,300). The "/" result is rounded when stored in Integer, so 1000/3 becomes 333.
    ''' formsArray needs at least six entries, because indexes 0 to 5 are read whatever its length.
    ''' </summary>
    Public Sub AddFormsToWorkspace(formsArray As Object())
        Dim marginOfWhitespace As Integer = 5

        Dim rows As Integer = 2
        Dim cols As Integer = 3
        Dim width As Integer = Me.GetWorkspaceWidth() / cols
        Dim height As Integer = Me.GetWorkspaceHeight() / rows
        Dim size As Size = New Size(width, height)
        Dim location As Point

        Dim ndx As Integer = 0
        For i As Integer = 0 To formsArray.Length - 1
            ' ndx restarts on every outer pass, so the whole grid is laid out again once per array
            ' entry. Repeat passes only redisplay forms that are already registered.
            ndx = 0
            For j As Integer = 0 To rows - 1
                For k As Integer = 0 To cols - 1
                    If formsArray(ndx) IsNot Nothing Then
                        ' The margin is zeroed before it is used, so neighbouring cells touch with
                        ' no gap.
                        marginOfWhitespace = 0
                        Dim x As Integer = marginOfWhitespace * (k + 1) + width * k
                        Dim y As Integer = marginOfWhitespace * (j + 1) + height * j
                        location = New Point(x, y)
                        AlignWindow(formsArray(ndx), location, size)
                        ' The form's Name becomes its key, which keeps the Name-based lookups in
                        ' the event handlers consistent.
                        Me.AddFormToWorkspace(formsArray(ndx).name, formsArray(ndx))
                    End If
                    ndx += 1
                Next

            Next

        Next

    End Sub

    ''' <summary>
    ''' A Nothing form is ignored.
    ''' </summary>
    Private Sub AlignWindow(ByRef f As Form, location As Point, size As Size)
        If f IsNot Nothing Then
            f.Size = size
            f.Location = location
        End If
    End Sub

    ''' <summary>
    ''' Updates the remembered bounds after a user resize. The lookup by Name throws
    ''' KeyNotFoundException for a form not registered under its Name. PreviousWindowState is a
    ''' class, so changing the fetched object changes the stored entry.
    ''' </summary>
    Public Sub FormResizeEndHandler(sender As Object, e As EventArgs)
        Dim form As Form = DirectCast(sender, Form)
        Dim state As PreviousWindowState = Me._formStateMemory.Item(form.Name)

        state.Size = form.Size
        state.Location = form.Location

        Dim str As String = ""

    End Sub


    ''' <summary>
    ''' Switches a form to its full menu view through reflection.
    ''' </summary>
    Private Sub FormMaximizedStateHandler(ByRef form As Form)
        Me.InvokeMenuShowAllOnForm(form)
    End Sub

    ''' <summary>
    ''' Applies only when the form reaches or passes the right panel's height or width. For example,
    ''' with an 800x600 panel, an 800x400 form qualifies on width. In that case the form drops to
    ''' the graph-only view and moves back to its remembered bounds.
    ''' </summary>
    Private Sub FormNormalStateHandler(ByRef form As Form)
        Dim formHeight As Integer = _autoTestContainer.GetRightPanelHeight()
        Dim formWidth As Integer = _autoTestContainer.GetRightPanelWidth()


        Dim state As PreviousWindowState = Me._formStateMemory.Item(form.Name)

        If (form.Height >= formHeight) Or (form.Width >= formWidth) Then
            Me.InvokeMenuShowGraphOnlyOnForm(form)
            Me.AlignWindow(form, state.Location, state.Size)
        End If
    End Sub

    ''' <summary>
    ''' GetMethod finds a public method by name. A form without MenuShowAll is left unchanged, and
    ''' the method is invoked with no arguments.
    ''' </summary>
    Private Sub InvokeMenuShowAllOnForm(ByRef item As Form)
        Dim displayMethod As MethodInfo = item.GetType().GetMethod("MenuShowAll")
        If displayMethod IsNot Nothing Then
            displayMethod.Invoke(item, New Object() {})
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as InvokeMenuShowAllOnForm, but for MenuShowGraphOnly.
    ''' </summary>
    Private Sub InvokeMenuShowGraphOnlyOnForm(ByRef item As Form)
        Dim displayMethod As MethodInfo = item.GetType().GetMethod("MenuShowGraphOnly")
        If displayMethod IsNot Nothing Then
            displayMethod.Invoke(item, New Object() {})
        End If
    End Sub

    ''' <summary>
    ''' dlgSaveType starts as No, so when nothing is unsaved the forms close with no prompt. On Yes,
    ''' the tests are saved and the health level is refreshed before closing. Any exception shows an
    ''' error box, and forms not yet closed stay open.
    ''' </summary>
    Public Sub ClosingContainerFormHandler()
        Try
            Dim dlgSaveType As DialogResult = System.Windows.Forms.DialogResult.No
            If Me.DoTestChangesExist() Then
                dlgSaveType = MessageBox.Show(MultiLang.Translate("Do you want to save the changes?"), MultiLang.Translate("Data Changed"), System.Windows.Forms.MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            End If


            If dlgSaveType = Windows.Forms.DialogResult.Yes Then
                SaveChangedTests()
                Me.ShowChangeHealthLevel()
                Me.CloseAllForms()
            ElseIf dlgSaveType = Windows.Forms.DialogResult.No Then
                Me.CloseAllForms()
            ElseIf dlgSaveType = Windows.Forms.DialogResult.Cancel Then

            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error closing the forms."), MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Runs only in simplified mode, where it asks the AssetManager component to show the health
    ''' level.
    ''' </summary>
    Private Sub ShowChangeHealthLevel()
        If Me._autoTestContainer.UI.RunningInSimplified Then
            Me._autoTestContainer.UI.getComponentRef("AssetManager").methodinterface("showhealthlevel", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Every registered form must be a ClsFormControlUtil, or the cast throws. Entries can vanish
    ''' between the key copy and the visit, so each key is checked again. CloseAll and
    ''' PromptToSaveData are set before Close so that the form sees them while it closes.
    ''' </summary>
    Private Sub CloseAllForms()
        Dim keys(Me._formDict.Keys.Count - 1) As String
        'doing this, because Me._formDict is changing as Forms are being closed
        Me._formDict.Keys.CopyTo(keys, 0)

        For i As Integer = 0 To keys.Length - 1
            If Me._formDict.ContainsKey(keys(i)) Then
                With CType(Me._formDict.Item(keys(i)), ClsFormControlUtil)
                    .GetActiveTestData.com.CloseAll = True
                    .PromptToSaveData = False
                    .Close()
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True at the first form whose test or changes are unsaved. No forms gives False.
    ''' </summary>
    Private Function DoTestChangesExist() As Boolean
        For Each item In Me._formDict.Values
            With CType(item, ClsFormControlUtil)
                If (Not .GetActiveTestData.com.m_IsTestSaved) Or (Not .GetActiveTestData.com.m_IsChangeSaved) Then
                    Return True
                End If
            End With
        Next
        Return False
    End Function

    ''' <summary>
    ''' Walks every form and saves those that DoTestChangesExist would flag, using the same test.
    ''' </summary>
    Private Sub SaveChangedTests()
        For Each item In Me._formDict.Values
            With CType(item, ClsFormControlUtil)
                If (Not .GetActiveTestData.com.m_IsTestSaved) Or (Not .GetActiveTestData.com.m_IsChangeSaved) Then
                    SaveIndividualTest(CType(item, ClsFormControlUtil))
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Fetches the form's active test data and saves it when either saved flag is off.
    ''' </summary>
    Private Sub SaveIndividualTest(item As ClsFormControlUtil)
        Dim atd As ZenroLin.belmemex.emax.ActiveTestData = item.GetActiveTestData()
        If (Not atd.com.m_IsTestSaved) Or (Not atd.com.m_IsChangeSaved) Then
            Me.SaveTest(atd, item)
        End If
    End Sub

    ''' <summary>
    ''' A test saved once but with unsaved changes goes through SaveChangedData. A test never saved
    ''' goes through ISaveTestData, which the form must implement.
    ''' </summary>
    Private Sub SaveTest(ByRef atd As ZenroLin.belmemex.emax.ActiveTestData, item As ClsFormControlUtil)
        If atd.com.m_IsTestSaved Then
            item.SaveChangedData(item, atd, False)
        Else
            DirectCast(item, ISaveTestData).SaveTestData()
        End If
    End Sub

    ''' <summary>
    ''' Walks a copy of the keys from last to first, maximizing each form and switching it to the
    ''' full menu view.
    ''' </summary>
    Public Sub MaximizeWindowsHandler()
        Dim keys(Me._formDict.Keys.Count - 1) As String
        'doing this, because Me._formDict is changing as Forms are being closed
        Me._formDict.Keys.CopyTo(keys, 0)

        For i As Integer = keys.Length - 1 To 0 Step -1
            Dim form As Form = Me._formDict.Item(keys(i))
            form.WindowState = FormWindowState.Maximized
            Me.InvokeMenuShowAllOnForm(form)
        Next
    End Sub

    ''' <summary>
    ''' Picks the column count from the form count: up to 4 forms gives 2 columns, 5 or 6 gives 3,
    ''' and more gives 4. Rows are the form count divided by columns, rounded up. For example, 5
    ''' forms on a 900x600 panel gives 3 columns and 2 rows of 300x300 cells, at (0,0), (300,0),
    ''' (600,0), (0,300) and (300,300).
    ''' </summary>
    Public Sub TileWindowsHandler()
        Try
            Dim numForms As Integer = Me._formDict.Count
            If numForms = 0 Then
                Return
            End If

            Dim totalColumns As Integer = 4
            If numForms <= 6 Then
                totalColumns = 3
            End If

            If numForms <= 4 Then
                totalColumns = 2
            End If

            Dim totalRows As Integer = CType(Math.Ceiling(numForms / totalColumns), Integer)
            Dim tempHeight As Integer = _autoTestContainer.GetRightPanelHeight()
            Dim tempWidth As Integer = _autoTestContainer.GetRightPanelWidth()
            Dim windowHeight As Integer = tempHeight / totalRows
            Dim windowWidth As Integer = tempWidth / totalColumns
            Dim size As New Size(windowWidth, windowHeight)
            Dim row As Integer = 0
            Dim column As Integer = 0
            Dim form As Form = Nothing
            For Each key As String In Me._formDict.Keys
                form = Me._formDict.Item(key)
                'this method simply resets the menu on the form to just display the graphing form, then form is by default resized to the larger screen
                Me.InvokeMenuShowGraphOnlyOnForm(form)
                ' The form becomes Normal before it is aligned, because bounds set while a form is
                ' maximized are not what it shows.
                form.WindowState = FormWindowState.Normal
                form.Refresh()
                ' Alignment comes last, so the tile bounds replace whatever size the menu and
                ' state changes left behind.
                Me.AlignWindow(form, New Point(column * windowWidth, row * windowHeight), size)
                ' Fills each row left to right, then wraps to column 0 of the next row.
                If column < totalColumns - 1 Then
                    column += 1
                Else
                    row += 1
                    column = 0
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error tiling the forms."), MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the sender's entries by its Name, through late binding. A form whose CurrentTestName
    ''' is Nothing keeps its entries.
    ''' </summary>
    Public Sub FormHasClosed(sender As Object, e As FormClosedEventArgs)
        If sender.ActiveTestData.com.CurrentTestName IsNot Nothing Then
            CleanDictionaryForKey(sender.name)
        End If
    End Sub

    ''' <summary>
    ''' Fires for every form added through AddFormToWorkspace. It applies the same CurrentTestName
    ''' condition as FormHasClosed.
    ''' </summary>
    Public Sub FormHasDisposed(sender As Object, e As EventArgs)
        If sender.ActiveTestData.com.CurrentTestName IsNot Nothing Then
            Dim hash As Object = sender.GetHashCode()
            CleanDictionaryForKey(sender.name)
        End If
    End Sub

    ''' <summary>
    ''' Missing keys are ignored in both dictionaries, so calling this twice for one form is
    ''' harmless.
    ''' </summary>
    Private Sub CleanDictionaryForKey(key As String)
        'remove forms from the workspace as they are closed
        If Me._formDict.ContainsKey(key) Then
            Me._formDict.Remove(key)
        End If

        If Me._formStateMemory.ContainsKey(key) Then
            Me._formStateMemory.Remove(key)
        End If

    End Sub

    ''' <summary>
    ''' The key is not used; the form is handed to the container as its control menu.
    ''' </summary>
    Public Sub SetFormAsWorkplaceManagerForm(key As String, ByRef form As formAutoTestManager)
        _autoTestContainer.SetFormAsControlMenu(form)
    End Sub

    ''' <summary>
    ''' Returns False for a duplicate key or a Nothing form. Unlike AddFormToWorkspace, it does not
    ''' remember state, attach handlers or embed the form.
    ''' </summary>
    Private Function AddForm(key As String, ByRef form As System.Windows.Forms.Form) As Boolean
        If Me._formDict.ContainsKey(key) Then
            Return False
        End If

        If (form Is Nothing) Then
            Return False
        End If


        Me._formDict.Add(key, form)
        Return True
    End Function

    ''' <summary>
    ''' Returns False when the key is not registered. Otherwise it shows the form and brings it
    ''' above its siblings.
    ''' </summary>
    Public Function DisplayForm(key As String) As Boolean
        'Display (or redisplay) a form that is already embedded into the Form Auto Test Container
        If Me._formDict.ContainsKey(key) Then
            Me._formDict.Item(key).Show()
            Me._formDict.Item(key).BringToFront()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns whether the key was registered. If closing disposes the form, FormHasDisposed can
    ''' remove the entry.
    ''' </summary>
    Public Function CloseForm(key As String) As Boolean
        'Close a form
        If Me._formDict.ContainsKey(key) Then
            Me._formDict.Item(key).Close()
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub CloseEmaxWindow()
        'Close the container form
        Me._autoTestContainer.Close()
    End Sub

    ''' <summary>
    ''' Dictionary.Remove on an absent key returns False without throwing. The removals therefore
    ''' stay harmless if Close already cleared the entry through the dispose handler.
    ''' </summary>
    Public Function RemoveForm(key As String) As Boolean
        'Remove a form from the Form Auto Test Container
        If Me._formDict.ContainsKey(key) Then
            Dim form As Form = Me._formDict.Item(key)
            form.Close()

            ' Remove the form from the workspace
            Me._autoTestContainer.RemoveFormFromWorkspace(form)

            ' Remove the form from the dictionaries
            Me._formDict.Remove(key)
            Me._formStateMemory.Remove(key)

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The workspace size is the size of the container's right panel.
    ''' </summary>
    Public Function GetWorkspaceWidth() As Integer
        Return Me._autoTestContainer.GetRightPanelWidth()
    End Function

    Public Function GetWorkspaceHeight() As Integer
        Return Me._autoTestContainer.GetRightPanelHeight()
    End Function

End Class

''' <summary>
''' Mutable record of one form's size, location, details flag and last window state. Callers that
''' change a fetched instance change the stored copy.
''' </summary>
Public Class PreviousWindowState

    Private _size As Size
    Private _location As Point
    Private _displayDetails As Boolean
    Private _lastWindowState As FormWindowState

    ''' <summary>
    ''' _lastWindowState keeps its default of zero, which is FormWindowState.Normal.
    ''' </summary>
    Public Sub New()
        Me._size = New Size(0, 0)
        Me._location = New Point(0, 0)
        Me._displayDetails = False
    End Sub

    Public Sub New(size As Size, location As Point, displayingDetails As Boolean, Optional windowState As FormWindowState = FormWindowState.Normal)
        Me._size = size
        Me._location = location
        Me._displayDetails = displayingDetails
        Me._lastWindowState = windowState
    End Sub

    Public Property Size As Size
        Get
            Return Me._size
        End Get
        Set(value As Size)
            Me._size = value
        End Set
    End Property

    Public Property Location As Point
        Get
            Return Me._location
        End Get
        Set(value As Point)
            Me._location = value
        End Set
    End Property

    Public Property DisplayDetails As Boolean
        Get
            Return Me._displayDetails
        End Get
        Set(value As Boolean)
            Me._displayDetails = value
        End Set
    End Property

    Public Property LastWindowState As FormWindowState
        Get
            Return Me._lastWindowState
        End Get
        Set(value As FormWindowState)
            Me._lastWindowState = value
        End Set
    End Property

End Class
