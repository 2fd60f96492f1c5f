''' <summary>
''' Adapts SQL text to the server type kept in the application's registry settings. ConvSQL first
''' lets InserisciSelect turn a bare source name into a full query, then returns at once for ACCESS;
''' for other servers it swaps # delimiters for single quotes, turns -1 into 1, and strips " * "
''' from executed statements.
''' </summary>
Public Module BasConvSQL

    Public Function ConvSQL(StringaSQL As String, Execute As Boolean, Optional EscludiSegnoMeno As Boolean = False) As String

        Dim Pos As Integer
        Dim TipoServer As String

        ' Without a stored setting the server counts as ACCESS, so the text only gets the SELECT
        ' prefix.
        TipoServer = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")

        If Not Execute Then StringaSQL = InserisciSelect(StringaSQL)
        Select Case TipoServer
            Case "ACCESS"
                Return StringaSQL
            Case Else
        End Select
        StringaSQL = Replace(StringaSQL, "#", "'")
        ' Every "-1" substring is replaced, so "Attivo = -1" becomes "Attivo = 1".
        If EscludiSegnoMeno = False Then StringaSQL = Replace(StringaSQL, "-1", "1")
        If Execute Then
            ' For example, "DELETE * FROM T" becomes "DELETE FROM T".
            StringaSQL = Replace(StringaSQL, " * ", " ")
        End If
        ConvSQL = StringaSQL

    End Function

    Private Function InserisciSelect(StringaSQL) As String
        Dim Pos As Integer
        Dim vera As Boolean

        vera = True
        Pos = InStr(1, UCase(StringaSQL), "FROM")
        ' With neither FROM nor WHERE, any comparison, LIKE or EXEC marks the text as not a bare
        ' source name.
        If Pos = 0 Then
            Pos = InStr(1, UCase(StringaSQL), "WHERE")
            If Pos = 0 Then
                Pos = InStr(1, StringaSQL, ">")
                If Pos > 0 Then vera = False
                Pos = InStr(1, StringaSQL, "<")
                If Pos > 0 Then vera = False
                Pos = InStr(1, StringaSQL, "=")
                If Pos > 0 Then vera = False
                Pos = InStr(1, UCase(StringaSQL), "LIKE")
                If Pos > 0 Then vera = False
                Pos = InStr(1, UCase(StringaSQL), "EXEC")
                If Pos > 0 Then vera = False
            End If
        End If

        If vera Then
            ' Text of five characters or fewer is too short to start with SELECT, so it is always
            ' prefixed, for example "Art" becomes "SELECT * FROM Art".
            If Len(StringaSQL) > 5 Then
                If UCase(Trim(Mid(Trim(StringaSQL), 1, 6))) <> "SELECT" Then
                    StringaSQL = "SELECT * FROM " & StringaSQL
                End If
            Else
                StringaSQL = "SELECT * FROM " & StringaSQL
            End If
        End If

        InserisciSelect = StringaSQL

    End Function

End Module
