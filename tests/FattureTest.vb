' FatturaPA (003), the invoice: frmFatturadev opened by the hub's "Nuova fattura", its lines
' in frmFTRigheDEV, saving and reopening, the formal check, the FatturaPA file and the attachments.
' As in FatturaPATest, each test runs the program in a child run of itself (xunit console, -method) on a
' new database in a temporary folder named in the registry; the child writes a mark when it reaches its end.
Public Class FattureTest
    ''' <summary>
    ''' Holds the work folder of a child run; it is Nothing in the parent run, so each test body is
    ''' skipped there and only Esegui runs, while in the child the body runs and Esegui returns at
    ''' once.
    ''' </summary>
    Private Shared ReadOnly Lavoro As String = Environment.GetEnvironmentVariable("FATTURAPA_LAVORO")
    ''' <summary>
    ''' Located once per run by climbing from the test binaries' folder; Sqlite3 reads the database
    ''' scripts from its src/Database subfolder.
    ''' </summary>
    Private Shared ReadOnly Cartella003 As String = CercaCartella003()
    ''' <summary>
    ''' A folder under the machine-wide application-data directory, shared by all runs; Esegui
    ''' creates tmp.mdb there only when it is absent, so later runs reuse it.
    ''' </summary>
    Private Shared ReadOnly Comune As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ZallaFen", "FatturaPA")

    ''' <summary>
    ''' Saves the standard two-line invoice, checks what was written, then reopens it by header
    ''' number and checks what the form shows.
    ''' </summary>
    <Fact>
    Public Sub UnaFatturaSalvataSiRiapreConLeRigheIlRiepilogoEITotali()
        If Lavoro IsNot Nothing Then
            Dim f = NuovaFattura()
            Dim n = Salva(f)
            ' sqlite3 prints values as stored, so the numbers are compared as text with decimal
            ' commas.
            Assert.Equal("1", Sql("SELECT NUMERO FROM T_DATIGENERALI WHERE NTESTATA=" & n))
            ' Each summary row is grouped by VAT rate and ordered by NRIGO: Consulenza 2 × 100
            ' less 10% gives 180 taxed at 22% (39.60), and Libro 1 × 50 gives 50 taxed at 4%
            ' (2.00).
            Assert.Equal("22,00|180,00|39,60;4,00|50,00|2,00", Sql("SELECT group_concat(ALIQUOTAIVA || '|' || IMPONIBILEIMPORTO || '|' || IMPOSTA, ';') FROM (SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & n & " ORDER BY NRIGO)"))
            Assert.Equal("SC|10", Sql("SELECT TIPOSCONTO || '|' || PERCENTUALESCONTO FROM R_SCONTIMAGGIORAZIONE WHERE NTESTATA=" & n))
            ' the invoice counter of the year took the number
            Assert.Equal("1", Sql("SELECT ULTIMONREMESSO FROM NUMERATORI"))

            ' NTestata is set before Show so the form loads the saved header rather than starting
            ' a new one.
            Dim g As New FatturaPA.frmFatturadev With {.NTestata = n}
            g.Show()
            Assert.Equal("Beta Spa", Trova(Of Control)(g, "txtRAGIONESOCIALE").Text)
            Assert.Equal("09876543217", Trova(Of Control)(g, "txtPARTITAIVA").Text)
            Assert.Equal("1", Trova(Of Control)(g, "txtNUMERO").Text)
            ' 180 + 39.60 + 50 + 2.00 = 271.60: the document total includes both taxable amounts
            ' and both taxes.
            Assert.Equal("271,60", Trova(Of Control)(g, "txtIMPORTOTOTALEDOCUMENTO").Text)
            Dim linee = Tabella(g, "grLineeControl")
            ' The grids are checked through their bound tables, so the values come from the loaded
            ' data rather than from cell formatting.
            Assert.Equal({"Consulenza|180,00", "Libro|50,00"}, linee.Rows.Cast(Of DataRow).Select(Function(r) r("DESCRIZIONE") & "|" & r("PREZZOTOTALE")))
            Dim riepilogo = Tabella(g, "grRiepilogobsControl")
            Assert.Equal({"22,00|180,00|39,60", "4,00|50,00|2,00"}, riepilogo.Rows.Cast(Of DataRow).Select(Function(r) r("ALIQUOTAIVA") & "|" & r("IMPONIBILEIMPORTO") & "|" & r("IMPOSTA")))
            ' leaving without changes still asks; No leaves the invoice as saved
            Using r As New Risposte("No")
                g.Close()
                Assert.Equal(0, r.Restanti)
            End Using
            ' The stored total is unchanged after the No answer.
            Assert.Equal("271,60", Sql("SELECT IMPORTOTOTALEDOCUMENTO FROM T_DATIGENERALI WHERE NTESTATA=" & n))
            Fine()
        End If
        Esegui(NameOf(UnaFatturaSalvataSiRiapreConLeRigheIlRiepilogoEITotali))
    End Sub

    ''' <summary>
    ''' Works on the line form alone, without an invoice: CaricaRigo with header 0 and row 0
    ''' prepares an empty line, and the company is still needed for its settings.
    ''' </summary>
    <Fact>
    Public Sub IlTotaleDiUnaRigaVieneDaQuantitaPrezzoEScontiInCascata()
        If Lavoro IsNot Nothing Then
            NuovaAzienda()
            Dim riga As New FatturaPA.frmFTRigheDEV
            riga.CaricaRigo(0, 0, False, True, False, "TD01")
            riga.Show()
            Dim sconti = Tabella(riga, "grScontiControl")
            ' Rows added to the bound table reach the grid directly; the percentage and amount
            ' columns are the second and third values.
            sconti.Rows.Add("SC sconto", "10", "")
            sconti.Rows.Add("MG maggiorazione", "", "5,00")
            Trova(Of Control)(riga, "txtPREZZOUNITARIO").Text = "100"
            Trova(Of Control)(riga, "txtQta").Text = "3"
            ' (100 - 10% + 5) x 3
            Assert.Equal("285,00", Trova(Of Control)(riga, "txtPREZZOTOTALE").Text)
            ' no quantity counts as one
            Trova(Of Control)(riga, "txtQta").Text = ""
            ' With no quantity the factor is one: (100 − 10 + 5) × 1 = 95.
            Assert.Equal("95,00", Trova(Of Control)(riga, "txtPREZZOTOTALE").Text)
            riga.Dispose()
            Fine()
        End If
        Esegui(NameOf(IlTotaleDiUnaRigaVieneDaQuantitaPrezzoEScontiInCascata))
    End Sub

    ''' <summary>
    ''' Corrupts a saved line directly in the database, since the line form itself will not save a
    ''' zero rate without nature.
    ''' </summary>
    <Fact>
    Public Sub IlControlloFormaleRifiutaUnaRigaAdAliquotaZeroSenzaNatura()
        If Lavoro IsNot Nothing Then
            Dim f = NuovaFattura()
            Dim n = Salva(f)
            ' a line that reached the invoice without nature (as an import writes it)
            Sql("UPDATE R_DATIBENISERVIZI SET ALIQUOTAIVA='0,00', NATURA='' WHERE NTESTATA=" & n & " AND DESCRIZIONE='Libro'")
            Dim g As New FatturaPA.frmFatturadev With {.NTestata = n}
            g.Show()
            ' The check first asks a question (Yes), then reports its outcome (OK).
            Using r As New Risposte("Yes", "OK")
                Clic(Trova(Of Button)(g, "cmdControlla"))
            End Using
            ' ERRORI is set to −1 when the check fails; the passing test expects 0.
            Assert.Equal("-1", Sql("SELECT ERRORI FROM T_DATIGENERALI WHERE NTESTATA=" & n))
            ' the log of the check is opened for the user (the desktop's opener, see Esegui)
            Attendi(Function() File.Exists(Path.Combine(Lavoro, "aperto")))
            ' The marker file holds the path the program asked the shell to open, so its trimmed
            ' content is the path of the log.
            Dim log = File.ReadAllText(File.ReadAllText(Path.Combine(Lavoro, "aperto")).Trim())
            Assert.Contains("Con aliquota IVA a 0 deve essere presente il campo natura", log)
            ' the line form refuses the same line
            Dim riga As New FatturaPA.frmFTRigheDEV
            ' Row 2 is Libro, the second line inserted by NuovaFattura.
            riga.CaricaRigo(n, 2, False, True, False, "TD01")
            riga.Show()
            Using r As New Risposte("OK")
                Clic(Trova(Of Button)(riga, "cmdOK"))
                ' The single OK is consumed by the refusal message.
                Assert.Equal(0, r.Restanti)
            End Using
            ' The form stays open after the refusal, and the row in the database keeps its zero
            ' rate and empty nature.
            Assert.True(riga.Visible)
            Assert.Equal("0,00|", Sql("SELECT ALIQUOTAIVA || '|' || NATURA FROM R_DATIBENISERVIZI WHERE NTESTATA=" & n & " AND NRIGO=2"))
            Fine()
        End If
        Esegui(NameOf(IlControlloFormaleRifiutaUnaRigaAdAliquotaZeroSenzaNatura))
    End Sub

    ''' <summary>
    ''' The summary rows are checked one by one: a bad first row must fail the check even though the
    ''' second row is valid.
    ''' </summary>
    <Fact>
    Public Sub IlControlloFormaleRifiutaUnRiepilogoErratoAncheSeIlSeguenteEGiusto()
        If Lavoro IsNot Nothing Then
            Dim n = Salva(NuovaFattura())
            ' the first of the two summary rows with its accessory costs in words
            Sql("UPDATE R_DATIRIEPILOGO SET SPESEACCESSORIE='dieci' WHERE NTESTATA=" & n & " AND NRIGO=1")
            ' ControlloFormale is a shared member of a module, so it is reached by reflection and
            ' invoked with no instance; it returns False for the bad row.
            Assert.False(GetType(FatturaPA.frmFatturadev).Assembly.GetType("FatturaPA.basControlli").GetMethod("ControlloFormale").Invoke(Nothing, New Object() {n, "False", "False", False}))
            Assert.Equal("-1", Sql("SELECT ERRORI FROM T_DATIGENERALI WHERE NTESTATA=" & n))
            Fine()
        End If
        Esegui(NameOf(IlControlloFormaleRifiutaUnRiepilogoErratoAncheSeIlSeguenteEGiusto))
    End Sub

    ''' <summary>
    ''' Loads the line without showing the form; the other fields must still come through when unit,
    ''' reference and period are NULL.
    ''' </summary>
    <Fact>
    Public Sub UnaRigaSenzaUnitaNeRiferimentiSiRiapreIntera()
        If Lavoro IsNot Nothing Then
            Dim n = Salva(NuovaFattura())
            ' a line as the integration invoice of a received one writes it: no unit, reference or period
            Sql("UPDATE R_DATIBENISERVIZI SET RIFERIMENTOAMMINISTRAZIONE=NULL, UM=NULL, DATAINIZIOPERIODO=NULL, DATAFINEPERIODO=NULL WHERE NTESTATA=" & n & " AND NRIGO=1")
            Dim riga As New FatturaPA.frmFTRigheDEV
            riga.CaricaRigo(n, 1, False, True, False, "TD01")
            ' The form's quantity text is compared with the raw value sqlite3 prints, so both use
            ' the same formatting.
            Assert.Equal(Sql("SELECT QTA FROM R_DATIBENISERVIZI WHERE NTESTATA=" & n & " AND NRIGO=1"), Trova(Of Control)(riga, "txtQta").Text)
            ' The one row is the 10% discount of Consulenza, which survives the NULL fields.
            Assert.Equal(1, Tabella(riga, "grScontiControl").Rows.Count)
            riga.Dispose()
            Fine()
        End If
        Esegui(NameOf(UnaRigaSenzaUnitaNeRiferimentiSiRiapreIntera))
    End Sub

    <Fact>
    Public Sub IlFileXmlDiUnaFatturaSalvataNePortaNumeroPartiRigheETotali()
        If Lavoro IsNot Nothing Then
            Dim f = NuovaFattura()
            Dim n = Salva(f)
            ' the formal check of the reopened invoice passes ("Controllo superato")
            Dim g As New FatturaPA.frmFatturadev With {.NTestata = n}
            g.Show()
            ' Answers in order: Yes and OK for the check (leaving one), then No for the question
            ' on closing.
            Using r As New Risposte("Yes", "OK", "No")
                Clic(Trova(Of Button)(g, "cmdControlla"))
                Assert.Equal(1, r.Restanti)
                g.Close()
                Assert.Equal(0, r.Restanti)
            End Using
            Assert.Equal("0", Sql("SELECT ERRORI FROM T_DATIGENERALI WHERE NTESTATA=" & n))
            ' as the list of issued invoices makes it, with its preview; a file that does not validate would be told in a dialog
            Using r As New Risposte("OK")
                ' The header number, a Long zero and three flags are passed as given; the single
                ' OK answer must remain unused, which shows that no validation dialog appeared.
                GetType(FatturaPA.frmFatturadev).Assembly.GetType("FatturaPA.basModulo").GetMethod("CreaFileXML").Invoke(Nothing, New Object() {n, 0L, True, False, False})
                Assert.Equal(1, r.Restanti)
            End Using
            ' Making the file also opens exactly one preview form, and it is closed here so that
            ' no form remains open.
            Application.OpenForms.OfType(Of clsAnteprimaStampa.frmAnteprima).Single().Close()
            ' the send progressive follows the company's counter (41) and names the file
            Assert.Equal("42", Sql("SELECT PROGRESSIVOINVIO FROM T_DATIGENERALI WHERE NTESTATA=" & n))
            Dim nome = Sql("SELECT NOMEFILEXML FROM FILECREATI WHERE PROGRESSIVOINVIO=42")
            ' The name joins IT and the company's code with the progressive padded to five digits.
            Assert.Equal("IT01234567897_00042.xml", nome)
            Dim file = Directory.GetFiles(Lavoro, nome, SearchOption.AllDirectories).Single()
            Dim x As New Xml.XmlDocument
            x.Load(file)
            ' Returns the inner text of every node matching the path anywhere in the file, in
            ' document order; that is why supplier and customer come out as a pair.
            Dim v = Function(p As String) x.SelectNodes("//" & p).Cast(Of Xml.XmlNode).Select(Function(e) e.InnerText).ToArray()
            Assert.Equal({"1"}, v("DatiGeneraliDocumento/Numero"))
            Assert.Equal({"01234567897", "09876543217"}, v("IdFiscaleIVA/IdCodice"))
            Assert.Equal({"Rossi Forniture srl", "Beta Spa"}, v("Anagrafica/Denominazione"))
            Assert.Equal({"Consulenza", "Libro"}, v("DettaglioLinee/Descrizione"))
            ' The XML uses decimal points where the database stores commas.
            Assert.Equal({"180.00", "50.00"}, v("DettaglioLinee/PrezzoTotale"))
            Assert.Equal({"10.00"}, v("DettaglioLinee/ScontoMaggiorazione/Percentuale"))
            ' Only one Ritenuta element appears, because only Consulenza was flagged.
            Assert.Equal({"SI"}, v("DettaglioLinee/Ritenuta"))
            ' the line reopened shows it subject to withholding
            Dim riga As New FatturaPA.frmFTRigheDEV
            riga.CaricaRigo(n, 1, False, True, False, "TD01")
            Assert.True(Trova(Of CheckBox)(riga, "chkRITENUTA").Checked)
            Assert.Equal({"180.00", "50.00"}, v("DatiRiepilogo/ImponibileImporto"))
            Assert.Equal({"39.60", "2.00"}, v("DatiRiepilogo/Imposta"))
            Assert.Equal({"271.60"}, v("ImportoTotaleDocumento"))
            Fine()
        End If
        Esegui(NameOf(IlFileXmlDiUnaFatturaSalvataNePortaNumeroPartiRigheETotali))
    End Sub

    ''' <summary>
    ''' Adds an attachment by simulating a file drop, saves, then deletes the attachment from the
    ''' reopened invoice and saves again.
    ''' </summary>
    <Fact>
    Public Sub UnAllegatoSiAggiungeESiElimina()
        If Lavoro IsNot Nothing Then
            Dim f = NuovaFattura()
            Dim documento = Path.Combine(Lavoro, "contratto.pdf")
            ' Only the file's presence and name are checked, so a minimal PDF header is enough as
            ' content.
            File.WriteAllText(documento, "%PDF-1.4")
            Dim allegati = Trova(Of Control)(f, "AllegatiDoc")
            Dim lista = Trova(Of ListView)(allegati, "ListView2")
            ' a file dropped on the list is copied among the attachments
            Dim dati As New DataObject(DataFormats.FileDrop, New String() {documento})
            ' The list's private drop handler is called directly with a file-drop payload, as the
            ' list would receive it from a real drag.
            allegati.GetType().GetMethod("ListViewDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(allegati, New Object() {lista, New DragEventArgs(dati, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
            Assert.Equal({"contratto.pdf"}, lista.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Dim n = Salva(f)
            Assert.Equal("contratto.pdf", Sql("SELECT NOMEFILE FROM ALLEGATIDOC WHERE NTESTATA=" & n))
            ' The program keeps its own copy elsewhere under the work folder; the copy is the only
            ' match other than the source file.
            Dim copia = Directory.GetFiles(Lavoro, "contratto.pdf", SearchOption.AllDirectories).Single(Function(p) p <> documento)

            Dim g As New FatturaPA.frmFatturadev With {.NTestata = n}
            g.Show()
            allegati = Trova(Of Control)(g, "AllegatiDoc")
            lista = Trova(Of ListView)(allegati, "ListView2")
            Assert.Equal(1, lista.Items.Count)
            lista.Items(0).Selected = True
            Using r As New Risposte("Yes")
                Clic(Trova(Of Button)(allegati, "cmdElimina"))
                Assert.Equal(0, r.Restanti)
            End Using
            Assert.Equal(0, lista.Items.Count)
            Assert.False(File.Exists(copia))
            ' Deletion moves the copy into a CESTINO folder beside it instead of erasing it.
            Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(copia), "CESTINO", "contratto.pdf")))
            Salva(g)
            ' The second save removes the attachment's record as well.
            Assert.Equal("0", Sql("SELECT COUNT(*) FROM ALLEGATIDOC"))
            Fine()
        End If
        Esegui(NameOf(UnAllegatoSiAggiungeESiElimina))
    End Sub

    <Fact>
    Public Sub UnoScontoAggiuntoColDoppioClicRicalcolaLaRiga()
        ' cmdInserisciL shows the line form as a dialog and blocks until it closes, so the form is
        ' driven from a WinForms timer whose ticks still run inside the dialog's message loop.
        If Lavoro IsNot Nothing Then
            Fattura()
            Dim totale = ""
            Dim orologio As New Timer With {.Interval = 100}
            AddHandler orologio.Tick, Sub()
                                          ' The timer keeps ticking until a visible line form
                                          ' exists, then stops itself so that it acts only once.
                                          Dim r = Application.OpenForms.OfType(Of FatturaPA.frmFTRigheDEV).FirstOrDefault(Function(x) x.Visible)
                                          If r Is Nothing Then Return
                                          orologio.Stop()
                                          Trova(Of Control)(r, "txtPREZZOUNITARIO").Text = "100"
                                          ' a double click on the empty discounts adds a row (AddNewRow); 10 is typed in its percentage and posted as Enter does
                                          Dim g As DataGridView = CObj(Trova(Of Control)(r, "grScontiControl")).InnerGrid
                                          ' The double click lands near the bottom of the empty
                                          ' grid, below any existing rows.
                                          Mouse(g, New Drawing.Point(10, g.Height - 10), True)
                                          g.CurrentCell = g.Rows(0).Cells(g.Columns.Cast(Of DataGridViewColumn).Single(Function(c) c.DataPropertyName = "PERCENTUALESCONTO").Index)
                                          g.BeginEdit(True)
                                          g.EditingControl.Text = "10"
                                          g.EndEdit()
                                          ' The total is read before closing, because the form is
                                          ' gone once Clic returns; No answers the question on
                                          ' closing without saving.
                                          totale = Trova(Of Control)(r, "txtPREZZOTOTALE").Text
                                          Using n As New Risposte("No")
                                              r.Close()
                                          End Using
                                      End Sub
            orologio.Start()
            Clic(Trova(Of Button)(Application.OpenForms.OfType(Of FatturaPA.frmFatturadev).Single(), "cmdInserisciL"))
            orologio.Dispose()
            ' 100 less 10% with no quantity gives 90.
            Assert.Equal("90,00", totale)
            Fine()
        End If
        Esegui(NameOf(UnoScontoAggiuntoColDoppioClicRicalcolaLaRiga))
    End Sub

    <Fact>
    Public Sub UnaRigaDiCassaSiEliminaColSuoPulsante()
        If Lavoro IsNot Nothing Then
            Dim g As DataGridView = CObj(Trova(Of Control)(Fattura(), "grCassapControl")).InnerGrid
            ' The grid's tabs are brought forward first, so it is laid out and its cell rectangles
            ' are real.
            Mostra(g)
            ' a double click adds a row; a click on the button of its last cell deletes it, once confirmed
            Mouse(g, New Drawing.Point(10, g.Height - 10), True)
            Assert.Equal(1, g.Rows.Count)
            ' The button is in the last visible column of the only row; clicking 3 pixels inside
            ' its right edge and 5 below its top hits it.
            Dim pulsante = g.GetCellDisplayRectangle(g.Columns.Cast(Of DataGridViewColumn).Last(Function(c) c.Visible).Index, 0, False)
            Using r As New Risposte("Yes")
                Mouse(g, New Drawing.Point(pulsante.Right - 3, pulsante.Top + 5))
                ' The confirmation comes after the click is handled, so the test polls until the
                ' Yes is used rather than checking at once.
                Attendi(Function() r.Restanti = 0)
            End Using
            Assert.Equal(0, g.Rows.Count)
            Fine()
        End If
        Esegui(NameOf(UnaRigaDiCassaSiEliminaColSuoPulsante))
    End Sub

    <Fact>
    Public Sub NegliScontiInvioEIlPulsanteDiRigaNonLascianoRigheVuote()
        ' Records three counts after each step — grid rows including the new-row line, bound table
        ' rows, and line total — to show that Enter and the row buttons never leave an empty
        ' discount row.
        If Lavoro IsNot Nothing Then
            Fattura()
            Dim visti As New List(Of String)
            Dim orologio As New Timer With {.Interval = 100}
            AddHandler orologio.Tick, Sub()
                                          Dim r = Application.OpenForms.OfType(Of FatturaPA.frmFTRigheDEV).FirstOrDefault(Function(x) x.Visible)
                                          If r Is Nothing Then Return
                                          orologio.Stop()
                                          For Each v In {"txtDESCRIZIONE=Prova", "txtQta=2", "txtPREZZOUNITARIO=100", "txtALIQUOTAIVA=22"}
                                              Trova(Of Control)(r, v.Split("="c)(0)).Text = v.Split("="c)(1)
                                          Next
                                          Dim g As DataGridView = CObj(Trova(Of Control)(r, "grScontiControl")).InnerGrid
                                          Dim stato = Sub() visti.Add(g.Rows.Count & "|" & Tabella(r, "grScontiControl").Rows.Count & "|" & Trova(Of Control)(r, "txtPREZZOTOTALE").Text)
                                          ' two rows added by double clicks, each typed and its cells ended by Enter
                                          For Each sconto In {"SC|10", "MG|5"}
                                              Mouse(g, New Drawing.Point(10, g.Height - 10), True)
                                              For Each c In {"TIPOSCONTO", "PERCENTUALESCONTO"}
                                                  g.CurrentCell = g.CurrentRow.Cells(g.Columns.Cast(Of DataGridViewColumn).Single(Function(x) x.DataPropertyName = c).Index)
                                                  g.BeginEdit(True)
                                                  g.EditingControl.Text = sconto.Split("|"c)(If(c = "TIPOSCONTO", 0, 1))
                                                  ' 0x100 is the key-down message; handing Enter to
                                                  ' PreProcessMessage ends the cell edit as a real key
                                                  ' press would.
                                                  g.EditingControl.PreProcessMessage(Message.Create(g.EditingControl.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero))
                                              Next
                                          Next
                                          ' Both rows are in: 100 less 10% is 90, plus 5% is
                                          ' 94.50, times 2 is 189 (three grid rows, two table
                                          ' rows).
                                          stato()
                                          ' the row button of the MG row, then twice of the new row below the SC row; then a click into
                                          ' the new row and one back on the SC row, nothing typed
                                          For Each cella In {"3|1", "3|1", "3|1", "0|1 0|0"}
                                              For Each c In cella.Split(" "c)
                                                  Dim rettangolo = g.GetCellDisplayRectangle(CInt(c.Split("|"c)(0)), CInt(c.Split("|"c)(1)), False)
                                                  Mouse(g, New Drawing.Point(rettangolo.Right - 3, rettangolo.Top + 5))
                                                  ' Several DoEvents passes let any work the click
                                                  ' posted finish before the state is recorded.
                                                  For j = 1 To 10
                                                      Application.DoEvents()
                                                  Next
                                              Next
                                              stato()
                                          Next
                                          Clic(Trova(Of Button)(r, "cmdOK"))
                                      End Sub
            orologio.Start()
            Clic(Trova(Of Button)(Application.OpenForms.OfType(Of FatturaPA.frmFatturadev).Single(), "cmdInserisciL"))
            orologio.Dispose()
            ' grid rows (with the new row) | table rows | line total
            Assert.Equal({"3|2|189,00", "2|1|180,00", "2|1|180,00", "2|1|180,00", "2|1|180,00"}, visti)
            Assert.Equal("SC|10", Sql("SELECT group_concat(TIPOSCONTO || '|' || PERCENTUALESCONTO) FROM R_SCONTIMAGGIORAZIONE"))
            Fine()
        End If
        Esegui(NameOf(NegliScontiInvioEIlPulsanteDiRigaNonLascianoRigheVuote))
    End Sub

    ' --- the jobs the tests share ---

    ''' <summary>The program up to the hub with one company, its "Nuova fattura" open.</summary>
    Private Shared Function Fattura() As Form
        Dim hub = NuovaAzienda()
        Clic(Trova(Of Button)(hub, "cmdNuovaF"))
        Dim f As Form = Nothing
        Attendi(Function()
                    f = Application.OpenForms.OfType(Of FatturaPA.frmFatturadev).FirstOrDefault(Function(x) x.Visible)
                    Return f IsNot Nothing
                End Function)
        Return f
    End Function

    ''' <summary>A click (or a double click) of the left button as Mono's X driver hands it to the control's WndProc.</summary>
    Private Shared Sub Mouse(c As Control, p As Drawing.Point, Optional doppio As Boolean = False)
        ' WndProc is protected, so it is invoked by reflection, passing the messages straight to
        ' the control without a real input device.
        Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' 0x201 and 0x202 are left button down and up; a double click is down, up, double-click,
        ' up.
        For Each m In If(doppio, {&H201, &H202, &H203, &H202}, {&H201, &H202})
            ' wParam is 1 while the button is held and 0 on release; lParam packs Y in the high
            ' word and X in the low word, e.g. (10, 90) becomes 90 × 65536 + 10 = 5898250.
            wndProc.Invoke(c, {Message.Create(c.Handle, m, New IntPtr(If(m = &H202, 0, 1)), New IntPtr(p.Y << 16 Or p.X))})
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>The program up to the hub with one company (send progressive 41), its "Nuova fattura" open.</summary>
    Private Shared Function NuovaFattura() As Form
        Dim f = Fattura()
        ' the customer of an earlier invoice, picked in the search of the customer's name
        Sql("INSERT INTO T_CESSIONARIO (CODICEAZ, NTESTATA, PROGRESSIVOINVIO, RAGIONESOCIALE, NOME, COGNOME, PARTITAIVA, CODICEFISCALE, INDIRIZZO, NUMEROCIVICO, CAP, COMUNE, PROVINCIA, NAZIONE, CODICEDESTINATARIOPA, CODEORI, PEC) " &
            "SELECT CODICEAZ, 0, 0, 'Beta Spa', '', '', '09876543217', '09876543217', 'Via Milano', '2', '20100', 'Milano', 'MI', 'IT', 'ABC1234', '', '' FROM AZIENDE")
        Dim scelto = False
        Dim orologio As New Timer With {.Interval = 100}
        AddHandler orologio.Tick, Sub()
                                      Dim r = Application.OpenForms.OfType(Of FatturaPA.frmRicerca).FirstOrDefault(Function(x) x.Visible)
                                      If r Is Nothing Then Return
                                      orologio.Stop()
                                      ' Records whether the search listed exactly the one customer
                                      ' before confirming it.
                                      scelto = Tabella(r, "GridListaControl").Rows.Count = 1
                                      Clic(Trova(Of Button)(r, "cmdOk"))
                                  End Sub
        orologio.Start()
        ' The name field is a button-edit control; its button opens the customer search as a
        ' dialog, driven by the timer above.
        CObj(Trova(Of Control)(f, "txtRAGIONESOCIALE")).PerformButtonClick()
        orologio.Dispose()
        Assert.True(scelto, "la ricerca non ha mostrato il cliente")
        ' The recipient code is filled from the chosen customer's record.
        Assert.Equal("ABC1234", Trova(Of Control)(f, "txtCodiceUffAmm").Text)
        ' two lines with different VAT rates, the first with a 10% discount and subject to withholding
        Linea(f, "Consulenza", "2", "100", "22", "10", True)
        Linea(f, "Libro", "1", "50", "4", Nothing)
        Return f
    End Function

    ''' <summary>Inserisci linea: the line form opens as a dialog; it is filled and confirmed.</summary>
    Private Shared Sub Linea(f As Form, descrizione As String, qta As String, prezzo As String, aliquota As String, sconto As String, Optional ritenuta As Boolean = False)
        ' The flag shows the timer found the dialog; if the dialog never opens, Clic returns at
        ' once with the flag still False.
        Dim fatto = False
        Dim orologio As New Timer With {.Interval = 100}
        AddHandler orologio.Tick, Sub()
                                      Dim r = Application.OpenForms.OfType(Of FatturaPA.frmFTRigheDEV).FirstOrDefault(Function(x) x.Visible)
                                      If r Is Nothing Then Return
                                      orologio.Stop()
                                      Trova(Of Control)(r, "txtDESCRIZIONE").Text = descrizione
                                      Trova(Of Control)(r, "txtQta").Text = qta
                                      Trova(Of Control)(r, "txtPREZZOUNITARIO").Text = prezzo
                                      Trova(Of Control)(r, "txtALIQUOTAIVA").Text = aliquota
                                      ' A discount row is added only when a percentage is given;
                                      ' the type text starts with the code SC.
                                      If sconto IsNot Nothing Then Tabella(r, "grScontiControl").Rows.Add("SC sconto", sconto, "")
                                      Trova(Of CheckBox)(r, "chkRITENUTA").Checked = ritenuta
                                      Clic(Trova(Of Button)(r, "cmdOK"))
                                      fatto = True
                                  End Sub
        orologio.Start()
        Clic(Trova(Of Button)(f, "cmdInserisciL"))
        orologio.Dispose()
        Assert.True(fatto, "la riga non si è aperta")
    End Sub

    ''' <summary>Salva ed esci; returns the invoice's header number.</summary>
    Private Shared Function Salva(f As Form) As Long
        ' No answers are queued; Visti being empty proves that saving asked nothing.
        Using r As New Risposte()
            Clic(Trova(Of Button)(f, "cmdSalva"))
            Assert.Empty(r.Visti)
        End Using
        Assert.False(f.Visible, "la fattura non si è chiusa")
        ' NTestata is read after the save, when it holds the header number the save assigned.
        Return CType(f, FatturaPA.frmFatturadev).NTestata
    End Function

    ''' <summary>A click as a user makes it: the tabs holding the button are brought forward first.</summary>
    Private Shared Sub Clic(b As Button)
        Mostra(b)
        b.PerformClick()
    End Sub

    Private Shared Sub Mostra(c As Control)
        ' Every TabPage among the ancestors is selected in its TabControl, so nested tabs are all
        ' brought forward.
        Do While c.Parent IsNot Nothing
            Dim pagina = TryCast(c, TabPage)
            If pagina IsNot Nothing Then CType(pagina.Parent, TabControl).SelectedTab = pagina
            c = c.Parent
        Loop
        Application.DoEvents()
    End Sub

    Private Shared Function Tabella(f As Control, griglia As String) As DataTable
        Dim g As Object = Trova(Of Control)(f, griglia)
        ' The grid is bound to a table of a DataSet through DataMember, reached late-bound; rows
        ' added to the returned table show in the grid.
        Return g.DataSource.Tables(g.DataMember)
    End Function

    ''' <summary>The start up to the hub and one company made with Crea Nuova Azienda.</summary>
    Private Shared Function NuovaAzienda() As Form
        ' A one-shot thread-pool timer fires after 40 seconds even while the UI thread is blocked
        ' in a modal dialog. It writes the open forms, with the texts of any modal one, and exits
        ' with code 3, which the parent reports as a failure.
        Guardia = New Threading.Timer(Sub()
                                          Console.Error.WriteLine("bloccato; finestre: " & String.Join(" / ", Application.OpenForms.Cast(Of Form).Select(Function(x) x.GetType().Name & ":" & x.Text & " " & If(x.Modal, String.Join(" ", Testi(x)), ""))))
                                          Environment.Exit(3)
                                      End Sub, Nothing, 40000, Threading.Timeout.Infinite)
        ' The settings go to the registry under the child's own HOME, telling the program where
        ' its database and local folder are.
        SaveSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        SaveSetting("FatturaPAUI", "Costanti", "Connessione", Lavoro & "\Dati.mdb")
        SaveSetting("FatturaPAUI", "Costanti", "CartellaLocale", Lavoro)
        Dim avvio As New FatturaPA.frmStartNew
        avvio.Show()
        Dim hub As Form = Nothing
        Attendi(Function()
                    hub = Application.OpenForms.OfType(Of FatturaPA.frmInputAzienda).FirstOrDefault(Function(x) x.Visible)
                    Return hub IsNot Nothing
                End Function)
        Dim orologio As New Timer With {.Interval = 100}
        AddHandler orologio.Tick, Sub()
                                      Dim a = Application.OpenForms.OfType(Of FatturaPA.frmAziendaCedente).FirstOrDefault(Function(x) x.Visible)
                                      If a Is Nothing Then Return
                                      orologio.Stop()
                                      For Each v In {"txtRAGIONESOCIALE=Rossi Forniture srl", "txtPARTITAIVA=01234567897", "txtCODICEFISCALE=01234567897", "txtINDIRIZZO=Via Roma",
                                                     "txtNUMEROCIVICO=12", "txtCAP=00100", "txtCOMUNE=ROMA", "txtPROVINCIA=RM", "txtNAZIONE=IT", "txtIDCodice=01234567897", "txtProgressivoInvio=41"}
                                          Trova(Of Control)(a, v.Split("="c)(0)).Text = v.Split("="c)(1)
                                      Next
                                      CObj(Trova(Of Control)(a, "cmbRegimeFiscale")).EditValue = "RF01"
                                      Clic(Trova(Of Button)(a, "cmdCambioAzienda"))
                                  End Sub
        orologio.Start()
        ' cmdCreaNuova opens the company form as a dialog; the timer fills it in and confirms it,
        ' and the hub is returned afterwards.
        Clic(Trova(Of Button)(hub, "cmdCreaNuova"))
        orologio.Dispose()
        Return hub
    End Function

    ''' <summary>
    ''' Set by NuovaAzienda in each child run; keeping the reference holds the watchdog alive.
    ''' </summary>
    Private Shared Guardia As Threading.Timer

    Private Shared Function Testi(c As Control) As IEnumerable(Of String)
        ' Collects the non-empty texts of all nested controls, depth first, for the watchdog's
        ' report.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x.Text}.Concat(Testi(x))).Where(Function(t) t <> "")
    End Function

    Private Shared Sub Attendi(condizione As Func(Of Boolean))
        ' Polls every 20 ms, pumping messages between polls, and fails after 60 seconds with the
        ' list of open forms.
        Dim limite = Now.AddSeconds(60)
        Do Until condizione()
            Assert.True(Now < limite, "tempo scaduto; finestre: " & String.Join(" / ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name & ":" & f.Text)))
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Shared Function Trova(Of T As Control)(f As Control, nome As String) As T
        ' Searches all descendants and takes the first control with the name; LINQ's First throws
        ' when none matches.
        Return DirectCast(f.Controls.Find(nome, True).First(), T)
    End Function

    ' Reads (and, for the set-up of a case, writes) the test's database with sqlite3.
    Private Shared Function Sql(query As String) As String
        ' The query is passed as one quoted argument; sqlite3 prints one row per line, separating
        ' columns with |, and the output is trimmed.
        Dim psi As New Diagnostics.ProcessStartInfo("sqlite3", """" & Path.Combine(Lavoro, "Dati.mdb") & """ """ & query & """") With {.RedirectStandardOutput = True, .UseShellExecute = False}
        Using p = Diagnostics.Process.Start(psi)
            Dim s = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
            Return s
        End Using
    End Function

    Private Shared Sub Fine()
        ' The empty file is the mark that Esegui requires alongside a passing run.
        File.WriteAllText(Path.Combine(Lavoro, "fine"), "")
    End Sub

    ' The parent: a new database where the registry will name it, tmp.mdb where the program copies it from, then the
    ' child run of the test.
    Private Shared Sub Esegui(test As String)
        ' In the child, Lavoro is set and the body has already run, so there is nothing more to
        ' do.
        If Lavoro IsNot Nothing Then Return
        ' A unique folder per test, so parallel or repeated runs never share a database.
        Dim dati = Path.Combine(Path.GetTempPath(), "fatture" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dati)
        Sqlite3(Path.Combine(dati, "Dati.mdb"), "Dati.sql")
        If Not File.Exists(Path.Combine(Comune, "tmp.mdb")) Then
            Directory.CreateDirectory(Comune)
            Sqlite3(Path.Combine(Comune, "tmp.mdb"), "Tmp.sql")
        End If
        ' Starts the same runner executable again, via mono, on this assembly, limited to the one
        ' test by its full name.
        Dim psi As New Diagnostics.ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -noshadow -method ""{2}.{3}""",
            Environment.GetCommandLineArgs()(0), GetType(FattureTest).Assembly.Location, GetType(FattureTest).FullName, test))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("FATTURAPA_LAVORO") = dati
        ' its own HOME: a registry and a licence file (none) that the other tests don't touch
        psi.EnvironmentVariables("HOME") = Directory.CreateDirectory(Path.Combine(dati, "home")).FullName
        ' The desktop's file opener, which Mono runs for a file opened through the shell: it notes the file opened.
        Dim apri = Path.Combine(dati, "bin")
        Directory.CreateDirectory(apri)
        File.WriteAllText(Path.Combine(apri, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & Path.Combine(dati, "aperto") & """" & vbLf)
        Diagnostics.Process.Start("chmod", "+x """ & Path.Combine(apri, "xdg-open") & """").WaitForExit()
        ' The folder holding the fake xdg-open comes first in PATH, so it is found before the
        ' system's.
        psi.EnvironmentVariables("PATH") = apri & ":" & Environment.GetEnvironmentVariable("PATH")
        Using p = Diagnostics.Process.Start(psi)
            ' Both streams are read asynchronously so that neither pipe fills and blocks the child
            ' while the parent waits.
            Dim errori = p.StandardError.ReadToEndAsync()
            Dim uscita = p.StandardOutput.ReadToEndAsync()
            ' After 200 seconds the child is killed; the second wait ensures the exit code can be
            ' read.
            If Not p.WaitForExit(200000) Then p.Kill()
            p.WaitForExit()
            ' a child that reached its end mark with no failed assertion and then did not end (Mono may hang unloading the
            ' test domain) was stopped: it passed
            Assert.True((p.ExitCode = 0 OrElse Not uscita.Result.Contains("[FAIL]")) AndAlso File.Exists(Path.Combine(dati, "fine")), test & ": " & uscita.Result & errori.Result)
        End Using
    End Sub

    Private Shared Function CercaCartella003() As String
        ' Climbs parent by parent from the binaries' folder until it finds a 003_FatturaPA folder.
        Dim d = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until Directory.Exists(Path.Combine(d.FullName, "003_FatturaPA"))
            d = d.Parent
        Loop
        Return Path.Combine(d.FullName, "003_FatturaPA")
    End Function

    Private Shared Sub Sqlite3(file As String, script As String)
        ' The script is fed to sqlite3 on standard input and stdin is then closed, which ends the
        ' session and leaves the database file built.
        Dim psi As New Diagnostics.ProcessStartInfo("sqlite3", """" & file & """") With {.RedirectStandardInput = True, .UseShellExecute = False}
        Using p = Diagnostics.Process.Start(psi)
            p.StandardInput.Write(IO.File.ReadAllText(Path.Combine(Cartella003, "src", "Database", script)))
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
    End Sub
End Class
