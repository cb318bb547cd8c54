Imports belmemex.util

Namespace belmemex.ui
''' <summary>
''' Loads and validates the access to the MCEGold.dss file
''' </summary>
''' <remarks></remarks>
Public Module DSSFile
    ''' <summary>
    ''' Translated once, when the module is first used; it serves as the message box caption.
    ''' </summary>
    Private MCEGOLD As String = MultiLang.Translate("MCEGold")
    Public Function LoadDSSFile(ByRef msMemoryStream As System.IO.MemoryStream, ByVal dssFileLocation As String) As System.Data.DataSet

        Dim WinDir As String = Environment.SystemDirectory

        ' A file that cannot be decoded and a decoded stream that is not a valid dataset both show
        ' the same warning. End then stops the whole process, so no caller gets past a bad license
        ' file.
        If General.getEncodedXMLFile(System.IO.Path.Combine(dssFileLocation, "MCEGold.dss"), msMemoryStream) Then
            Dim ds As New System.Data.DataSet
            'First make sure that it is a valid dataset, not corrupt information
            Try
                ds.ReadXml(msMemoryStream)
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Invalid License Information"), MCEGOLD, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End
            End Try
            Return ds
        Else
            MessageBox.Show(MultiLang.Translate("Invalid License Information"), MCEGOLD, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End
            'we do not have a valid MCEGOLD.dss file, unable to proceed
            Return Nothing
        End If
    End Function
End Module
End Namespace
