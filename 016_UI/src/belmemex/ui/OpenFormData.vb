' Tracks the main window's open forms and how they are shown. In simplified mode the forms sit on
' a stack: only the top one is visible, and the simplified menu controller's back button and
' per-form buttons follow pushes and pops. Otherwise they go into a hashtable. Every form is keyed
' by its GetHashCode value, and a FormClosing handler attached on add routes closing back through
' removeForm. FormModifier turns forms into borderless, docked MDI children while maximized mode
' is on, and OpenFormAttributes is the record stored for each form.
Imports belmemex.util

Namespace belmemex.ui
    Public Class OpenFormData
        ''' <summary>
        ''' Set only by GetInstance, which builds it with no MainForm; instances made with New are
        ''' not stored here.
        ''' </summary>
        Private Shared myInstance As OpenFormData
        ''' <summary>
        ''' Used only outside simplified mode, keyed by form hash code with OpenFormAttributes
        ''' values.
        ''' </summary>
        Dim formList As New Hashtable
        ''' <summary>
        ''' Backing value for selectedForm; the getter overrides it to -1 when the stack is empty.
        ''' </summary>
        Dim selectedFormVal As Integer

        Public Const componentName As String = "Util"

        Private _formModifier As FormModifier
        Private _ui As MainForm

        ''' <summary>
        ''' In simplified mode the top entry is the form on screen; entries below it are hidden.
        ''' </summary>
        Private _stack As Stack(Of OpenFormAttributes)

        Public Sub New(ByRef uiRef As MainForm)
            _ui = uiRef
            _formModifier = New FormModifier(_ui)
            _stack = New Stack(Of OpenFormAttributes)
        End Sub

        Public Shared Function GetInstance() As OpenFormData
            If myInstance Is Nothing Then
                myInstance = New OpenFormData(Nothing)
            End If
            Return myInstance
        End Function

        ''' <summary>
        ''' Enumerates formList only, so forms opened in simplified mode never appear here.
        ''' </summary>
        Public ReadOnly Property FormEnumerator() As IEnumerator
            Get
                Dim e As IEnumerator

                e = formList.Values.GetEnumerator
                Return e
            End Get
        End Property
        ''' <summary>
        ''' Keys the form by its GetHashCode and names it by its Text; both are late-bound because
        ''' the parameter is Object.
        ''' </summary>
        Sub addform(ByRef form As Object)

            addform(form.GetHashCode(), form.text, form)

        End Sub

        ''' <summary>
        ''' The mode at the time of adding decides stack or list. Errors are shown to the user and
        ''' logged, never rethrown.
        ''' </summary>
        Sub addform(ByVal hashCode As Integer, ByVal name As String, ByRef ref As Object)
            Try
                Dim assocs As New OpenFormAttributes
                assocs.hashCode = hashCode
                assocs.name = name
                assocs.ref = ref

                If _ui.RunningInSimplified() Then
                    AddFormToStack(assocs)
                Else
                    AddFormToList(assocs)
                End If

            Catch e As Exception
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to open that screen."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Debug.DisplayError(e, String.Format("Name: {0}", name))
            End Try
        End Sub

        ''' <summary>
        ''' A form already on the stack is only brought to front: no second push and no second
        ''' handler. For a new form, every stacked form is hidden first. The menu state is then
        ''' saved while GetTopFormsHashCode still returns the previous top, which internalAdd skips.
        ''' Rules are applied and the form is pushed, and the back button appears once two or more
        ''' forms are stacked.
        ''' </summary>
        Private Sub AddFormToStack(ByRef openFormAttr As OpenFormAttributes, Optional internalAdd As Boolean = False)
            If Not FormIsInStack(openFormAttr.hashCode) Then
                ' Uses the removeForm overload with the FormClosing signature, which forwards the
                ' sender's hash code.
                AddHandler CType(openFormAttr.ref, Form).FormClosing, AddressOf removeForm
                HideAllForms()
                Dim sMenuController As SimplifiedMenuController = _ui.SimplifiedMenuController

                If Not internalAdd Then
                    sMenuController.SaveCurrentEnabledState(GetTopFormsHashCode)
                End If

                _formModifier.ApplyRulesToForm(openFormAttr.ref)

                _stack.Push(openFormAttr)

                If _stack.Count > 1 Then
                    sMenuController.DisplayBackButton()
                Else
                    sMenuController.HideBackButton()
                End If
                sMenuController.ShowFormOwnedButtons(openFormAttr.hashCode)
                'Now remove the reference that is no longer needed
                sMenuController = Nothing
            End If

            openFormAttr.ref.bringtofront()
        End Sub

        ''' <summary>
        ''' Re-pushes a surviving form while the stack is rebuilt. No handler, hiding or rules are
        ''' added, since the first add already did that.
        ''' </summary>
        Private Sub AddFormToStackAfterClose(ByRef openFormAttr As OpenFormAttributes)
            If Not FormIsInStack(openFormAttr.hashCode) Then
                _stack.Push(openFormAttr)
            End If
        End Sub

        ''' <summary>
        ''' A hash code already in formList is ignored, so the handler is attached once per key.
        ''' </summary>
        Private Sub AddFormToList(ByRef openFormAttr As OpenFormAttributes, Optional addCloseMenu As Boolean = False)
            If Not formList.Contains(openFormAttr.hashCode) Then
                AddHandler CType(openFormAttr.ref, Form).FormClosing, AddressOf removeForm
                formList.Add(openFormAttr.hashCode, openFormAttr)
                _formModifier.ApplyRulesToForm(openFormAttr.ref)
            End If
        End Sub

        ''' <summary>
        ''' Linear scan from top to bottom, comparing hash codes only.
        ''' </summary>
        Private Function FormIsInStack(ByVal hashCode As Integer) As Boolean
            Dim attrs As IEnumerator(Of OpenFormAttributes) = _stack.GetEnumerator()
            While attrs.MoveNext()
                If attrs.Current.hashCode = hashCode Then
                    Return True
                End If
            End While
            Return False
        End Function

        ''' <summary>
        ''' Any exception is logged and stops the loop, so forms below the failing entry stay
        ''' visible.
        ''' </summary>
        Private Sub HideAllForms()
            Try

                Dim attrs As IEnumerator(Of OpenFormAttributes) = _stack.GetEnumerator()
                While attrs.MoveNext()
                    Dim currentForm As Form = attrs.Current.ref
                    currentForm.Visible = False
                    currentForm.Hide()
                End While
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub

        ''' <summary>
        ''' Applies FormModifier rules to stacked forms only; formList entries are not touched.
        ''' </summary>
        Private Sub ApplyRulesToAllWindows()
            Dim attrs As IEnumerator = _stack.GetEnumerator()
            While attrs.MoveNext()
                If TypeOf (attrs.Current) Is OpenFormAttributes Then
                    Dim varToChange As OpenFormAttributes = CType(attrs.Current, OpenFormAttributes)
                    _formModifier.ApplyRulesToForm(varToChange.ref)
                End If
            End While
        End Sub

        Private Sub RemoveRulesFromAllWindows()
            Dim attrs As IEnumerator = _stack.GetEnumerator()
            While attrs.MoveNext()
                If TypeOf (attrs.Current) Is OpenFormAttributes Then
                    Dim varToChange As OpenFormAttributes = CType(attrs.Current, OpenFormAttributes)
                    _formModifier.RemoveRulesFromForm(varToChange.ref)
                End If
            End While
        End Sub

        ''' <summary>
        ''' Keys by sender.GetHashCode(), the same key addform used, so the closing form finds its
        ''' own entry.
        ''' </summary>
        Sub removeForm(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
            removeForm(sender.GetHashCode())
        End Sub

        ''' <summary>
        ''' Works on the top of the stack only, whatever form is focused.
        ''' </summary>
        Sub CloseTheTopForm()
            Try
                Dim topAttr As OpenFormAttributes = _stack.Peek()
                ' A BelmemexForm is closed normally, and its FormClosing runs removeForm. Other
                ' forms are removed directly. An empty stack makes Peek throw, which is caught.
                If TypeOf topAttr.ref Is BelmemexForm Then
                    topAttr.ref.close()
                Else
                    CloseFormForGood(topAttr.ref.GetHashCode())
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Closing the top form threw an error")
            End Try
        End Sub
        ''' <summary>
        ''' Returns 0 when the stack is empty.
        ''' </summary>
        Function GetTopFormsHashCode() As Integer
            If _stack.Count > 0 Then
                Return _stack.Peek().hashCode
            End If
            Return 0
        End Function
        ''' <summary>
        ''' Does nothing outside simplified mode.
        ''' </summary>
        Sub CloseFormForGood(ByVal hashCode As Integer)
            If _ui.RunningInSimplified Then
                CloseFormForGoodSimplified(hashCode)
            End If

        End Sub

        ''' <summary>
        ''' Pops everything, closing and disposing matches and parking the rest on tmpStack in
        ''' reverse. Popping tmpStack restores the original order, and the last form popped, the
        ''' surviving top, is shown. Example: bottom-to-top A,B,C and closing B leaves tmpStack C
        ''' then A, and rebuilding gives A,C with C shown.
        ''' </summary>
        Private Sub CloseFormForGoodSimplified(ByVal hashCode As Integer)
            Try
                Dim tmpStack As New Stack(Of OpenFormAttributes)
                Dim formAttr As OpenFormAttributes

                While (_stack.Count > 0)
                    formAttr = _stack.Pop()
                    If formAttr.hashCode = hashCode Then
                        ' When this form's removeForm handler is attached, Close re-enters
                        ' removeForm while _stack holds only the forms below it. That call sees a
                        ' different hash on top and stops after bringing it to front.
                        formAttr.ref.close()
                        formAttr.ref.dispose()
                    Else
                        tmpStack.Push(formAttr)
                    End If
                End While

                While (tmpStack.Count > 0)
                    formAttr = tmpStack.Pop()
                    AddFormToStackAfterClose(formAttr)

                    If tmpStack.Count = 0 Then
                        formAttr.ref.show()
                        formAttr.ref.bringtofront()
                    End If
                End While

                ' Restores the main window's control box once a form has been removed.
                _ui.ControlBox = True
                'Now I need to close the closing form's stuff
                _ui.SimplifiedMenuController.PerformPanelCleanup(hashCode)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub

        ''' <summary>
        ''' Counts stacked forms only; it stays 0 outside simplified mode.
        ''' </summary>
        ReadOnly Property CurrentFormCount() As Integer
            Get
                Return _stack.Count
            End Get
        End Property

        ''' <summary>
        ''' Outside simplified mode an unknown hash code is ignored.
        ''' </summary>
        Sub removeForm(ByVal hashCode As Integer)
            If _ui.RunningInSimplified Then
                RemoveFormSimplified(hashCode)
            Else
                If formList.ContainsKey(hashCode) Then
                    formList.Remove(hashCode)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Checks only the top entry and drops Nothing entries on the way. A matching top is popped
        ''' before CloseFormForGood runs, so that call closes nothing more; it re-shows the new top
        ''' and cleans up panels. A non-matching top is made topmost and the loop ends, so a match
        ''' deeper in the stack is left in place.
        ''' </summary>
        Private Sub RemoveFormSimplified(ByVal hashCode As Integer)
            Try
                While (_stack.Count > 0)
                    If _stack.Peek() Is Nothing Then
                        _stack.Pop()
                    Else
                        If _stack.Peek().hashCode = hashCode Then
                            CloseFormForGood(_stack.Pop().hashCode)
                        Else
                            _stack.Peek().ref.bringtofront()
                            _stack.Peek().ref.topmost = True
                            Exit While
                        End If
                    End If
                End While
            Catch ex As Exception
                Debug.DisplayError(ex, "Attempting to pop from the stack")
            End Try
        End Sub

        ''' <summary>
        ''' Reads -1 whenever the stack is empty, so outside simplified mode it reads -1 unless
        ''' simplified-mode forms are still stacked.
        ''' </summary>
        Property selectedForm() As Integer
            Set(ByVal Value As Integer)
                selectedFormVal = Value
            End Set
            Get

                If _stack.Count < 1 Then
                    selectedFormVal = -1
                End If

                Return selectedFormVal
            End Get
        End Property

        ''' <summary>
        ''' The flag is stored on FormModifier before the loop, because ApplyRulesToForm does
        ''' nothing while it is False. Only stacked forms are updated.
        ''' </summary>
        Public Property MaximizedWindowsMode() As Boolean
            Get
                Return _formModifier.MaximizedWindowsMode
            End Get
            Set(ByVal Value As Boolean)
                _formModifier.MaximizedWindowsMode = Value
                If Value = True Then
                    ApplyRulesToAllWindows()
                Else
                    RemoveRulesFromAllWindows()
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Plain record of one open form, keyed elsewhere by hashCode.
    ''' </summary>
    Public Class OpenFormAttributes

        Private nameVal As String
        Private refVal As Object
        Private hashCodeVal As Integer

        Public Property hashCode() As Integer
            Set(ByVal Value As Integer)
                hashCodeVal = Value
            End Set
            Get
                Return hashCodeVal
            End Get
        End Property

        Public Property ref() As Object
            Set(ByVal Value As Object)
                refVal = Value
            End Set
            Get
                Return refVal
            End Get
        End Property

        Public Property name() As String
            Set(ByVal Value As String)
                nameVal = Value
            End Set
            Get
                Return nameVal
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Turns forms into maximized MDI children while the flag is on and reverses most of those
    ''' settings on request.
    ''' </summary>
    Public Class FormModifier
        Private _maximizedWindows As Boolean = False
        Private TRANSLATED_EXIT As String = MultiLang.Translate("Exit")
        Private TRANSLATED_CLOSE As String = MultiLang.Translate("Close")

        ''' <summary>
        ''' Maps each Exit menu item's hash code to the form that owns it, so Exit_Click can close
        ''' that form.
        ''' </summary>
        Private _formHash As New Dictionary(Of Integer, Form)

        Private _mdiParent As Form
        Public Sub New(ByRef mdiParent As Form)
            _mdiParent = mdiParent
        End Sub

        ''' <summary>
        ''' Each call registers a new item; Dictionary.Add throws if a hash code is already present.
        ''' </summary>
        Private Function TrackAndGetExitButton(ByRef ownerForm As Form) As ToolStripMenuItem
            Dim retItem As New ToolStripMenuItem("E&xit", Nothing, AddressOf Exit_Click, Keys.None)
            _formHash.Add(retItem.GetHashCode(), ownerForm)
            Return retItem
        End Function

        Private Sub Exit_Click(sender As Object, e As EventArgs)
            Dim menuItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            Dim key As Integer = menuItem.GetHashCode()
            If _formHash.ContainsKey(key) Then
                Dim targetForm As Form = _formHash(key)
                targetForm.Close()
            End If
        End Sub

        Public Sub RemoveExitMenu(ByRef form As Form)
        End Sub
        ''' <summary>
        ''' Does nothing for non-Form objects or while the flag is False. A MaximumSize of (0,0)
        ''' removes the size limit. The menu strip and the parent's late-bound toolbar are hidden
        ''' and then shown again, and the parent must expose hidetoolbar and showtoolbar. With no
        ''' MDI parent, the form is reset to the Normal window state.
        ''' </summary>
        Public Sub ApplyRulesToForm(ByRef formRef As Object)
            If TypeOf formRef Is Form Then
                Dim newForm As Form = CType(formRef, Form)

                If _maximizedWindows = True Then
                    newForm.MdiParent = _mdiParent
                    newForm.MaximumSize = New Size(0, 0)
                    If Not newForm.Parent Is Nothing Then
                        newForm.Size = newForm.Parent.Size
                    End If
                    newForm.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                    newForm.ControlBox = False
                    newForm.ShowIcon = True
                    newForm.MinimizeBox = False
                    newForm.MaximizeBox = False
                    newForm.Dock = DockStyle.Fill


                    If Not newForm.MdiParent Is Nothing Then
                        If Not newForm.MainMenuStrip Is Nothing Then
                            newForm.MainMenuStrip.Hide()
                        End If
                        CObj(newForm.MdiParent).hidetoolbar()
                        If Not newForm.MainMenuStrip Is Nothing Then
                            newForm.MainMenuStrip.Show()
                        End If
                        CObj(newForm.MdiParent).showtoolbar()
                    Else
                        newForm.WindowState = FormWindowState.Normal
                    End If
                End If
            End If

        End Sub


        ''' <summary>
        ''' Gives the form back its window buttons and a sizable tool-window border and lets it
        ''' grow. MdiParent is left as ApplyRulesToForm set it.
        ''' </summary>
        Public Sub RemoveRulesFromForm(ByRef formRef As Object)
            If TypeOf formRef Is Form Then
                Dim newForm As Form = CType(formRef, Form)
                newForm.ControlBox = True
                newForm.ShowIcon = True
                newForm.MinimizeBox = True
                newForm.MaximizeBox = True
                newForm.Dock = DockStyle.None
                newForm.AutoSize = True
                newForm.AutoSizeMode = AutoSizeMode.GrowOnly
                newForm.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
            End If
        End Sub

        Property MaximizedWindowsMode() As Boolean
            Get
                Return _maximizedWindows
            End Get
            Set(ByVal value As Boolean)
                _maximizedWindows = value
            End Set
        End Property
    End Class
End Namespace
