' Moves a forward-only XmlTextReader to a chosen suite element and then, inside that suite, to a
' chosen appmode element, so the caller can read on from that point. SetReaderToSuite must run
' first, because SetReaderToAppMode treats any suite start or end tag as the edge of the current
' suite and closes the reader there. Both element names and attribute values are compared
' case-insensitively. Errors are passed to Debug.DisplayError and swallowed, so the caller has to
' check the reader's state to tell a miss from a match.
Imports System.Xml
Module CompFileReaderShifter

    Public Sub SetReaderToSuite(ByRef xml_text_reader As XmlTextReader, ByVal suite_name As String)
        Try
            xml_text_reader.WhitespaceHandling = WhitespaceHandling.None
            ' On a match the reader is left on the suite's name attribute text. If no suite
            ' matches, Read runs to the end of the document and the reader ends at EOF.
            Do While xml_text_reader.Read()
                Select Case xml_text_reader.NodeType
                    Case XmlNodeType.Element
                        Dim suite As String = xml_text_reader.Name.ToLower
                        Select Case suite ' make decision based on local name
                            Case "suite"
                                xml_text_reader.MoveToAttribute("name")
                                ' ReadAttributeValue steps onto the attribute's text node so that
                                ' Value holds the attribute text being compared.
                                xml_text_reader.ReadAttributeValue()
                                If xml_text_reader.Value.ToLower = suite_name.ToLower Then
                                    Exit Sub
                                End If
                            Case Else
                        End Select
                    Case Else
                End Select
            Loop
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub SetReaderToAppMode(ByRef xml_text_reader As XmlTextReader, ByVal app_mode As String)
        Try
            xml_text_reader.WhitespaceHandling = WhitespaceHandling.None
            Do While xml_text_reader.Read()
                Select Case xml_text_reader.NodeType
                    Case XmlNodeType.Element
                        Dim element As String = xml_text_reader.Name.ToLower
                        Select Case element ' make decision based on local name
                            Case "appmode"
                                xml_text_reader.MoveToAttribute("mode")
                                xml_text_reader.ReadAttributeValue()
                                If xml_text_reader.Value.ToLower = app_mode.ToLower Then
                                    Exit Sub
                                End If
                            Case "suite"
                                ' A new suite starting before any match means the requested mode
                                ' is not in the current suite, so the reader is closed to stop
                                ' further reads.
                                xml_text_reader.Close()
                                Exit Sub
                            Case Else
                        End Select
                    Case XmlNodeType.EndElement
                        Dim element As String = xml_text_reader.Name.ToLower
                        Select Case element ' make decision based on local name
                            ' The closing tag of the current suite ends the search in the same way
                            ' as a new suite start.
                            Case "suite"
                                xml_text_reader.Close()
                                Exit Sub
                        End Select
                End Select
            Loop
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try
    End Sub
End Module
