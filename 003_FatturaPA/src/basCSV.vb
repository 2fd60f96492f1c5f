' Exports electronic-invoice data from database tables to semicolon-separated CSV files and writes
' the invoices' attachments to disk. EsportaInFormatoCSVDocumenti picks an output folder, removes
' the fixed set of CSV names it produces, then opens one ADODB recordset per table for documents
' from NTESTATA IdPartenza upward and hands each one to CreaFileCSV. CreaFileCSV writes a numbered
' header and one cleaned line per row. When a ListView is given, it keeps only the documents
' listed there and fills the date, number and company-name columns from per-document lookups. Both
' methods share the progress form, the Base connection, CodAnaAzienda and the TsPlus flag, which
' replaces dialogs with the CartellaDownload folder.
Imports System.IO
Imports System.Xml.Serialization

Imports Microsoft.VisualBasic

Imports ADODB

Module basCSV

    ''' <summary>
    ''' Writes every remaining row of RS to a CSV file and advances the parent form's progress bar
    ''' once per row, including rows it skips. NomeFileP wins when non-empty; otherwise a save
    ''' dialog or a generated name supplies the path. RS must already be positioned on its first
    ''' row, because the loop reads from the current position and never rewinds. When ListaID is
    ''' given, RS must expose an ntestata column. The first column is expected to be named
    ''' DATAFATTURA and a later one NUMEROFATTURA, so the looked-up invoice date and number can take
    ''' their place.
    ''' </summary>
    Public Sub CreaFileCSV(ByVal RS As Recordset,
                           ByVal NomeFileP As String,
                           ByVal FormPadre As frmProgressoBarra,
                           ByVal NomeFileproposto As String,
                           ByVal Intestazione As Boolean,
                           ByVal CancellaFileEsistente As Boolean,
                           ByVal NomeTabellaRecordset As String,
                           ByVal ListaID As System.Windows.Forms.ListView)

        ' Final output path; stays empty when the user cancels the dialog, which makes the method
        ' return without writing anything.
        Dim strNomefileEst As String = ""

        Dim dlgA As New SaveFileDialog()

        Dim dlgRis As Integer

        Dim FileWriter As StreamWriter

        Dim Riga As String = ""
        Dim i As Integer
        Dim Valore As String

        Dim Key As System.Windows.Forms.ListViewItem = Nothing

        ' Per-row values looked up from T_DatiGenerali and T_CESSIONARIO. They are reset for each
        ' row, so a document with no matching record falls back to the recordset's own values
        ' instead of reusing the previous document's.
        Dim NumeroFattura As String = ""
        Dim DataFattura As String = ""

        Dim rsSogg As New ADODB.Recordset

        Dim CognomeSoggetto As String = ""
        Dim NomeSoggetto As String = ""

        ' Interactive sessions ask for a file name through a save dialog when none is passed.
        ' TsPlus sessions never show a dialog and write into CartellaDownload instead.
        If Not TsPlus Then

            If Len(NomeFileP) = 0 Then

                Dim DirectoryFoglioSpecifiche As String = ""
                If TsPlus Then
                    DirectoryFoglioSpecifiche = "\\tsclient\webfile"
                End If

                dlgA.DefaultExt = "csv"
                dlgA.Filter = "CSV(*.csv)|*.csv"

                dlgA.FileName = NomeFileproposto

                ' The dialog is owned by FormPadre, which may be Nothing; ShowDialog then falls
                ' back to the default owner.
                dlgRis = dlgA.ShowDialog(FormPadre)

                If dlgRis = Windows.Forms.DialogResult.Cancel Then
                    strNomefileEst = ""
                Else
                    strNomefileEst = dlgA.FileName
                End If

            Else
                strNomefileEst = NomeFileP
            End If

        Else
            If Len(NomeFileP) = 0 Then
                ' Generated name made by concatenating year, month, the yyyyMMdd date, second,
                ' minute and day. It is built only from the clock, so two calls within the same
                ' second produce the same name.
                strNomefileEst = CartellaDownload + "\" + CStr(Now.Year) + CStr(Now.Month) + Now.Date.ToString("yyyyMMdd") + CStr(Now.Second) + CStr(Now.Minute) + CStr(Now.Day) + ".csv"
            Else
                strNomefileEst = NomeFileP
            End If
        End If

        ' Empty path means the dialog was cancelled; returning here leaves RS untouched.
        If Len(strNomefileEst) = 0 Then
            Exit Sub
        End If

        ' An existing file is deleted only when CancellaFileEsistente is True. Otherwise it stays,
        ' and AppendText below adds the new header and rows after its old content.
        ' EsportaInFormatoCSVDocumenti passes False but has already deleted its files beforehand.
        If File.Exists(strNomefileEst) Then
            'Elimino il file se lì già

            Try

                If CancellaFileEsistente = True Then
                    Kill(strNomefileEst)
                End If

            Catch ex As Exception

                ' Reached when Kill fails, for example because the file is open elsewhere; the
                ' export of this recordset is abandoned before any file is opened.
                MsgBox("Impossibile sostituire il file. Verificare che non sia già aperto o in uso da un'altra procedura", MsgBoxStyle.Exclamation, "Controllo File in uso")
                Exit Sub

            End Try

        End If

        ' Remembers the last CSV path in NomeFileCSVMem, which lives outside this module.
        NomeFileCSVMem = strNomefileEst
        ' AppendText creates the file when it does not exist and appends when it does; the writer
        ' stays open until the end of the row loop.
        FileWriter = File.AppendText(strNomefileEst)

        ' Header cells are numbered from 1 and upper-cased. For fields DATAFATTURA and
        ' NumeroFattura the header is "1) DATAFATTURA;2) NUMEROFATTURA;", with a trailing
        ' semicolon just like the data lines.
        If Intestazione = True Then

            'Preparo la riga di testa
            Riga = ""
            For i = 0 To RS.Fields.Count - 1
                If Len(Riga) = 0 Then
                    Riga = CStr(i + 1) + ") " + UCase(RS.Fields(i).Name) + ";"
                Else
                    Riga = Riga + CStr(i + 1) + ") " + UCase(RS.Fields(i).Name) + ";"
                End If
            Next

            ' Double quotes are stripped from the header, mirroring the cleaning applied to each
            ' value below.
            Riga = Replace(Riga, Chr(34), "")

            'Scrivo riga di testa
            FileWriter.WriteLine(Riga)

            ' Flushing after each line keeps the file on disk current even if a later row throws.
            FileWriter.Flush()

        End If

        'ProgressBar
        Try
            ' Progress updates are wrapped in Try with an empty Catch, so a missing or closed
            ' form, or a value outside the bar's range, never stops the export.
            If FormPadre IsNot Nothing Then 'se arrivo dai ticket chiamo senza form
                FormPadre.Pbar.Value = FormPadre.Pbar.Minimum
                FormPadre.lblNomefile.Text = strNomefileEst
                FormPadre.lblNomefile.Refresh()

                ' RecordCount is usable here because callers open RS with a keyset cursor; the +1
                ' leaves headroom so the per-row increments stay within Maximum.
                FormPadre.Pbar.Maximum = RS.RecordCount + 1
            End If
        Catch ex As Exception

        End Try


        Do While RS.EOF = False

            DataFattura = ""
            NumeroFattura = ""

            CognomeSoggetto = ""
            NomeSoggetto = ""

            If Not (ListaID Is Nothing) Then
                ' A row is kept only if the list contains an item matching its ntestata value
                ' wrapped in § markers; rows whose document is not listed produce no line.
                Key = ListaID.FindItemWithText("§" & RS.Fields("ntestata").Value & "§")

                If Key Is Nothing Then
                    ' Skipping jumps past the lookups and the write but still reaches the progress
                    ' increment and MoveNext at continua, so the loop always advances.
                    GoTo continua
                End If

                'Leggo i dati generali del documento principale
                rsSogg = New ADODB.Recordset
                ' Two extra queries run per exported row: one on T_DatiGenerali for the document's
                ' date and number, one on T_CESSIONARIO for the buyer's first and last name. Both
                ' are scoped to the current company, with its single quotes doubled.
                rsSogg.Open("SELECT * FROM T_DatiGenerali WHERE NTESTATA=" & RS.Fields("ntestata").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                If rsSogg.EOF = False Then
                    ' Null database values leave the fields empty, which later makes the row use
                    ' its own column value. A date is turned into text by implicit conversion, so
                    ' its format follows the current culture.
                    If IsDBNull(rsSogg.Fields("DATA").Value) = False Then DataFattura = rsSogg.Fields("DATA").Value
                    If IsDBNull(rsSogg.Fields("NUMERO").Value) = False Then NumeroFattura = rsSogg.Fields("NUMERO").Value
                End If

                ' Each lookup recordset is closed and released before the next one opens, so only
                ' one extra cursor is open at a time.
                rsSogg.Close()
                rsSogg = Nothing

                rsSogg = New ADODB.Recordset
                rsSogg.Open("SELECT * FROM T_CESSIONARIO WHERE NTESTATA=" & RS.Fields("ntestata").Value & " AND CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                If rsSogg.EOF = False Then
                    If IsDBNull(rsSogg.Fields("NOME").Value) = False Then NomeSoggetto = rsSogg.Fields("NOME").Value
                    If IsDBNull(rsSogg.Fields("COGNOME").Value) = False Then CognomeSoggetto = rsSogg.Fields("COGNOME").Value
                End If

                rsSogg.Close()
                rsSogg = Nothing

            End If

            ' Each line is built by appending value plus ";" for every field, so the line always
            ' ends with a separator. Once the first field has been added, Riga is never empty
            ' again, even when that value is empty.
            Riga = ""
            For i = 0 To RS.Fields.Count - 1

                Valore = ""

                ' Null fields become empty cells rather than throwing on conversion.
                If IsDBNull(RS.Fields(i).Value) = False Then
                    Valore = RS.Fields(i).Value
                End If

                'Fatto casino dei vbCrLf
                Valore = Replace(Valore, vbLf, "")
                ' Carriage returns, line feeds, semicolons and double quotes are removed, so a
                ' value can never split a line or a column. For example, "Via Roma; 5" is written
                ' as "Via Roma 5".
                Valore = Replace(Valore, vbCr, "")
                'Faccio saltare i ";"
                Valore = Replace(Valore, ";", "")


                Valore = Replace(Valore, Chr(34), "")

                ' The first field (i = 0) goes through this branch, so the DATAFATTURA
                ' substitution only applies when that column comes first. The NUMEROFATTURA and
                ' RAGIONESOCIALE substitutions only apply to later columns.
                If Len(Riga) = 0 Then
                    Select Case RS.Fields(i).Name
                        Case "DATAFATTURA"
                            If Len(DataFattura) > 0 Then
                                Riga = DataFattura + ";"
                            Else
                                Riga = Valore + ";"
                            End If

                        Case Else
                            Riga = Valore + ";"

                    End Select
                Else
                    Select Case RS.Fields(i).Name
                        Case "NUMEROFATTURA"
                            If Len(NumeroFattura) > 0 Then
                                Riga = Riga + NumeroFattura + ";"
                            Else
                                Riga = Riga + Valore + ";"
                            End If

                        ' When a last name was found, "Cognome Nome" replaces the company name. If
                        ' only the first name exists, the original RAGIONESOCIALE value is kept.
                        Case "RAGIONESOCIALE"
                            'ritorno il Cognome nome se esistono entrambi
                            If Len(CognomeSoggetto) > 0 Then
                                Riga = Riga + CognomeSoggetto + " " + NomeSoggetto + ";"
                            Else
                                Riga = Riga + Valore + ";"
                            End If


                        Case Else

                            Riga = Riga + Valore + ";"

                    End Select

                End If
            Next

            ' Lines are written with WriteLine, so they end with the writer's default newline.
            FileWriter.WriteLine(Riga)
            FileWriter.Flush()

' Shared landing point for written and skipped rows; the label is local to this method.
continua:
            'ProgressBar
            Try
                If FormPadre IsNot Nothing Then
                    FormPadre.Pbar.Value = FormPadre.Pbar.Value + 1
                    FormPadre.Pbar.Refresh()
                End If
            Catch ex As Exception

            End Try

            RS.MoveNext()
        Loop

        ' Closing the writer releases the file, so the caller or a later call can open, delete or
        ' append to it.
        FileWriter.Close()

        Try
            If FormPadre IsNot Nothing Then
                ' Forces the bar to full at the end, whatever number of rows was counted or
                ' skipped.
                FormPadre.Pbar.Value = FormPadre.Pbar.Maximum
                FormPadre.Pbar.Refresh()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs the full CSV export for documents with NTESTATA &gt;= IdPartenza. The steps are: choose
    ''' or derive the folder, delete the 19 CSV names this method produces, export each table
    ''' through CreaFileCSV, then extract attachments from the XML files listed in ListaID. ListaID
    ''' must not be Nothing, because the attachment stage reads its Items directly. DataRicezione
    ''' adds a reception-date column to DatiGenerali.csv.
    ''' </summary>
    Public Sub EsportaInFormatoCSVDocumenti(ByVal IdPartenza As Long, ByVal ListaID As System.Windows.Forms.ListView, ByVal DataRicezione As Boolean)

        ' A single progress form is shared by every CreaFileCSV call and by the attachment loop;
        ' each call resets its bar and label.
        Dim FormBarra As New frmProgressoBarra

        Try

            Dim rs As New ADODB.Recordset
            Dim NomeFileCessionario As String = "Cessionario.csv"
            Dim NomeFileDatiGenerali As String = "DatiGenerali.csv"
            Dim NomeFileCassaPrevidenziale As String = "CassaPrevidenziale.csv"
            Dim NomeFileSconti As String = "Sconti.csv"
            Dim NomeFileDDT As String = "DDT.csv"
            Dim NomeFileLineaDDT As String = "LineaDDT.csv"

            Dim NomeFileOrdini As String = "Ordini.csv"
            Dim NomeFileContratti As String = "Contratti.csv"
            Dim NomeFileConvenzioni As String = "Convenzioni.csv"
            Dim NomeFileRicezioni As String = "Ricezioni.csv"
            Dim NomeFileFatturecollegate As String = "Fatturecollegate.csv"


            Dim NomeFileTrasporto As String = "Trasporto.csv"

            Dim NomeFileDatiRiepilogo As String = "DatiRiepilogo.csv"
            Dim NomeFileDatiPagamento As String = "DatiPagamento.csv"

            Dim NomeFileDatibeniServizi As String = "DatibeniServizi.csv"
            Dim NomeFileArticoliFornitore As String = "ArticoliFornitore.csv"
            Dim NomeFileScontiMaggiorazione As String = "ScontiMaggiorazione.csv"
            Dim NomeFileAltriDatiGestionali As String = "AltriDatiGestionali.csv"

            Dim NomeFileAllegati As String = "Allegati.csv"

            ' Attachment file name after cleaning, and the full path where its bytes are written.
            Dim nomefileAllegato As String
            Dim nomefileAllegatoDaAperire As String

            Dim Directory As String = ""

            Dim Tabella As String = ""
            Dim NomeFileCompleto As String = ""

            Dim dlgFolder As New FolderBrowserDialog
            ' Interactive sessions choose a folder and confirm deletion; cancelling either prompt
            ' exits before any file is touched and without the final message.
            If TsPlus = False Then

                dlgFolder.Description = "Cartella dove salvare i file csv"
                dlgFolder.ShowNewFolderButton = True

                If dlgFolder.ShowDialog() = DialogResult.Cancel Then
                    Exit Sub
                Else
                    ' The trailing backslash lets every file name below be joined with a plain
                    ' concatenation.
                    Directory = dlgFolder.SelectedPath + "\"
                End If

                If MsgBox("Attenzione, i file csv presenti nella cartella " + Directory + " verranno eliminati, vuoi continuare?", vbInformation + vbYesNo + vbDefaultButton2, "Controllo:") = vbNo Then

                    Exit Sub

                End If

            Else

                ' TsPlus sessions skip the prompts and always use CartellaDownload.
                Directory = CartellaDownload + "\"

            End If

            If Directory <> "" Then

                'provvedo all'eliminazione dei file se già esistenti

                Try
                    ' Only the fixed names declared above are removed; other files in the folder
                    ' stay. Because CreaFileCSV appends, these deletions are what keeps an old
                    ' export from being mixed into the new files.
                    If File.Exists(Directory + NomeFileCessionario) Then
                        Kill(Directory + NomeFileCessionario)
                    End If
                    If File.Exists(Directory + NomeFileDatiGenerali) Then
                        Kill(Directory + NomeFileDatiGenerali)
                    End If
                    If File.Exists(Directory + NomeFileCassaPrevidenziale) Then
                        Kill(Directory + NomeFileCassaPrevidenziale)
                    End If
                    If File.Exists(Directory + NomeFileSconti) Then
                        Kill(Directory + NomeFileSconti)
                    End If
                    If File.Exists(Directory + NomeFileDDT) Then
                        Kill(Directory + NomeFileDDT)
                    End If

                    If File.Exists(Directory + NomeFileLineaDDT) Then
                        Kill(Directory + NomeFileLineaDDT)
                    End If

                    If File.Exists(Directory + NomeFileOrdini) Then
                        Kill(Directory + NomeFileOrdini)
                    End If

                    If File.Exists(Directory + NomeFileContratti) Then
                        Kill(Directory + NomeFileContratti)
                    End If
                    If File.Exists(Directory + NomeFileConvenzioni) Then
                        Kill(Directory + NomeFileConvenzioni)
                    End If
                    If File.Exists(Directory + NomeFileRicezioni) Then
                        Kill(Directory + NomeFileRicezioni)
                    End If
                    If File.Exists(Directory + NomeFileFatturecollegate) Then
                        Kill(Directory + NomeFileFatturecollegate)
                    End If

                    If File.Exists(Directory + NomeFileTrasporto) Then
                        Kill(Directory + NomeFileTrasporto)
                    End If
                    If File.Exists(Directory + NomeFileDatiRiepilogo) Then
                        Kill(Directory + NomeFileDatiRiepilogo)
                    End If
                    If File.Exists(Directory + NomeFileDatiPagamento) Then
                        Kill(Directory + NomeFileDatiPagamento)
                    End If
                    If File.Exists(Directory + NomeFileDatibeniServizi) Then
                        Kill(Directory + NomeFileDatibeniServizi)
                    End If
                    If File.Exists(Directory + NomeFileArticoliFornitore) Then
                        Kill(Directory + NomeFileArticoliFornitore)
                    End If
                    If File.Exists(Directory + NomeFileScontiMaggiorazione) Then
                        Kill(Directory + NomeFileScontiMaggiorazione)
                    End If
                    If File.Exists(Directory + NomeFileAltriDatiGestionali) Then
                        Kill(Directory + NomeFileAltriDatiGestionali)
                    End If

                    If File.Exists(Directory + NomeFileAllegati) Then
                        Kill(Directory + NomeFileAllegati)
                    End If

                Catch ex As Exception
                    ' A single failed deletion aborts the whole export before any table is
                    ' written.
                    GestioneErroreNet(0, ex.Message, "Export csv", False)
                    Exit Sub
                End Try
            Else
                Exit Sub
            End If

            FormBarra.Show()

            ' The progress form stays on top while the tables are exported; this is cleared before
            ' the attachment stage, where message boxes may appear.
            FormBarra.TopMost = True

            rs = New ADODB.Recordset

            ' Every table query aliases its first two columns as DATAFATTURA and NUMEROFATTURA.
            ' These act as slots that CreaFileCSV fills with the invoice date and number from
            ' T_DatiGenerali, falling back to the aliased column's own value. Here RAGIONESOCIALE
            ' fills both slots and also appears on its own, where CreaFileCSV may replace it with
            ' the buyer's last and first name.
            rs.Open("SELECT RAGIONESOCIALE AS DATAFATTURA, " _
                  + " RAGIONESOCIALE AS NUMEROFATTURA, RAGIONESOCIALE, PARTITAIVA, CODICEFISCALE, " _
                  + " INDIRIZZO, NUMEROCIVICO, COMUNE, CAP, PROVINCIA, NAZIONE, CODICEDESTINATARIOPA AS [Codice Destinatario], PEC, CODEORI," _
                  + " TITOLOSE AS [TITOLO TERZO INTERMEDIARIO], RAGIONESOCIALESE AS [RAGIONESOCIALE TERZO INTERMEDIARIO], NOMESE AS [NOME TERZO INTERMEDIARIO], COGNOMESE AS [COGNOME TERZO INTERMEDIARIO], PARTITAIVASE AS [PARTITAIVA TERZO INTERMEDIARIO], CODICEFISCALESE AS [CODICEFISCALE TERZO INTERMEDIARIO], NAZIONESE AS [NAZIONE TERZO INTERMEDIARIO], CODEORISE AS [CODEORI TERZO INTERMEDIARIO], " _
                  + " TIPOSOGG AS [TIPOSOGGETTO]," _
                  + " INDIRIZZOSTABILE, NUMEROCIVICOSTABILE, CAPSTABILE, COMUNESTABILE, PROVINCIASTABILE, NAZIONESTABILE, NAZIONERF, PARTITAIVARF, RAGIONESOCIALERF, NOMERF, COGNOMERF, NTESTATA FROM T_Cessionario WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            ' The path is passed both as the target and as the proposed name; the target is
            ' non-empty, so no dialog appears. False keeps any existing file, which the deletions
            ' above have already removed.
            CreaFileCSV(rs, Directory + NomeFileCessionario, FormBarra, Directory + NomeFileCessionario, True, False, "T_Cessionario", ListaID)

            rs.Close()
            rs = Nothing


            rs = New ADODB.Recordset
            ' The two queries differ only in the trailing DATA RICEZIONE column, so the reception
            ' date is the last CSV column when requested.
            If DataRicezione = False Then


                rs.Open("SELECT DATA AS [DATAFATTURA], NUMERO AS [NUMEROFATTURA], " _
                    + " TIPODOC AS [TIPO DOCUMENTO], DIVISA, TIPORITENUTA, IMPORTORITENUTA, ALIQUOTARITENUTA, CAUSALEPAGAMENTO, NUMEROBOLLO, IMPORTOBOLLO, IMPORTOTOTALEDOCUMENTO, ARROTONDAMENTO, CAUSALE as [Descrizione causale documento], ART73, NORMADIRIFERIMENTO, RIFERIMENTOFASE1, RIFERIMENTOFASE2, RIFERIMENTOFASE3, RIFERIMENTOFASE4, RIFERIMENTOFASE5, RIFERIMENTOFASE6, VEICOLODATA, VEICOLOTOTALEPERCORSO, NUMEROFATTURAPRINCIPALE, DATAFATTURAPRINCIPALE, NTESTATA FROM T_DatiGenerali WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            Else
                rs.Open("SELECT DATA AS [DATAFATTURA], NUMERO AS [NUMEROFATTURA], " _
                    + " TIPODOC AS [TIPO DOCUMENTO], DIVISA, TIPORITENUTA, IMPORTORITENUTA, ALIQUOTARITENUTA, CAUSALEPAGAMENTO, NUMEROBOLLO, IMPORTOBOLLO, IMPORTOTOTALEDOCUMENTO, ARROTONDAMENTO, CAUSALE as [Descrizione causale documento], ART73, NORMADIRIFERIMENTO, RIFERIMENTOFASE1, RIFERIMENTOFASE2, RIFERIMENTOFASE3, RIFERIMENTOFASE4, RIFERIMENTOFASE5, RIFERIMENTOFASE6, VEICOLODATA, VEICOLOTOTALEPERCORSO, NUMEROFATTURAPRINCIPALE, DATAFATTURAPRINCIPALE, NTESTATA, DATARICEZIONE AS [DATA RICEZIONE] FROM T_DatiGenerali WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            End If

            CreaFileCSV(rs, Directory + NomeFileDatiGenerali, FormBarra, Directory + NomeFileDatiGenerali, True, False, "T_DatiGenerali", ListaID)

            rs.Close()
            rs = Nothing

            rs = New ADODB.Recordset
            rs.Open("SELECT TIPOCASSA AS DATAFATTURA, TIPOCASSA AS NUMEROFATTURA, TIPOCASSA, ALIQUOTA, IMPORTOCASSA, IMPONIBILECASSA, ALIQUOTAIVA, RITENUTA, NATURA, RIFERIMENTOAMMINISTRAZIONE, NTESTATA FROM R_Cassa_previdenziale WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "' ORDER BY NRIGO", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            CreaFileCSV(rs, Directory + NomeFileCassaPrevidenziale, FormBarra, Directory + NomeFileCassaPrevidenziale, True, False, "R_Cassa_previdenziale", ListaID)


            rs.Close()
            rs = Nothing

            rs = New ADODB.Recordset
            rs.Open("SELECT TIPOSCONTO AS DATAFATTURA, TIPOSCONTO AS NUMEROFATTURA, TIPOSCONTO, PERCENTUALESCONTO, IMPORTOSCONTO, NTESTATA FROM R_Sconti WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "' ORDER BY NRIGO", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            CreaFileCSV(rs, Directory + NomeFileSconti, FormBarra, Directory + NomeFileSconti, True, False, "R_Sconti", ListaID)

            rs.Close()
            rs = Nothing

            rs = New ADODB.Recordset
            rs.Open("SELECT NUMERODDT AS DATAFATTURA, NUMERODDT AS NUMEROFATTURA, NUMERODDT, " _
                  + " DATADDT, NTESTATA FROM R_DDT WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            CreaFileCSV(rs, Directory + NomeFileDDT, FormBarra, Directory + NomeFileDDT, True, False, "R_DDT", ListaID)

            rs.Close()
            rs = Nothing

            rs = New ADODB.Recordset
            rs.Open("SELECT RIFERIMENTONUMEROLINEADDT AS DATAFATTURA, RIFERIMENTONUMEROLINEADDT AS NUMEROFATTURA, RIFERIMENTONUMEROLINEADDT AS DATADDT, RIFERIMENTONUMEROLINEADDT AS NUMERODDT, " _
                  + "RIFERIMENTONUMEROLINEADDT, NTESTATA FROM R_LINEADDT WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            ' Nothing is passed as the list, so every LineaDDT row in range is exported without
            ' filtering or date/number substitution; the slots keep the RIFERIMENTONUMEROLINEADDT
            ' value.
            CreaFileCSV(rs, Directory + NomeFileLineaDDT, FormBarra, Directory + NomeFileLineaDDT, True, False, "R_LINEADDT", Nothing)

            rs.Close()
            rs = Nothing

            ' Orders, contracts, agreements, receipts and linked invoices share one column layout,
            ' so a single query template serves the five tables. Each pass only changes the table
            ' name and the output file.
            For i As Integer = 0 To 4
                Select Case i
                    Case 0

                        Tabella = "R_Ordini"
                        NomeFileCompleto = Directory + NomeFileOrdini

                    Case 1

                        Tabella = "R_Contratti"
                        NomeFileCompleto = Directory + NomeFileContratti

                    Case 2
                        Tabella = "R_Convenzioni"
                        NomeFileCompleto = Directory + NomeFileConvenzioni

                    Case 3
                        Tabella = "R_Ricezioni"
                        NomeFileCompleto = Directory + NomeFileRicezioni

                    Case 4
                        Tabella = "R_Fatturecollegate"
                        NomeFileCompleto = Directory + NomeFileFatturecollegate

                End Select

                rs = New ADODB.Recordset

                rs.Open("SELECT RIFERIMENTONUMEROLINEA AS DATAFATTURA," _
                     + " RIFERIMENTONUMEROLINEA AS NUMEROFATTURA, RIFERIMENTONUMEROLINEA, NUMEROORDINE, DATAORDINE,NUMITEM, CODICECOMMESSACONVENZIONE, CODICECUP, CODICECIG, NTESTATA AS IDDOCUMENTO, NTESTATA " _
                     + "  FROM " + Tabella + " WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                ' The proposed name derived from the table name is ignored by CreaFileCSV, because
                ' NomeFileCompleto is non-empty.
                CreaFileCSV(rs, NomeFileCompleto, FormBarra, Replace(Tabella, "R_", ""), True, False, Tabella, ListaID)


                rs.Close()
                rs = Nothing

            Next i

            rs = New ADODB.Recordset
            rs.Open("SELECT TITOLOVETTORE AS DATAFATTURA, RAGIONEOSCIALEVETTORE AS NUMEROFATTURA, TITOLOVETTORE, RAGIONEOSCIALEVETTORE, NOMEVETTORE, COGNOMEVETTORE, PARTITAIVAVETTORE, CODICEFISCALEVETTORE, NAZIONEVETTORE, CODEORIVETTORE, " _
                    + "NUMEROLICENZAGUIDA, MEZZOTRASPORTO, CAUSALETRASPORTO, NUMEROCOLLI, DESCRIZIONE, UMP, PESOLORDO, PESONETTO, DATARITIRO, ORARITIRO, " _
                    + "DATAINIZIOTRASPORTO, TIPORESA, INDIRIZZORESA, NUMEROCIVICORESA, COMUNERESA, CAPRESA, PROVINCIARESA, NAZIONERESA, DATACONSEGNA, ORACONSEGNA, NTESTATA " _
                    + " FROM T_TRASPORTO WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            CreaFileCSV(rs, Directory + NomeFileTrasporto, FormBarra, Directory + NomeFileTrasporto, True, False, "T_TRASPORTO", ListaID)

            rs.Close()
            rs = Nothing

            'Dati Riepilogo
            rs = New ADODB.Recordset
            rs.Open("SELECT ALIQUOTAIVA AS DATAFATTURA, NATURA AS NUMEROFATTURA, ALIQUOTAIVA, NATURA, SPESEACCESSORIE, ARROTONDAMENTO, IMPONIBILEIMPORTO, IMPOSTA, ESIGIBILITAIVA, RIFERIMENTONORMATIVO, NTESTATA FROM R_DATIRIEPILOGO WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            CreaFileCSV(rs, Directory + NomeFileDatiRiepilogo, FormBarra, Directory + NomeFileDatiRiepilogo, True, False, "R_DATIRIEPILOGO", ListaID)

            rs.Close()
            rs = Nothing

            'Dati di pagamento
            rs = New ADODB.Recordset
            rs.Open("SELECT CONDIZIONIPAGAMENTO AS DATAFATTURA, BENEFICIARIO AS NUMEROFATTURA, CONDIZIONIPAGAMENTO, BENEFICIARIO, MODALITAPAGAMENTO, DATARIFPAGAMENTO, GGTERMINIPAG AS [GGTERMINIPAGAMENTO]," _
                  + " DATASCADPAGAMENTO, IMPORTOPAG AS [IMPORTOPAGAMENTO], CODUFFPOSTALE, COGNOMEQ AS [COGNOME], NOMEQ AS [NOME], CFQ AS [CF], TITOLOQ AS [TITOLO], " _
                  + "ISTITUTOFINANZIARIO,IBAN, ABI, CAB, BIC,  SCONTOPAGAMENTOANTICIPATO, DATALIMITEPAGAMENTOANTICIPATO, PENALITA, DATADECORRENZAPENALE, CODICEPAGAMENTO, NTESTATA FROM T_DatiPagamento " _
                  + "WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            CreaFileCSV(rs, Directory + NomeFileDatiPagamento, FormBarra, Directory + NomeFileDatiPagamento, True, False, "T_DatiPagamento", ListaID)

            rs.Close()
            rs = Nothing

            'Details
            rs = New ADODB.Recordset
            rs.Open("SELECT NUMEROLINEA AS DATAFATTURA, TIPOCESSIONEPRESTAZIONE AS NUMEROFATTURA, NUMEROLINEA, TIPOCESSIONEPRESTAZIONE, DESCRIZIONE, PREZZOUNITARIO, PREZZOTOTALE, ALIQUOTAIVA, RITENUTA, NATURA, RIFERIMENTOAMMINISTRAZIONE, QTA, UM, DATAINIZIOPERIODO, DATAFINEPERIODO, NTESTATA FROM R_DATIBENISERVIZI WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            CreaFileCSV(rs, Directory + NomeFileDatibeniServizi, FormBarra, Directory + NomeFileDatibeniServizi, True, False, "R_DATIBENISERVIZI", ListaID)

            rs.Close()
            rs = Nothing

            'Articoli fornitore
            rs = New ADODB.Recordset
            rs.Open("SELECT CODICETIPO AS DATAFATTURA, CODICEVALORE AS NUMEROFATTURA, CODICEVALORE AS NUMEROLINEA, CODICETIPO, CODICEVALORE, NTESTATA FROM R_Articolifornitore WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            CreaFileCSV(rs, Directory + NomeFileArticoliFornitore, FormBarra, Directory + NomeFileArticoliFornitore, True, False, "R_Articolifornitore", ListaID)

            rs.Close()
            rs = Nothing

            'Sconti e Maggiorazioni
            rs = New ADODB.Recordset
            rs.Open("SELECT TIPOSCONTO AS DATAFATTURA, PERCENTUALESCONTO AS NUMEROFATTURA,  PERCENTUALESCONTO AS NUMEROLINEA, TIPOSCONTO, PERCENTUALESCONTO, IMPORTOSCONTO, NTESTATA FROM R_ScontiMaggiorazione WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            CreaFileCSV(rs, Directory + NomeFileScontiMaggiorazione, FormBarra, Directory + NomeFileScontiMaggiorazione, True, False, "R_ScontiMaggiorazione", ListaID)

            rs.Close()
            rs = Nothing

            'AltriDatiGestionali
            rs = New ADODB.Recordset
            rs.Open("SELECT TIPODATO AS DATAFATTURA, RIFERIMENTOTESTO AS NUMEROFATTURA,  RIFERIMENTOTESTO AS NUMEROLINEA, TIPODATO, RIFERIMENTOTESTO, RIFERIMENTONUMERO, RIFERIMENTODATA, NTESTATA FROM r_AltriDatiGestionali WHERE NTESTATA>=" + CStr(IdPartenza) + " AND CodiceAz='" + Replace(CodAnaAzienda, "'", "''") + "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            CreaFileCSV(rs, Directory + NomeFileAltriDatiGestionali, FormBarra, Directory + NomeFileAltriDatiGestionali, True, False, "R_altriDatiGestionali", ListaID)

            rs.Close()
            rs = Nothing

            rs = New ADODB.Recordset
            ' The attachments list is filtered by NTESTATA only; NOMEFILE holds the name as stored
            ' for each document.
            rs.Open("SELECT NTESTATA AS DATAFATTURA, CHIAVE AS NUMEROFATTURA, NOMEFILE, NTESTATA FROM AllegatiDOC WHERE NTESTATA>=" + CStr(IdPartenza) & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            CreaFileCSV(rs, Directory + NomeFileAllegati, FormBarra, Directory + NomeFileAllegati, True, False, "AllegatiDOC", ListaID)
            rs.Close()
            rs = Nothing

            ' The progress bar is reused for the attachment stage. Its Maximum is based on the
            ' number of list items, but it advances once per attachment, and overflow is swallowed
            ' by the Try below.
            FormBarra.Pbar.Value = FormBarra.Pbar.Minimum
            FormBarra.lblNomefile.Text = "File Allegati"
            FormBarra.lblNomefile.Refresh()

            FormBarra.Pbar.Maximum = ListaID.Items.Count + 1
            FormBarra.TopMost = False


            ' SubItems(1) of each list item is read as the path of an invoice XML file. Missing
            ' files are skipped silently.
            For i As Integer = 0 To ListaID.Items.Count - 1
                NomeFileCompleto = ListaID.Items(i).SubItems(1).Text

                If File.Exists(NomeFileCompleto) Then
                    Dim overview1 As FatturaElettronicaType
                    Dim reader As System.IO.StreamReader
                    reader = New System.IO.StreamReader(NomeFileCompleto)
                    Dim xmlOver1 As XmlSerializer
                    ' The XML is deserialized into FatturaElettronicaType. A parse error
                    ' propagates to the outer Catch and ends the whole remaining export, though
                    ' the Finally still closes the reader.
                    xmlOver1 = New XmlSerializer(GetType(FatturaElettronicaType))
                    Try
                        overview1 = xmlOver1.Deserialize(reader)
                    Finally
                        reader.Close()
                    End Try

                    Dim Testata As FatturaElettronicaBodyType
                    ' Only the first invoice body in the file is examined for attachments.
                    Testata = overview1.FatturaElettronicaBody(0)

                    Dim Allegati As AllegatiType()
                    Allegati = Testata.Allegati

                    If Allegati Is Nothing = False Then
                        If Allegati.Count > 0 Then

                            Dim Allegato As AllegatiType

                            For k As Integer = 0 To Allegati.Count - 1
                                Allegato = Allegati(k)

                                ' The attachment name first goes through ControlloCaratteri, then
                                ' has slashes, colons, backslashes and spaces removed, so it
                                ' always lands directly in Directory. For example, these Replace
                                ' calls turn "Doc 1/2.pdf" into "Doc12.pdf"; two attachments that
                                ' clean to the same name target the same path.
                                nomefileAllegato = Allegato.NomeAttachment
                                nomefileAllegato = ControlloCaratteri(nomefileAllegato, False)
                                nomefileAllegato = Replace(nomefileAllegato, "/", "")
                                nomefileAllegato = Replace(nomefileAllegato, ":", "")
                                nomefileAllegato = Replace(nomefileAllegato, "\", "")
                                nomefileAllegato = Replace(nomefileAllegato, " ", "")

                                nomefileAllegatoDaAperire = Directory + nomefileAllegato

                                ' Interactive sessions ask before overwriting an existing
                                ' attachment, defaulting to No; answering No skips it. TsPlus
                                ' sessions overwrite without asking.
                                If TsPlus = False Then

                                    If File.Exists(nomefileAllegatoDaAperire) Then


                                        If MsgBox("Il file " + nomefileAllegatoDaAperire + " esiste già, vuoi sovrascriverlo?", MsgBoxStyle.Information + vbYesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                                            Try
                                                Kill(nomefileAllegatoDaAperire)
                                            Catch ex As Exception
                                                GestioneErroreNet(0, ex.Message, "Esporta allegati acquisti csv", False)
                                                ' A failed delete or a refusal jumps to continua,
                                                ' skipping the write but still counting the
                                                ' attachment on the progress bar.
                                                GoTo continua
                                            End Try
                                        Else

                                            GoTo continua

                                        End If

                                    End If

                                Else


                                    If File.Exists(nomefileAllegatoDaAperire) Then


                                        Try
                                            Kill(nomefileAllegatoDaAperire)
                                        Catch ex As Exception
                                            GestioneErroreNet(0, ex.Message, "Esporta allegati acquisti csv", False)
                                            GoTo continua
                                        End Try
                                    End If

                                End If

                                Try

                                    ' Attachment holds the decoded bytes; WriteAllBytes creates or
                                    ' overwrites the file. A write failure is reported and the
                                    ' loop moves on to the next attachment.
                                    File.WriteAllBytes(nomefileAllegatoDaAperire, Allegato.Attachment)

                                Catch ex As Exception
                                    GestioneErroreNet(0, ex.Message, "Esporta allegati acquisti csv", False)
                                End Try
' This label belongs to this method and is separate from the one in CreaFileCSV.
continua:
                                Try
                                    'ProgressBar
                                    FormBarra.Pbar.Value = FormBarra.Pbar.Value + 1
                                    FormBarra.Pbar.Refresh()
                                Catch ex As Exception

                                End Try

                            Next

                        End If

                    End If


                End If

            Next

            ' In TsPlus sessions, each produced CSV that exists is passed to ApriFile, as the
            ' "download" comment below notes. Attachment files are not passed.
            If TsPlus Then
                Try

                    'Passaggio file su download

                    If File.Exists(Directory + NomeFileCessionario) Then
                        ApriFile(Directory + NomeFileCessionario)
                    End If

                    If File.Exists(Directory + NomeFileDatiGenerali) Then
                        ApriFile(Directory + NomeFileDatiGenerali)
                    End If

                    If File.Exists(Directory + NomeFileCassaPrevidenziale) Then
                        ApriFile(Directory + NomeFileCassaPrevidenziale)
                    End If

                    If File.Exists(Directory + NomeFileSconti) Then
                        ApriFile(Directory + NomeFileSconti)
                    End If

                    If File.Exists(Directory + NomeFileDDT) Then
                        ApriFile(Directory + NomeFileDDT)
                    End If

                    If File.Exists(Directory + NomeFileLineaDDT) Then
                        ApriFile(Directory + NomeFileLineaDDT)
                    End If

                    If File.Exists(Directory + NomeFileOrdini) Then
                        ApriFile(Directory + NomeFileOrdini)
                    End If

                    If File.Exists(Directory + NomeFileContratti) Then
                        ApriFile(Directory + NomeFileContratti)
                    End If

                    If File.Exists(Directory + NomeFileConvenzioni) Then
                        ApriFile(Directory + NomeFileConvenzioni)
                    End If

                    If File.Exists(Directory + NomeFileRicezioni) Then
                        ApriFile(Directory + NomeFileRicezioni)
                    End If

                    If File.Exists(Directory + NomeFileFatturecollegate) Then
                        ApriFile(Directory + NomeFileFatturecollegate)
                    End If

                    If File.Exists(Directory + NomeFileTrasporto) Then
                        ApriFile(Directory + NomeFileTrasporto)
                    End If

                    If File.Exists(Directory + NomeFileDatiRiepilogo) Then
                        ApriFile(Directory + NomeFileDatiRiepilogo)
                    End If

                    If File.Exists(Directory + NomeFileDatiPagamento) Then
                        ApriFile(Directory + NomeFileDatiPagamento)
                    End If

                    If File.Exists(Directory + NomeFileDatibeniServizi) Then
                        ApriFile(Directory + NomeFileDatibeniServizi)
                    End If

                    If File.Exists(Directory + NomeFileArticoliFornitore) Then
                        ApriFile(Directory + NomeFileArticoliFornitore)
                    End If

                    If File.Exists(Directory + NomeFileScontiMaggiorazione) Then
                        ApriFile(Directory + NomeFileScontiMaggiorazione)
                    End If

                    If File.Exists(Directory + NomeFileAltriDatiGestionali) Then
                        ApriFile(Directory + NomeFileAltriDatiGestionali)
                    End If

                    If File.Exists(Directory + NomeFileAllegati) Then
                        ApriFile(Directory + NomeFileAllegati)
                    End If

                Catch ex As Exception
                    ' One failure here stops the remaining ApriFile calls, but the export is
                    ' already complete.
                    GestioneErroreNet(0, ex.Message, "Export csv download", False)
                End Try

            End If

            Try
                FormBarra.Close()
                FormBarra.Dispose()
            Catch ex As Exception

            End Try

        Catch ex As Exception

            ' Any unexpected error, including a Nothing ListaID or a malformed XML file, ends
            ' here; the form is closed and the completion message below is still shown.
            GestioneErroreNet(0, ex.Message, "Esportazione csv fine", False)

            Try
                FormBarra.Close()
            Catch ex1 As Exception
            End Try
        End Try

        ' Reached after both success and a caught error, but not after the early Exit Sub paths
        ' taken when the user cancels or a deletion fails.
        MsgBox("Esportazione terminata", MsgBoxStyle.Information, "Controllo:")

        Try
            ' Closing and disposing again is harmless here, because any exception from an already
            ' closed or disposed form is swallowed.
            FormBarra.Close()
            FormBarra.Dispose()
            FormBarra = Nothing
        Catch ex As Exception
        End Try

    End Sub


End Module
