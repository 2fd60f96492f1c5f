' Stand-in for the Jet text driver behind ADODB (Extended Properties=text): the CSV files of the
' connection's folder read as tables, "SELECT * FROM [file.csv]", with the columns and format that
' schema.ini gives for the file (ColNameHeader, Format=Delimited(x), CharacterSet, ColN=Name Type).
Namespace ADODB
    Friend Module TextDriver
        Friend Sub Load(folder As String, sql As String, columns As List(Of Recordset.Column), rows As List(Of Recordset.Row))
            ' Only the table after FROM is used: any column list, WHERE or ORDER BY is ignored and
            ' every row and column of the file is returned, whereas Jet evaluates the whole
            ' statement.
            Dim m As Match = Regex.Match(sql, "\bFROM\s+(\[[^\]]+\]|\S+)", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw Fail("Syntax error in FROM clause.")
            Dim name As String = Unbracket(m.Groups(1).Value)
            Dim file As String = Connection.ResolvePath(Path.Combine(folder, name))
            If Not IO.File.Exists(file) Then Throw Fail("The Microsoft Jet database engine could not find the object '" & name & "'.")
            Dim header As Boolean = True
            Dim delimiter As Char = ","c
            Dim encoding As Encoding = Encoding.Default
            Dim names As New List(Of String)
            Dim ini As String = Connection.ResolvePath(Path.Combine(folder, "schema.ini"))
            If IO.File.Exists(ini) Then
                Dim inSection As Boolean = False
                For Each line As String In IO.File.ReadAllLines(ini)
                    Dim l As String = line.Trim()
                    If l.StartsWith("[") Then
                        inSection = String.Equals(Unbracket(l), Path.GetFileName(file), StringComparison.OrdinalIgnoreCase)
                        Continue For
                    End If
                    If Not inSection OrElse Not l.Contains("=") Then Continue For
                    Dim key As String = l.Substring(0, l.IndexOf("="c)).Trim().ToUpperInvariant()
                    Dim value As String = l.Substring(l.IndexOf("="c) + 1).Trim()
                    If key = "COLNAMEHEADER" Then
                        header = value.Equals("True", StringComparison.OrdinalIgnoreCase)
                    ElseIf key = "FORMAT" Then
                        ' FixedLength and the other schema.ini keys, such as DateTimeFormat or
                        ' MaxScanRows, have no effect here.
                        Dim d As Match = Regex.Match(value, "Delimited\((.)\)", RegexOptions.IgnoreCase)
                        If d.Success Then delimiter = d.Groups(1).Value(0)
                        If value.Equals("TabDelimited", StringComparison.OrdinalIgnoreCase) Then delimiter = ControlChars.Tab
                    ElseIf key = "CHARACTERSET" Then
                        If value.Equals("ANSI", StringComparison.OrdinalIgnoreCase) Then encoding = Encoding.GetEncoding(1252)
                        If value = "65001" OrElse value.Equals("UTF-8", StringComparison.OrdinalIgnoreCase) Then encoding = Encoding.UTF8
                    ElseIf Regex.IsMatch(key, "^COL\d+$") Then
                        ' Only the name is taken from a ColN entry; its type is dropped and every
                        ' column below is text of width 255, whereas Jet applies the declared
                        ' type.
                        names.Add(Regex.Match(value, "^(""[^""]+""|\S+)").Value.Trim(""""c))
                    End If
                Next
            End If
            Dim records As List(Of List(Of String)) = Parse(IO.File.ReadAllText(file, encoding), delimiter)
            If header AndAlso records.Count > 0 Then
                If names.Count = 0 Then names.AddRange(records(0))
                records.RemoveAt(0)
            End If
            Dim width As Integer = If(names.Count > 0, names.Count, If(records.Count = 0, 0, records.Max(Function(r) r.Count)))
            For i As Integer = 0 To width - 1
                columns.Add(New Recordset.Column With {.Name = If(i < names.Count, names(i), "F" & (i + 1)), .DeclaredType = "TEXT", .Size = 255, .Kind = DataTypeEnum.adVarWChar})
            Next
            For Each rec As List(Of String) In records
                Dim row As New Recordset.Row With {.Values = New Object(width - 1) {}, .Changed = New Boolean(width - 1) {}, .RowIds = New Object() {}}
                For i As Integer = 0 To width - 1
                    row.Values(i) = If(i < rec.Count AndAlso rec(i) <> "", CObj(rec(i)), DBNull.Value)
                Next
                rows.Add(row)
            Next
        End Sub

        ' Delimited text: fields may be quoted ("a;b", "" for a quote); blank lines are skipped.
        Private Function Parse(text As String, delimiter As Char) As List(Of List(Of String))
            Dim result As New List(Of List(Of String))
            Dim record As New List(Of String)
            Dim field As New StringBuilder
            Dim quoted As Boolean = False
            Dim any As Boolean = False
            Dim i As Integer = 0
            Do While i < text.Length
                Dim ch As Char = text(i)
                If quoted Then
                    If ch = """"c Then
                        If i + 1 < text.Length AndAlso text(i + 1) = """"c Then
                            field.Append(""""c)
                            i += 1
                        Else
                            quoted = False
                        End If
                    Else
                        field.Append(ch)
                    End If
                ElseIf ch = """"c AndAlso field.Length = 0 Then
                    quoted = True
                    any = True
                ElseIf ch = delimiter Then
                    record.Add(field.ToString())
                    field.Clear()
                    any = True
                ElseIf ch = ControlChars.Cr OrElse ch = ControlChars.Lf Then
                    If ch = ControlChars.Cr AndAlso i + 1 < text.Length AndAlso text(i + 1) = ControlChars.Lf Then i += 1
                    If any OrElse field.Length > 0 Then
                        record.Add(field.ToString())
                        result.Add(record)
                    End If
                    record = New List(Of String)
                    field.Clear()
                    any = False
                Else
                    field.Append(ch)
                    any = True
                End If
                i += 1
            Loop
            If any OrElse field.Length > 0 Then
                record.Add(field.ToString())
                result.Add(record)
            End If
            Return result
        End Function
    End Module
End Namespace
