' Files the receipts returned for sent electronic invoices into per-send folders, and also resets
' the invoice database settings from the company's VAT number. ImportazioneRicevute scans a folder
' and classifies each XML file by name as a receipt or a rejection. It resolves the send's
' progressive number, copies the file and updates the matching FILECREATI row, plus ALTRERICEVUTE
' when the name marks another receipt type. RisettaDTB reads the VAT number from whichever source
' program is set in PROGRAMMADIORIGINE, looks it up in the central UTENTI table, and writes the
' server, database and folder into the FatturaPAUI registry settings. CercaInItemDueValoriDEV is a
' standalone grid lookup by two column values.
Imports System.IO
Imports ADODB
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors
Imports FatturaPA.EsitoPA
Imports FatturaPA.UtilityBase
Imports FatturaPA.Registrazione
Imports System.Security.Cryptography
Imports FatturaPA.SFERAPA

Partial Module basModulo


    ''' <summary>
    ''' Only .xml files are processed; any other file just advances the progress bar. Errors go to
    ''' GestioneErroreNet, and the progress form is closed again after the outer Try so it does not
    ''' stay open on failure.
    ''' </summary>
    Public Sub ImportazioneRicevute(ByVal CartellaDaImportare As String)
        Dim NomeFileOut As String
        Dim Barra As frmProgressoBarra = Nothing
        Dim NumeroFile As Long
        Dim Risposta As Integer = 0
        Dim rec As New ADODB.Recordset
        Dim FileNS As Boolean
        Dim FileRC As Boolean
        Dim Prova As Boolean
        Dim ChiaveFile As Boolean
        Dim Pos As Short
        Dim CartellaOutFile As String = ""
        Dim PInvio As String
        Try

            ' The maximum is the total file count (not only XML) plus 5, so one increment per file
            ' never exceeds it.
            NumeroFile = My.Computer.FileSystem.GetFiles(CartellaDaImportare).Count + 5
            Barra = New frmProgressoBarra
            Barra.Pbar.Maximum = NumeroFile
            Barra.Show()
            ' Setting TopMost on and then off brings the progress form to the front once without
            ' keeping it above other windows.
            Barra.TopMost = True
            Barra.TopMost = False

            For Each foundFile As String In My.Computer.FileSystem.GetFiles(CartellaDaImportare)
                Select Case LCase(Path.GetExtension(foundFile))
                    Case ".xml"
                        FileNS = False
                        FileRC = False
                        NomeFileOut = Path.GetFileName(foundFile)

                        Pos = InStr(1, NomeFileOut, "_NS_")

                        If Pos > 0 Then
                            FileNS = True
                        End If

                        Pos = InStr(1, NomeFileOut, "_RC_")

                        If Pos > 0 Then
                            FileRC = True
                        End If

                        ' An "_MC_" name is handled like an "_RC_" receipt; its MC flag is set
                        ' further down through ALTRERICEVUTE.
                        Pos = InStr(1, NomeFileOut, "_MC_")

                        If Pos > 0 Then
                            FileRC = True
                        End If

                        'Ricavo se è un Messaggio del tipo PEC ed è una ricevuta

                        ChiaveFile = ControllaAltreRicevute(NomeFileOut)

                        ' A file with neither marker but flagged by ControllaAltreRicevute is
                        ' checked again by VerificaAltroScarto; if that returns True it becomes a
                        ' rejection and is no longer recorded in ALTRERICEVUTE.
                        If FileRC = False And FileNS = False Then
                            If ChiaveFile = True Then
                                FileNS = VerificaAltroScarto(foundFile)
                                If FileNS = True Then
                                    ChiaveFile = False
                                End If
                            End If
                        End If

                        If FileRC = True Or FileNS = True Then
                            PInvio = RestituisciPInvioRicevuta(foundFile)

                            ' An empty send number leaves the Select, so the file is skipped and
                            ' only the progress bar moves.
                            If Len(PInvio) = 0 Then
                                Exit Select
                            End If

                            ' A non-numeric value is treated as the send name (PINVIONOME) and
                            ' mapped to its numeric PROGRESSIVOINVIO; if no row matches it stays
                            ' non-numeric and the file is skipped below.
                            If IsNumeric(PInvio) = False Then
                                rec = New ADODB.Recordset
                                rec.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PINVIONOME='" & Replace(PInvio, "'", "''") & "'", basModulo.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                                If rec.EOF = False Then
                                    PInvio = rec.Fields("PROGRESSIVOINVIO").Value
                                End If
                                rec.Close()
                                rec = Nothing
                            End If

                            If IsNumeric(PInvio) = False Then
                                Exit Select
                            End If

                            rec = New ADODB.Recordset
                            ' PInvio is numeric by now, which is why it is concatenated without
                            ' quotes.
                            rec.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & PInvio & "", basModulo.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                            If rec.EOF = False Then
                                ' The folder name is the send number padded to ten digits, e.g.
                                ' PROGRESSIVOINVIO 42 gives ...\RicevuteSDI\0000000042.
                                CartellaOutFile = PathAllegati & "\RicevuteSDI\" & Format(CLng(rec.Fields("PROGRESSIVOINVIO").Value), "0000000000")
                                If System.IO.Directory.Exists(CartellaOutFile) = False Then
                                    System.IO.Directory.CreateDirectory(CartellaOutFile)
                                End If

                                If System.IO.File.Exists(CartellaOutFile & "\" & NomeFileOut) Then
                                    ' The default button is No, so pressing Enter keeps the
                                    ' existing copy.
                                    Risposta = MsgBox("Il file " & CartellaOutFile & "\" & NomeFileOut & " esiste già, vuoi sovrascriverlo?", vbYesNo + vbDefaultButton2, "Controllo:")
                                    If Risposta = vbNo Then
                                        GoTo SaltaCopia
                                    End If
                                    System.IO.File.Delete(CartellaOutFile & "\" & NomeFileOut)
                                End If

                                System.IO.File.Copy(foundFile, CartellaOutFile & "\" & NomeFileOut)
' Whether the copy was made or skipped, the database row is still updated below.
SaltaCopia:
                                ' Receipts fill NOMEFILERICEVUTA and rejections fill
                                ' NOMEFILESCARTO. An existing IdentificativoSdI and its
                                ' DataOraRicezione are kept; only a null or empty one becomes
                                ' "Importato" with the current time. All four FORZASTATO flags are
                                ' cleared in both cases.
                                If FileRC = True Then
                                    If IsDBNull(rec.Fields("IdentificativoSdI").Value) = True Then
                                        rec.Fields("IdentificativoSdI").Value = "Importato"
                                        rec.Fields("DataOraRicezione").Value = Now
                                    ElseIf Len(rec.Fields("IdentificativoSdI").Value) = 0 Then
                                        rec.Fields("IdentificativoSdI").Value = "Importato"
                                        rec.Fields("DataOraRicezione").Value = Now
                                    End If
                                    rec.Fields("NOMEFILERICEVUTA").Value = NomeFileOut
                                    rec.Fields("FORZASTATO1").Value = False
                                    rec.Fields("FORZASTATO2").Value = False
                                    rec.Fields("FORZASTATO3").Value = False
                                    rec.Fields("FORZASTATO4").Value = False
                                    rec.Update()
                                ElseIf FileNS = True Then
                                    If IsDBNull(rec.Fields("IdentificativoSdI").Value) = True Then
                                        rec.Fields("IdentificativoSdI").Value = "Importato"
                                        rec.Fields("DataOraRicezione").Value = Now
                                    ElseIf Len(rec.Fields("IdentificativoSdI").Value) = 0 Then
                                        rec.Fields("IdentificativoSdI").Value = "Importato"
                                        rec.Fields("DataOraRicezione").Value = Now
                                    End If
                                    rec.Fields("NOMEFILESCARTO").Value = NomeFileOut
                                    rec.Fields("FORZASTATO1").Value = False
                                    rec.Fields("FORZASTATO2").Value = False
                                    rec.Fields("FORZASTATO3").Value = False
                                    rec.Fields("FORZASTATO4").Value = False
                                    rec.Update()
                                End If
                                rec.Close()
                                rec = Nothing

                                Prova = False
                                ' ChiaveFile is False here for files reclassified as rejections,
                                ' so those never reach ALTRERICEVUTE.
                                If ChiaveFile And Len(NomeFileOut) > 0 Then
                                    rec = New ADODB.Recordset
                                    rec.Open("SELECT * FROM ALTRERICEVUTE WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND NOMEFILERICEVUTA='" & Replace(NomeFileOut, "'", "''") & "'", basModulo.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                                    ' A receipt name already stored for this company is not
                                    ' inserted twice. After AddNew and Update the recordset sits
                                    ' on the new row, so the field read below works for both
                                    ' paths.
                                    If rec.EOF Then
                                        rec.AddNew()
                                        rec.Fields("PROGRESSIVOINVIO").Value = CLng(PInvio)
                                        rec.Fields("NOMEFILERICEVUTA").Value = NomeFileOut
                                        rec.Fields("CODICEAZ").Value = CodAnaAzienda
                                        rec.Update()
                                    End If

                                    If Len(rec.Fields("NOMEFILERICEVUTA").Value) > 0 Then
                                        Pos = InStr(1, rec.Fields("NOMEFILERICEVUTA").Value, "_MC_")
                                        If Pos > 0 Then
                                            Prova = True
                                        End If
                                    End If

                                    rec.Close()
                                    rec = Nothing

                                    ' Only when the stored receipt name contains "_MC_" is the MC
                                    ' flag set on the send's FILECREATI row, which is reopened
                                    ' because the earlier recordset was already closed.
                                    If Prova = True Then
                                        rec = New ADODB.Recordset
                                        rec.Open("SELECT * FROM FILECREATI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' AND PROGRESSIVOINVIO=" & PInvio & "", basModulo.Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                                        If rec.EOF = False Then
                                            rec.Fields("MC").Value = True
                                            rec.Update()
                                        End If
                                        rec.Close()
                                        rec = Nothing
                                    End If
                                End If
                            End If
                            rec = Nothing
                        End If
                    Case Else
                        Exit Select
                End Select
                Try
                    ' Progress updates are wrapped separately so a failure on the form cannot stop
                    ' the import.
                    Barra.Pbar.Value = Barra.Pbar.Value + 1
                    Barra.Pbar.Refresh()
                Catch ex As Exception
                End Try

            Next

            Try
                Barra.Close()
                Barra.Dispose()
            Catch ex As Exception
            End Try

            ' The shared connection is closed and reopened once, after all files have been
            ' handled.
            basModulo.Base.Close()
            basModulo.Base.Open()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "IMPORTAZIONERICEVUTE", False)
        End Try

        Try
            Barra.Close()
            Barra.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the DataRow of the first grid row whose two columns equal the two values, or
    ''' Nothing. NColonna and NColonna2 are positional indexes passed as strings and converted with
    ''' CInt. Each row is read as a DataRowView, so a grid bound to anything else raises an error
    ''' that is logged, and Nothing is returned.
    ''' </summary>
    Public Function CercaInItemDueValoriDEV(ByVal ListaR As DevExpress.XtraGrid.Views.Grid.GridView, ByVal NColonna As String, ByVal Valore As String, ByVal NColonna2 As String, _
    ByVal Valore2 As String, Optional ByVal AccettaValoriVuoti As Boolean = False) As DataRow
        Dim i As Integer
        Dim MyGridView As DataRowView


        Try

            'Funzione che cerca il primo valore del grid con il valore indicato

            CercaInItemDueValoriDEV = Nothing

            ' With AccettaValoriVuoti True these early exits are skipped, so an empty grid just
            ' runs no loop and empty strings are searched like any other value.
            If AccettaValoriVuoti = False Then
                If ListaR.RowCount = 0 Then Exit Function
                If Len(Valore) = 0 Then Exit Function
                If Len(Valore2) = 0 Then Exit Function
            End If

            ' Rows are read in view order, so with several matches the one shown highest in the
            ' grid wins.
            For i = 0 To ListaR.RowCount - 1
                MyGridView = ListaR.GetRow(i)
                If MyGridView.Item(CInt(NColonna)) = Valore Then
                    If MyGridView.Item(CInt(NColonna2)) = Valore2 Then

                        CercaInItemDueValoriDEV = MyGridView.Row
                        Exit Function
                    End If
                End If
            Next

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "basCostanti - CercaInItemDueValori", False)
        End Try
    End Function

    ''' <summary>
    ''' Nothing is saved unless a non-empty VAT number is found; any error is logged, and the source
    ''' connection is closed in the outer Finally.
    ''' </summary>
    Public Sub RisettaDTB()
        Dim PIva As String
        Dim rec As New ADODB.Recordset
        Dim CodiceAnaAzienda As String

        Dim RicPIVA As String
        Dim RicNomeServer As String
        Dim RicNomeDB As String
        Dim Connessione As ADODB.Connection
        Dim Path As String
        Dim CartellaLocale As String
        Dim IPLocale As String
        Try

            Connessione = New ADODB.Connection
            PIva = ""
            CodiceAnaAzienda = ""

            Select Case basModulo.PROGRAMMADIORIGINE
                ' The enterprise branch clears the PathDBAccess setting, reads server and database
                ' from its own settings, and also stores the VAT number in PIVAAzAutoFattura,
                ' which the other branches do not.
                Case "ENTERPRISE"
                    CodiceAnaAzienda = GetSetting("JalvevioUI", "Costanti", "DBAzienda", "")

                    SaveSetting("JalvevioUI", "Costanti", "PathDBAccess", "")
                    RicNomeServer = GetSetting("JalvevioUI", "Costanti", "NomeServerSQL", "")
                    RicNomeDB = GetSetting("JalvevioUI", "Costanti", "NomeDBSQL", "")

                    RicPIVA = "Provider=sqloledb;Data Source=" & RicNomeServer & ";Initial Catalog=" & RicNomeDB & ";User Id=ABACOAZIENDALE;Password=PASSWORD_DB"
                    Connessione.ConnectionString = RicPIVA
                    Connessione.Open()

                    rec = New ADODB.Recordset
                    rec.Open("SELECT * FROM Anagrafiche WHERE CODICEANA='" & Replace(CodiceAnaAzienda, "'", "''") & "'", Connessione, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                    If rec.EOF = False Then
                        PIva = rec.Fields("PARTITAIVA").Value
                        basModulo.PIVAAzAutoFattura = PIva
                    End If

                    rec.Close()
                    rec = Nothing
                Case "GESTIONALE"
                    CodiceAnaAzienda = GetSetting("FatturazioneUI", "Costanti", "Azienda", "")
                    ' With no stored company, "-2" is used so the unquoted numeric query below is
                    ' still well formed.
                    If CodiceAnaAzienda = "" Then CodiceAnaAzienda = "-2"

                    RicPIVA = CostruisciConnessioneZallaFenGestionale()
                    Connessione.ConnectionString = RicPIVA
                    Connessione.Open()

                    ' This reuses the recordset created at declaration, since only the enterprise
                    ' branch creates a new one.
                    rec.Open("SELECT * FROM AZIENDE WHERE CodiceAna=" & CodiceAnaAzienda & "", Connessione, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If rec.EOF = False Then
                        PIva = rec.Fields("PARTITAIVA").Value
                    End If
                    rec.Close()
                    rec = Nothing

                Case "PARCELLAZIONE"
                    CodiceAnaAzienda = GetSetting("ParcellazioneUI", "Costanti", "Azienda", "")
                    If CodiceAnaAzienda = "" Then CodiceAnaAzienda = "-2"

                    RicPIVA = CostruisciConnessioneZallaFenParcellazione()
                    Connessione.ConnectionString = RicPIVA
                    Connessione.Open()

                    rec.Open("SELECT * FROM AZIENDE WHERE CodiceAna=" & CodiceAnaAzienda & "", Connessione, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                    If rec.EOF = False Then
                        PIva = rec.Fields("PARTITAIVA").Value
                    End If
                    rec.Close()
                    rec = Nothing
            End Select

            ' Server, database, IP and folder for the central lookup come from
            ' RestituisciValoreXML, not from the registry.
            If Len(PIva) > 0 Then
                Dim ConnessionBase As ADODB.Connection = New ADODB.Connection
                Dim RecDTB As New ADODB.Recordset

                IPLocale = RestituisciValoreXML("IPLocale")
                CartellaLocale = RestituisciValoreXML("CartellaLocale")

                ConnessionBase.ConnectionString = "Provider=sqloledb;Data Source=" & RestituisciValoreXML("NomeServerSQL") & ";Initial Catalog=" & RestituisciValoreXML("NomeDBSQL") & ";User Id=ABACOAZIENDALE;Password=PASSWORD_DB"
                ConnessionBase.Open()
                Try

                RecDTB = New ADODB.Recordset

                ' The match needs both the VAT number and the source program, so the same company
                ' can have one UTENTI row per product.
                RecDTB.Open("SELECT * FROM UTENTI WHERE PARTITAIVA='" & Replace(PIva, "'", "''") & "' AND PRODOTTO='" & Replace(basModulo.PROGRAMMADIORIGINE, "'", "''") & "'", ConnessionBase, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                If RecDTB.EOF = False Then

                    ' The share path is \\IPLocale\CartellaLocale\NomeDatabase plus a subfolder,
                    ' e.g. IPLocale "SRV", CartellaLocale "Dati" and NomeDatabase "DB1" give
                    ' \\SRV\Dati\DB1\FattureElettroniche. For the enterprise product, \Allegati is
                    ' inserted before FattureElettroniche.
                    Select Case basModulo.PROGRAMMADIORIGINE
                        Case "ENTERPRISE"
                            Path = "\\" & IPLocale & "\" & CartellaLocale & "\" & RecDTB.Fields("NomeDatabase").Value & "\Allegati\FattureElettroniche"

                        Case Else
                            Path = "\\" & IPLocale & "\" & CartellaLocale & "\" & RecDTB.Fields("NomeDatabase").Value & "\FattureElettroniche"
                    End Select

                    ' The server type is fixed to SQL Server and the Connessione setting is
                    ' blanked. Server and database come from the NOMESERVER and NomeDatabasefe
                    ' columns, not NomeDatabase.
                    SaveSetting("FatturaPAUI", "Costanti", "TipoServer", "Microsoft SQL Server")
                    SaveSetting("FatturaPAUI", "Costanti", "Connessione", "")
                    SaveSetting("FatturaPAUI", "Costanti", "NomeServerSQL", RecDTB.Fields("NOMESERVER").Value)
                    SaveSetting("FatturaPAUI", "Costanti", "NomeDBSQL", RecDTB.Fields("NomeDatabasefe").Value)
                    SaveSetting("FatturaPAUI", "Costanti", "CartellaLocale", Path)

                End If
                RecDTB.Close()
                RecDTB = Nothing
                ConnessionBase.Close()
                ConnessionBase = Nothing
                Finally
                    ' These closes only act when an error left the recordset or connection open,
                    ' since the normal path already closed and released them.
                    If RecDTB IsNot Nothing AndAlso RecDTB.State <> ADODB.ObjectStateEnum.adStateClosed Then RecDTB.Close()
                    If ConnessionBase IsNot Nothing AndAlso ConnessionBase.State <> ADODB.ObjectStateEnum.adStateClosed Then ConnessionBase.Close()
                End Try

            End If

        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "RisettaDTB", False)
        Finally
            If Connessione IsNot Nothing AndAlso Connessione.State <> ADODB.ObjectStateEnum.adStateClosed Then Connessione.Close()
        End Try
    End Sub



End Module
