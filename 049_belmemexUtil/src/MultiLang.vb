Imports System.Globalization
Imports System.Reflection

Namespace belmemex.util

    ''' <summary>
    ''' Translation of the program's texts. The language file (Languages.xml in the folder given
    ''' to LoadLanguageFile, or beside a component's assembly) is a DataSet with table
    ''' "language" (culture, name) and table "translation" (culture, source, text). A text with no
    ''' translation for the selected culture, or any text while no language is loaded, comes back
    ''' as it is.
    ''' </summary>
    Public Class MultiLang

        Public Const LANGUAGE_FILE_NAME As String = "Languages.xml"
        Private Shared ReadOnly _defaultCulture As New CultureInfo("en-US")

        Private Shared _available As New Dictionary(Of CultureInfo, String)
        Private Shared _selected As CultureInfo = _defaultCulture
        Private Shared _translations As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
        Private Shared _assemblyTranslations As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly _lock As New Object

        ''' <summary>The cultures a language file offers, with their display names. en-US is always there.</summary>
        Public Shared ReadOnly Property AvailableCultures As Dictionary(Of CultureInfo, String)
            Get
                If Not _available.ContainsKey(_defaultCulture) Then _available.Add(_defaultCulture, _defaultCulture.DisplayName)
                Return _available
            End Get
        End Property

        Public Shared ReadOnly Property SelectedCulture As CultureInfo
            Get
                Return _selected
            End Get
        End Property

        ''' <summary>Reads the language file in folder_path; returns False when there is none or it cannot be read.</summary>
        Public Shared Function LoadLanguageFile(ByVal folder_path As String) As Boolean
            Dim available As New Dictionary(Of CultureInfo, String)
            Dim translations = ReadLanguageFile(folder_path, available)
            If translations Is Nothing Then Return False
            SyncLock _lock
                _available = available
                _translations = translations
            End SyncLock
            Return True
        End Function

        Private Shared Function ReadLanguageFile(ByVal folder_path As String, ByVal available As Dictionary(Of CultureInfo, String)) As Dictionary(Of String, Dictionary(Of String, String))
            If String.IsNullOrEmpty(folder_path) Then Return Nothing
            Dim file_path = Path.Combine(folder_path, LANGUAGE_FILE_NAME)
            If Not File.Exists(file_path) Then Return Nothing
            Dim ds As New DataSet
            ds.ReadXml(file_path)
            Dim translations As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
            If ds.Tables.Contains("language") Then
                For Each row As DataRow In ds.Tables("language").Rows
                    Dim culture As New CultureInfo(row("culture").ToString)
                    If Not available.ContainsKey(culture) Then available.Add(culture, row("name").ToString)
                Next
            End If
            If ds.Tables.Contains("translation") Then
                For Each row As DataRow In ds.Tables("translation").Rows
                    Dim culture_name = row("culture").ToString
                    If Not translations.ContainsKey(culture_name) Then translations.Add(culture_name, New Dictionary(Of String, String))
                    translations(culture_name)(row("source").ToString) = row("text").ToString
                Next
            End If
            Return translations
        End Function

        ''' <summary>Makes culture the language of the texts and the culture (numbers, as SetThreadsCulture gives new threads) of the user interface thread.</summary>
        Public Shared Function initApplicationLanguage(ByVal culture As CultureInfo) As CultureInfo
            If culture Is Nothing Then culture = _defaultCulture
            _selected = culture
            Try
                Threading.Thread.CurrentThread.CurrentCulture = culture
                Threading.Thread.CurrentThread.CurrentUICulture = culture
            Catch ex As Exception
                Debug.DisplayError(ex, "initApplicationLanguage")
            End Try
            Return _selected
        End Function

        Private Shared Function Lookup(ByVal table As Dictionary(Of String, Dictionary(Of String, String)), ByVal text As String, ByRef translated As String) As Boolean
            If table Is Nothing OrElse text Is Nothing Then Return False
            Dim texts As Dictionary(Of String, String) = Nothing
            If table.TryGetValue(_selected.Name, texts) AndAlso texts.TryGetValue(text, translated) Then Return True
            Return False
        End Function

        ''' <summary>The text in the selected language, or the text itself.</summary>
        Public Shared Function Translate(ByVal text As String) As String
            Dim translated As String = Nothing
            If Lookup(_translations, text, translated) Then Return translated
            Return text
        End Function

        ''' <summary>Translates the format, then fills in the arguments.</summary>
        Public Shared Function TranslateFormat(ByVal format As String, ByVal ParamArray args() As Object) As String
            Dim translated = Translate(format)
            If args Is Nothing OrElse args.Length = 0 Then Return translated
            Return String.Format(translated, args)
        End Function

        ''' <summary>
        ''' Translates with the language file beside the given component assembly (or the folder
        ''' given), then with the main one.
        ''' </summary>
        Public Shared Function TranslateFromAssembly(ByVal text As String, ByVal component As Object) As String
            Dim folder As String = ""
            Try
                If TypeOf component Is Assembly Then
                    folder = Path.GetDirectoryName(DirectCast(component, Assembly).Location)
                ElseIf TypeOf component Is String Then
                    folder = CStr(component)
                    If File.Exists(folder) Then folder = Path.GetDirectoryName(folder)
                End If
            Catch ex As Exception
                folder = ""
            End Try
            If folder <> "" Then
                Dim table As Dictionary(Of String, Dictionary(Of String, String)) = Nothing
                SyncLock _lock
                    If Not _assemblyTranslations.TryGetValue(folder, table) Then
                        Try
                            table = ReadLanguageFile(folder, New Dictionary(Of CultureInfo, String))
                        Catch ex As Exception
                            table = Nothing
                        End Try
                        _assemblyTranslations(folder) = table
                    End If
                End SyncLock
                Dim translated As String = Nothing
                If Lookup(table, text, translated) Then Return translated
            End If
            Return Translate(text)
        End Function

        ''' <summary>
        ''' Translates the text cells of every table (or only of the columns named in column_names)
        ''' in place, and returns ds. Nothing changes while no translation is loaded for the selected language.
        ''' </summary>
        Public Shared Function TranslateDataset(ByRef ds As DataSet, Optional ByVal column_names As Object = Nothing) As DataSet
            If ds Is Nothing Then Return ds
            Dim texts As Dictionary(Of String, String) = Nothing
            If Not _translations.TryGetValue(_selected.Name, texts) OrElse texts.Count = 0 Then Return ds
            Dim names As New List(Of String)
            Dim per_table As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
            If TypeOf column_names Is IEnumerable(Of TranslateDatasetOptOut) Then
                For Each item As TranslateDatasetOptOut In DirectCast(column_names, IEnumerable(Of TranslateDatasetOptOut))
                    per_table(item.tableName) = item.columns
                Next
                column_names = Nothing
            End If
            If column_names IsNot Nothing Then
                If TypeOf column_names Is String Then
                    names.Add(CStr(column_names))
                Else
                    For Each name In DirectCast(column_names, IEnumerable)
                        names.Add(name.ToString)
                    Next
                End If
            End If
            For Each table As DataTable In ds.Tables
                If per_table.Count > 0 Then
                    If Not per_table.ContainsKey(table.TableName) Then Continue For
                    names = per_table(table.TableName)
                End If
                For Each column As DataColumn In table.Columns
                    If column.DataType IsNot GetType(String) OrElse column.ReadOnly Then Continue For
                    If names.Count > 0 AndAlso Not names.Contains(column.ColumnName, StringComparer.OrdinalIgnoreCase) Then Continue For
                    For Each row As DataRow In table.Rows
                        If row.RowState = DataRowState.Deleted OrElse row.IsNull(column) Then Continue For
                        Dim translated As String = Nothing
                        If texts.TryGetValue(CStr(row(column)), translated) Then row(column) = translated
                    Next
                Next
            Next
            Return ds
        End Function

        ''' <summary>A number as invariant-culture text ("1.5"), the form the data sets store numbers in.</summary>
        Public Shared Function ParseNumberToString(ByVal value As Object) As String
            Return ParseNumberToInvariantCulture(value).ToString(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A number typed by the user (current culture or invariant) as a Double.</summary>
        Public Shared Function TVal(ByVal value As Object) As Double
            Return ParseNumberToInvariantCulture(value)
        End Function

        ''' <summary>
        ''' Compares two numbers given as text (either culture) rounded to decimals places: 0 when equal,
        ''' -1 when the first is smaller, 1 when larger.
        ''' </summary>
        Public Shared Function CompareNumberString(ByVal first As Object, ByVal second As Object, ByVal decimals As Integer) As Integer
            Dim a = Math.Round(ParseNumberToInvariantCulture(first), decimals)
            Dim b = Math.Round(ParseNumberToInvariantCulture(second), decimals)
            Return a.CompareTo(b)
        End Function

        ''' <summary>
        ''' Translates the texts of a spread (FarPoint FpSpread, reached late-bound): each sheet's column and
        ''' row header labels and its text cells.
        ''' </summary>
        Public Shared Sub TranslateSpreadSheet(ByVal spread As Object)
            If spread Is Nothing OrElse spread.GetType().GetProperty("Sheets") Is Nothing Then Exit Sub
            For Each sheet As Object In spread.Sheets
                For c As Integer = 0 To sheet.ColumnCount - 1
                    For r As Integer = 0 To sheet.ColumnHeader.RowCount - 1
                        Dim cell = sheet.ColumnHeader.Cells(r, c)
                        If Not String.IsNullOrEmpty(cell.Text) Then cell.Text = Translate(cell.Text)
                    Next
                Next
                For r As Integer = 0 To sheet.RowCount - 1
                    For c As Integer = 0 To sheet.RowHeader.ColumnCount - 1
                        Dim cell = sheet.RowHeader.Cells(r, c)
                        If Not String.IsNullOrEmpty(cell.Text) Then cell.Text = Translate(cell.Text)
                    Next
                    For c As Integer = 0 To sheet.ColumnCount - 1
                        Dim value As Object = sheet.Cells(r, c).Value
                        If TypeOf value Is String AndAlso value <> "" Then sheet.Cells(r, c).Value = Translate(value)
                    Next
                Next
            Next
        End Sub

        ''' <summary>The culture choices of the program (MultiLang.CultureSelections.SelectedCulture).</summary>
        Public Shared ReadOnly Property CultureSelections As CultureSelection
            Get
                Return New CultureSelection()
            End Get
        End Property

        Public Class CultureSelection
            Public Function SelectedCulture() As CultureInfo
                Return MultiLang.SelectedCulture
            End Function
        End Class

        ''' <summary>
        ''' A number written in the selected culture, else invariantly, as a Double ("1,770" is 1770 in en-US, "1,5" 1.5 in de-DE).
        ''' Empty or unreadable values give 0.
        ''' </summary>
        Public Shared Function ParseNumberToInvariantCulture(ByVal value As Object) As Double
            If value Is Nothing OrElse value Is DBNull.Value Then Return 0
            If TypeOf value Is Double OrElse TypeOf value Is Single OrElse TypeOf value Is Integer OrElse TypeOf value Is Decimal OrElse TypeOf value Is Long OrElse TypeOf value Is Short OrElse TypeOf value Is Byte Then
                Return Convert.ToDouble(value, CultureInfo.InvariantCulture)
            End If
            Dim text = value.ToString.Trim
            If text = "" Then Return 0
            Dim result As Double
            If Double.TryParse(text, NumberStyles.Float Or NumberStyles.AllowThousands, SelectedCulture, result) Then Return result
            If Double.TryParse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, result) Then Return result
            If Double.TryParse(value.ToString, NumberStyles.Any, CultureInfo.CurrentCulture, result) Then Return result
            Return 0
        End Function


            ''' <summary>Gives a new thread the program's selected language (culture and UI culture).</summary>
        Public Shared Sub SetThreadsCulture(ByVal thread As System.Threading.Thread)
            If thread Is Nothing Then Exit Sub
            thread.CurrentCulture = SelectedCulture
            thread.CurrentUICulture = SelectedCulture
        End Sub

    End Class

End Namespace
