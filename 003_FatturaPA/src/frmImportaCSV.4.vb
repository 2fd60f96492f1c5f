Partial Public Class frmImportaCSV
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' The tables of tmp.mdb that ImportaDaCSV fills, each tied to its invoice by NTESTATA, in the
    ''' order ImportVero moves them into the main database.
    ''' </summary>
    Private Shared ReadOnly TabelleImport() As String = {"T_CESSIONARIO", "T_DATIGENERALI", "R_DATIRIEPILOGO", "R_DATIBENISERVIZI",
        "R_CASSA_PREVIDENZIALE", "R_SCONTI", "R_DDT", "R_LINEADDT", "R_ORDINI", "R_CONTRATTI", "R_CONVENZIONI", "R_RICEZIONI",
        "R_FATTURECOLLEGATE", "T_TRASPORTO", "T_DATIPAGAMENTO", "R_ARTICOLIFORNITORE", "R_SCONTIMAGGIORAZIONE",
        "R_ALTRIDATIGESTIONALI", "ALLEGATIDOC", "R_DATIRITENUTA"}

    ''' <summary>
    ''' The CSV files ImportaDaCSV reads, in its order, with the columns it reads from each by
    ''' position (as many as it gives CreateSchemaFile). The first four are the required ones. Every
    ''' file begins with the invoice date and number, the key that ties its rows to Cessionario.csv.
    ''' </summary>
    Private Shared ReadOnly FileEsempio As String()() = {
        New String() {"Cessionario.csv", "RAGIONESOCIALE", "PARTITAIVA", "CODICEFISCALE", "INDIRIZZO", "NUMEROCIVICO", "COMUNE", "CAP", "PROVINCIA", "NAZIONE",
            "CODICEDESTINATARIOPA", "PEC", "CODEORI", "TITOLOSE", "RAGIONESOCIALESE", "NOMESE", "COGNOMESE", "PARTITAIVASE", "CODICEFISCALESE", "NAZIONESE",
            "CODEORISE", "TIPOSOGG", "INDIRIZZOSTABILE", "NUMEROCIVICOSTABILE", "CAPSTABILE", "COMUNESTABILE", "PROVINCIASTABILE", "NAZIONESTABILE",
            "NAZIONERF", "PARTITAIVARF", "RAGIONESOCIALERF", "NOMERF", "COGNOMERF"},
        New String() {"DatiGenerali.csv", "TIPODOC", "DIVISA", "TIPORITENUTA", "IMPORTORITENUTA", "ALIQUOTARITENUTA", "CAUSALEPAGAMENTO", "NUMEROBOLLO",
            "IMPORTOBOLLO", "IMPORTOTOTALEDOCUMENTO", "ARROTONDAMENTO", "CAUSALE", "ART73", "NUMEROFATTURAPRINCIPALE", "DATAFATTURAPRINCIPALE",
            "NORMADIRIFERIMENTO", "RIFERIMENTOFASE1", "RIFERIMENTOFASE2", "RIFERIMENTOFASE3", "RIFERIMENTOFASE4", "RIFERIMENTOFASE5", "RIFERIMENTOFASE6",
            "VEICOLODATA", "VEICOLOTOTALEPERCORSO"},
        New String() {"DatiRiepilogo.csv", "ALIQUOTAIVA", "NATURA", "SPESEACCESSORIE", "ARROTONDAMENTO", "IMPONIBILEIMPORTO", "IMPOSTA", "ESIGIBILITAIVA",
            "RIFERIMENTONORMATIVO"},
        New String() {"DatibeniServizi.csv", "NUMEROLINEA", "TIPOCESSIONEPRESTAZIONE", "DESCRIZIONE", "PREZZOUNITARIO", "PREZZOTOTALE", "ALIQUOTAIVA",
            "RITENUTA", "NATURA", "RIFERIMENTOAMMINISTRAZIONE", "QTA", "UM", "DATAINIZIOPERIODO", "DATAFINEPERIODO"},
        New String() {"CassaPrevidenziale.csv", "TIPOCASSA", "ALIQUOTA", "IMPORTOCASSA", "IMPONIBILECASSA", "ALIQUOTAIVA", "RITENUTA", "NATURA",
            "RIFERIMENTOAMMINISTRAZIONE"},
        New String() {"Sconti.csv", "TIPOSCONTO", "PERCENTUALESCONTO", "IMPORTOSCONTO"},
        New String() {"DDT.csv", "NUMERODDT", "DATADDT"},
        New String() {"LineaDDT.csv", "NUMERODDT", "DATADDT", "RIFERIMENTONUMEROLINEADDT"},
        New String() {"Ordini.csv", "RIFERIMENTONUMEROLINEA", "NUMEROORDINE", "DATAORDINE", "NUMITEM", "CODICECOMMESSACONVENZIONE", "CODICECUP", "CODICECIG"},
        New String() {"Contratti.csv", "RIFERIMENTONUMEROLINEA", "NUMEROORDINE", "DATAORDINE", "NUMITEM", "CODICECOMMESSACONVENZIONE", "CODICECUP", "CODICECIG"},
        New String() {"Convenzioni.csv", "RIFERIMENTONUMEROLINEA", "NUMEROORDINE", "DATAORDINE", "NUMITEM", "CODICECOMMESSACONVENZIONE", "CODICECUP", "CODICECIG"},
        New String() {"Ricezioni.csv", "RIFERIMENTONUMEROLINEA", "NUMEROORDINE", "DATAORDINE", "NUMITEM", "CODICECOMMESSACONVENZIONE", "CODICECUP", "CODICECIG"},
        New String() {"Fatturecollegate.csv", "RIFERIMENTONUMEROLINEA", "NUMEROORDINE", "DATAORDINE", "NUMITEM", "CODICECOMMESSACONVENZIONE", "CODICECUP", "CODICECIG"},
        New String() {"Trasporto.csv", "TITOLOVETTORE", "RAGIONESOCIALEVETTORE", "NOMEVETTORE", "COGNOMEVETTORE", "PARTITAIVAVETTORE", "CODICEFISCALEVETTORE",
            "NAZIONEVETTORE", "CODEORIVETTORE", "NUMEROLICENZAGUIDA", "MEZZOTRASPORTO", "CAUSALETRASPORTO", "NUMEROCOLLI", "DESCRIZIONE", "UMP", "PESOLORDO",
            "PESONETTO", "DATARITIRO", "ORARITIRO", "DATAINIZIOTRASPORTO", "TIPORESA", "INDIRIZZORESA", "NUMEROCIVICORESA", "COMUNERESA", "CAPRESA",
            "PROVINCIARESA", "NAZIONERESA", "DATACONSEGNA", "ORACONSEGNA"},
        New String() {"DatiPagamento.csv"},
        New String() {"ArticoliFornitore.csv", "NUMEROLINEA", "CODICETIPO", "CODICEVALORE"},
        New String() {"ScontiMaggiorazione.csv", "NUMEROLINEA", "TIPOSCONTO", "PERCENTUALESCONTO", "IMPORTOSCONTO"},
        New String() {"AltriDatiGestionali.csv", "NUMEROLINEA", "TIPODATO", "RIFERIMENTOTESTO", "RIFERIMENTONUMERO", "RIFERIMENTODATA"},
        New String() {"Allegati.csv", "NOMEFILE"},
        New String() {"Ritenute.csv", "TIPORITENUTA", "ALIQUOTARITENUTA", "IMPORTORITENUTA", "CAUSALEPAGAMENTO"}}

    ''' <summary>The column counts ImportaDaCSV gives CreateSchemaFile, file by file.</summary>
    Private Shared ReadOnly ColonneEsempio() As Integer = {34, 25, 10, 15, 10, 110, 4, 5, 10, 10, 10, 10, 10, 30, 24, 5, 6, 7, 3, 6}

    ''' <summary>
    ''' Writes into a folder the user picks one sample file per CSV that ImportaDaCSV reads: the
    ''' four required ones, or all twenty. Each holds only its title line (the line that "Escludi
    ''' prima riga" skips), with the columns in the order the import reads them.
    ''' </summary>
    Private Sub cmdGeneraFileEsempio_Click(sender As Object, e As EventArgs) Handles cmdGeneraFileEsempio.Click
        Try
            Me.FolderBrowserDialogCSV.Description = "Cartella in cui creare i file di esempio"
            Me.FolderBrowserDialogCSV.ShowNewFolderButton = True
            ' The last folder used by the import is proposed, as the import does.
            Dim UltimaPath As String = GetSetting("FatturaPAUI", "Costanti", "UltimaPath", "")
            If Len(UltimaPath) > 0 AndAlso IO.Directory.Exists(UltimaPath) Then Me.FolderBrowserDialogCSV.SelectedPath = UltimaPath
            If Me.FolderBrowserDialogCSV.ShowDialog = Windows.Forms.DialogResult.Cancel OrElse Len(Me.FolderBrowserDialogCSV.SelectedPath) = 0 Then Exit Sub
            Dim Cartella As String = Me.FolderBrowserDialogCSV.SelectedPath
            Dim Quanti As Integer = If(optTuttiF.Checked, FileEsempio.Length, 4)
            For i As Integer = 0 To Quanti - 1
                Dim Colonne As New List(Of String) From {"DATAFATTURA", "NUMEROFATTURA"}
                If FileEsempio(i)(0) = "DatiPagamento.csv" Then
                    ' Read by position into T_DATIPAGAMENTO from its fourth column on.
                    Dim Rs As New ADODB.Recordset
                    Dim Cn As New ADODB.Connection
                    Cn.Open(FatturaPA.basModulo.StrConnessioneTMP)
                    Rs.Open("SELECT * FROM T_DATIPAGAMENTO WHERE 1=0", Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    For c As Integer = 3 To Rs.Fields.Count - 1
                        Colonne.Add(Rs.Fields(c).Name)
                    Next
                    Rs.Close()
                    Cn.Close()
                Else
                    Colonne.AddRange(FileEsempio(i).Skip(1))
                End If
                Do While Colonne.Count < ColonneEsempio(i)
                    Colonne.Add("CAMPO" & (Colonne.Count + 1))
                Loop
                IO.File.WriteAllText(IO.Path.Combine(Cartella, FileEsempio(i)(0)), String.Join(";", Colonne.Take(ColonneEsempio(i))) & vbCrLf, System.Text.Encoding.GetEncoding(1252))
            Next
            MsgBox("Sono stati creati " & Quanti & " file di esempio nella cartella " & Cartella & ".", MsgBoxStyle.Information, Me.Text)
        Catch ex As Exception
            FatturaPA.basGestioneErrore.GestioneErroreNet(0, ex.Message, "GeneraFileEsempio", False)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the invoices that ImportaDaCSV staged in tmp.mdb into the main database. Each invoice
    ''' gets a new NTESTATA from CONTATORETESTATA, and its rows in every staging table are copied
    ''' column by column under that number. An invoice whose number and date the company already
    ''' has as a sales document is left out.
    ''' </summary>
    Private Sub ImportVero()
        Dim CnTmp As New ADODB.Connection
        CnTmp.Open(FatturaPA.basModulo.StrConnessioneTMP)
        If Base.State = ADODB.ObjectStateEnum.adStateClosed Then Base.Open()
        Dim RsTestate As New ADODB.Recordset
        RsTestate.Open("SELECT NTESTATA, NUMERO, DATA FROM T_DATIGENERALI ORDER BY NTESTATA", CnTmp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        Do While Not RsTestate.EOF
            If Not ControlloFatturaGiaPresente(RsTestate.Fields("NUMERO").Value & "", RsTestate.Fields("DATA").Value & "") Then
                Dim Nuova As Long = NumeraTestata()
                For Each Tabella As String In TabelleImport
                    CopiaRighe(CnTmp, Tabella, CLng(RsTestate.Fields("NTESTATA").Value), Nuova)
                Next
            End If
            RsTestate.MoveNext()
        Loop
        RsTestate.Close()
        CnTmp.Close()
    End Sub

    ''' <summary>Copies the rows of one staged invoice from a tmp.mdb table into the same table of the main database.</summary>
    Private Sub CopiaRighe(CnTmp As ADODB.Connection, Tabella As String, Vecchia As Long, Nuova As Long)
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = CnTmp
        Cmd.CommandText = "SELECT * FROM " & Tabella & " WHERE NTESTATA=?"
        Cmd.Parameters.Append(Cmd.CreateParameter("NTESTATA", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, Vecchia))
        Dim RsDa As New ADODB.Recordset
        RsDa.Open(Cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        If Not RsDa.EOF Then
            Dim RsA As New ADODB.Recordset
            RsA.Open("SELECT * FROM " & Tabella & " WHERE 1=0", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Dim Campi As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To RsA.Fields.Count - 1
                Campi.Add(RsA.Fields(i).Name)
            Next
            Do While Not RsDa.EOF
                RsA.AddNew()
                For i As Integer = 0 To RsDa.Fields.Count - 1
                    Dim Nome As String = RsDa.Fields(i).Name
                    ' CHIAVE (ALLEGATIDOC) is the main table's own counter.
                    If Campi.Contains(Nome) AndAlso UCase(Nome) <> "CHIAVE" AndAlso Not IsDBNull(RsDa.Fields(i).Value) Then
                        RsA.Fields(Nome).Value = RsDa.Fields(i).Value
                    End If
                Next
                RsA.Fields("NTESTATA").Value = Nuova
                If Tabella = "T_DATIGENERALI" Then
                    RsA.Fields("ERRORI").Value = 0
                    RsA.Fields("LETTO").Value = False
                End If
                RsA.Update()
                RsDa.MoveNext()
            Loop
            RsA.Close()
        End If
        RsDa.Close()
    End Sub

End Class
