' Loads each configured component assembly, creates one instance of its named class and keeps it
' in the reference list, then connects the instances to each other and to the main form.
' Initialize must run its four steps in order. loadAssemblies fills the reference list,
' loadPdoComponentFirst prepares the "PDL" instance and stores it in _pdlRef, and loadReportRef
' prepares "Report". loadComponents then hands each other component the main form, _pdlRef and the
' Report instance. A status label is updated and repainted between loads so the form shows
' progress during a long start-up.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports belmemex.util

Namespace belmemex.ui


    Public Class ComponentInitialization

        Private _uiRef As MainForm
        ''' <summary>
        ''' Late-bound "PDL" instance kept from loadPdoComponentFirst; it stays Nothing if no
        ''' component has that name, and Nothing is then passed to every component.
        ''' </summary>
        Private _pdlRef As Object

        Public Sub New(ByRef uiRef As MainForm)
            _uiRef = uiRef
        End Sub

        Public Sub Initialize(ByRef componentArrayList As List(Of ComponentAttributes), ByRef componentRefArrayList As List(Of ComponentRefAttributes), ByRef textToUpdate As Windows.Forms.Label)
            ' An exception escaping any step skips the steps after it, so components loaded
            ' earlier may be left without their references.
            Try
                Call loadAssemblies(componentArrayList, componentRefArrayList, textToUpdate)
                Call loadPdoComponentFirst(componentRefArrayList)
                Call loadReportRef(componentRefArrayList)
                Call loadComponents(componentRefArrayList, textToUpdate)

            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try

        End Sub

        Private Sub loadAssemblies(ByRef componentArrayList As List(Of ComponentAttributes), ByRef componentRefArrayList As List(Of ComponentRefAttributes), ByRef textToUpdate As Windows.Forms.Label)
            For Each component As ComponentAttributes In componentArrayList
                '/////////////////////////////////LOAD VARIOUS ASSEMBLIES/////////////////////////////////////////////
                Dim sFileToValidate As New IO.FileInfo(component.ServiceLocation)
                ' The interface path is trimmed but the service path is not, so trailing spaces in
                ' the service entry make that file look missing.
                Dim iFileToValidate As New IO.FileInfo(component.InterfaceLocation.Trim)
                'Only load assemblies that exist
                If sFileToValidate.Exists = True And iFileToValidate.Exists = True Then
                    textToUpdate.Text = MultiLang.TranslateFormat("Loading {0}", component.ServiceLocation)
                    ' DoEvents lets the label repaint before the assembly load blocks the UI
                    ' thread.
                    Windows.Forms.Application.DoEvents()
                    ' The service location is passed both as the url and as the ServiceLocation
                    ' argument; LoadRemoteApp catches its own errors, so one bad entry does not
                    ' stop the loop.
                    Call LoadRemoteApp(componentRefArrayList, component.ServiceLocation, component.ClassName, component.ComponentName, component.ServiceLocation)
                End If
            Next
        End Sub

        Private Sub loadPdoComponentFirst(ByRef componentRefArrayList As List(Of ComponentRefAttributes))
            'load pdo component first
            For Each component As ComponentRefAttributes In componentRefArrayList
                If "PDL" = component.componentName Then
                    'only used for PDO Component, Pdo uses it's location to load some additional dlls
                    component.ref.setLocation = getParentFolderName(component.ServiceLocation)
                    ' Only the last optional argument is supplied, so the PDL initializer also
                    ' receives the component folder, as setLocation does on the line above.
                    component.ref.inititializePDO(, , , getParentFolderName(component.ServiceLocation))
                    component.ref.setMCEGoldRef(_uiRef)
                    _pdlRef = component.ref
                    ' Only the first "PDL" entry is prepared; any duplicate is later treated as an
                    ' ordinary component by loadComponents.
                    Exit For
                End If
            Next
        End Sub

        Private Sub loadReportRef(ByRef componentRefArrayList As List(Of ComponentRefAttributes))
            'load report component for use in code gen
            For Each component As ComponentRefAttributes In componentRefArrayList
                If "Report" = component.componentName Then
                    component.ref.setLocation = getParentFolderName(component.ServiceLocation)
                    component.ref.setUiRef(_uiRef)
                    Exit For
                End If
            Next
        End Sub

        Private Sub loadComponents(ByRef componentRefArrayList As List(Of ComponentRefAttributes), ByRef textToUpdate As Windows.Forms.Label)
            Try
                'set the uiRef and pdoRef within all loaded components
                Dim _reportComponent As Object = _uiRef.getComponentRef("Report")
                For Each component As ComponentRefAttributes In componentRefArrayList

                    ' Each component has its own handler, so a failure in one is logged with its
                    ' name and the rest are still wired.
                    Try

                        ' PDL is skipped because loadPdoComponentFirst has already set it up.
                        If "PDL" <> component.componentName Then
                            component.ref.setUiRef(_uiRef)
                            component.ref.setpdoRef(_pdlRef) 'store a reference to the pdo component within each component
                            If component.componentName <> "Report" Then component.ref.setReportRef = _reportComponent

                            textToUpdate.Text = MultiLang.TranslateFormat("Load component {0}", component.componentName)
                            Windows.Forms.Application.DoEvents()
                            component.ref.setLocation = getParentFolderName(component.ServiceLocation)
                        End If

                    Catch ex As Exception
                        Debug.Danger("Exception in: " & component.componentName)
                        Debug.DisplayError(ex, "")
                    End Try

                Next
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try

        End Sub

        Private Sub LoadRemoteApp(ByRef componentRefArrayList As List(Of ComponentRefAttributes), ByVal url As String, ByVal className As String, ByVal componentName As String, ByVal ServiceLocation As String)
            Dim tempRef As New ComponentRefAttributes
            Try

                Dim asm As System.Reflection.Assembly

                ' LoadFrom takes the assembly file path; url and ServiceLocation carry the same
                ' value from loadAssemblies. The registry's "\" separators are made this system's, so
                ' the component's folder (where its native libraries are found) is a real one.
                asm = System.Reflection.Assembly.LoadFrom(url.Replace("\"c, IO.Path.DirectorySeparatorChar))
                ' GetType returns Nothing for an unknown class name, and CreateInstance then
                ' throws; the class also needs a public parameterless constructor.
                Dim obj As Object = Activator.CreateInstance(asm.GetType(className))

                'Call the subroutine on the remote form
                tempRef.ref = CType(obj, Object)
                tempRef.ServiceLocation = ServiceLocation
                tempRef.componentName = componentName

                ' The entry is added only after the instance exists, so a failed load leaves no
                ' entry in the list.
                componentRefArrayList.Add(tempRef)
                Debug.Info("Loaded: " & tempRef.componentName)
            Catch ex As Exception
                Debug.Danger("Exception when loading: " & url)
                Debug.Danger("Exception when loading: " & className)
                Debug.Danger("Exception when loading: " & componentName)
                Debug.Danger("Exception when loading: " & ServiceLocation)
                Debug.DisplayError(ex, "")
                ' Every failure also shows a blocking message box, one per failed component.
                Windows.Forms.MessageBox.Show(MultiLang.TranslateFormat("Please check the reg.xml file, and ensure that it is configured correctly.{0}Cannot Load: {1}", Environment.NewLine, url), MultiLang.Translate("Unable to Load Remote Assembly"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' For "C:\app\comp\x.dll" this gives "C:\app\comp"; a root path has no parent, so
        ''' GetParent returns Nothing and ToString throws.
        ''' </summary>
        Private Function getParentFolderName(path As String) As String
            Return IO.Directory.GetParent(path).ToString
        End Function

    End Class
End Namespace
