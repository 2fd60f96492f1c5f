' Fills the invoice form's drop-down lists with fixed code tables and with currency codes read
' from the database, all inside the single routine RiempiCombo. Editor combos get items whose
' description is the visible text and whose value is the short code. Grid combos get plain
' strings, so a grid cell holds the whole text with the code prefix included. Several lists are
' built by copying a list that was filled earlier, so the order of the steps matters. Any
' exception ends the routine and goes to GestioneErroreNet.
Imports ADODB
Imports DevExpress.XtraEditors.Controls
Imports GestioneErrorePA

Partial Public Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Builds the lists top to bottom in one pass. The editor lists and grCassapCombo0 are cleared
    ''' before they are refilled. grCassapCombo1, grbRiepilogobsCombo0, grScontiCombo0 and both
    ''' grPagamento lists are only appended to, so running the routine a second time doubles their
    ''' entries while the other lists come out the same.
    ''' </summary>
    Private Sub RiempiCombo()
        ' One Try covers every step. An exception in any step, such as a database error in the
        ' currency query, skips all the lists after it and leaves those editors empty. Only the
        ' exception's message is passed on to the error handler.
        Try

            Dim Rs As New Recordset
            ' Items.Add(description, value, imageIndex) keeps the visible text apart from the
            ' short code. Picking "TD04 nota di credito" gives the editor the value "TD04". The
            ' trailing 0 is the image index, and every entry in this routine uses that same index.
            cmbTipoDoc.Properties.Items.Clear()
            ' Unlike most lists in this routine, index 0 here is a real document type and not a
            ' blank placeholder.
            cmbTipoDoc.Properties.Items.Add("TD01 fattura", "TD01", 0)
            cmbTipoDoc.Properties.Items.Add("TD02 acconto/anticipo su fattura", "TD02", 0)
            cmbTipoDoc.Properties.Items.Add("TD03 acconto/anticipo su parcella", "TD03", 0)
            cmbTipoDoc.Properties.Items.Add("TD04 nota di credito", "TD04", 0)
            cmbTipoDoc.Properties.Items.Add("TD05 nota di debito", "TD05", 0)
            cmbTipoDoc.Properties.Items.Add("TD06 parcella", "TD06", 0)
            cmbTipoDoc.Properties.Items.Add("TD07 fattura semplificata", "TD07", 0)
            cmbTipoDoc.Properties.Items.Add("TD08 nota di credito semplificata", "TD08", 0)
            cmbTipoDoc.Properties.Items.Add("TD09 nota di debito semplificata", "TD09", 0)
            'AGGIUNTI DA VERSIONE 1.2

            cmbTipoDoc.Properties.Items.Add("TD16 integrazione fattura reverse charge interno", "TD16", 0)
            ' The codes jump from TD09 to TD16, so a code's number does not match its position in
            ' the list. TD16 is at index 9, and TD17 on this line is at index 10. Look items up by
            ' value, not by index.
            cmbTipoDoc.Properties.Items.Add("TD17 integrazione / autofattura per acquisto servizi dall'estero", "TD17", 0)
            cmbTipoDoc.Properties.Items.Add("TD18 integrazione per acquisto di beni intracomunitari", "TD18", 0)
            cmbTipoDoc.Properties.Items.Add("TD19 integrazione / autofattura per acquisto di beni ex art.17 c.2 DPR 633/72", "TD19", 0)
            cmbTipoDoc.Properties.Items.Add("TD20 Autofattura per regolarizzazione e integrazione delle fatture (ex art. 6 c.9-bis d.lgs. 471/97 o art. 46 c.5 d.l. 331/93)", "TD20", 0)
            cmbTipoDoc.Properties.Items.Add("TD21 autofattura per splafonamento", "TD21", 0)
            cmbTipoDoc.Properties.Items.Add("TD22 estrazione beni da Deposito IVA", "TD22", 0)
            cmbTipoDoc.Properties.Items.Add("TD23 estrazione beni da Deposito IVA con versamento dell'IVA", "TD23", 0)
            cmbTipoDoc.Properties.Items.Add("TD24 fattura differita di cui all'art. 21, comma 4, terzo periodo lett. a) DPR 633/72", "TD24", 0)
            cmbTipoDoc.Properties.Items.Add("TD25 fattura differita di cui all'art. 21, comma 4, terzo periodo lett. b) DPR 633/72", "TD25", 0)

            cmbTipoDoc.Properties.Items.Add("TD26 cessione di beni ammortizzabili e per passaggi interni (ex art.36 DPR 633/72)", "TD26", 0)
            cmbTipoDoc.Properties.Items.Add("TD27 fattura per autoconsumo o per cessioni gratuite senza rivalsa", "TD27", 0)
            cmbTipoDoc.Properties.Items.Add("TD28 acquisti da San Marino con IVA (fattura cartacea)", "TD28", 0)
            'AGGIUNTO TD29 DA VERSIONE 1.9 del 17/01/2023
            cmbTipoDoc.Properties.Items.Add("TD29 Comunicazione per omessa o irregolare fatturazione (art. 6, comma 8, D.Lgs. 471/97)", "TD29", 0)
            ' Index 0 is TD01, so a new form starts with that document type chosen instead of an
            ' empty choice.
            cmbTipoDoc.SelectedIndex = 0


            ' cmbTIPODOC2 is built by copying cmbTipoDoc rather than from its own literal list, so
            ' a type added above appears in both editors. This copy must stay after cmbTipoDoc is
            ' filled, or it would copy an empty list.
            cmbTIPODOC2.Properties.Items.Clear()
            For I As Integer = 0 To cmbTipoDoc.Properties.Items.Count - 1
                cmbTIPODOC2.Properties.Items.Add(cmbTipoDoc.Properties.Items(I).Description, CType(cmbTipoDoc.Properties.Items(I), ComboBoxItem).Value, 0)
            Next I
            ' Both document-type editors start on the same first entry, TD01.
            cmbTIPODOC2.SelectedIndex = 0


            ' This is the payment-reason list. Entry 0 has an empty description and an empty
            ' value, so the selection of index 0 below means no reason is chosen and the editor's
            ' value is "".
            cmbCAUSALEPAGAMENTO.Properties.Items.Clear()
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("", "", 0)
            ' Some codes further down have two characters (L1, M1, M2, O1, V1, V2, ZO). The item
            ' value holds the exact code, so reading the value is more reliable than taking the
            ' first letter of the description.
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("A prestazioni di lavoro autonomo rientranti nell’esercizio di arte o professione abituale;", "A", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("B utilizzazione economica, da parte dell’autore o dell’inventore, di opere dell’ingegno, di brevetti industriali e di processi, formule o informazioni relativi ad esperienze acquisite in campo industriale, commerciale o scientifico;", "B", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("C utili derivanti da contratti di associazione in partecipazione e da contratti di cointeressenza, quando l’apporto è costituito esclusivamente dalla prestazione di lavoro;", "C", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("D utili spettanti ai soci promotori ed ai soci fondatori delle società di capitali;", "D", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("E levata di protesti cambiari da parte dei segretari comunali;", "E", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("F prestazioni rese dagli sportivi con contratto di lavoro autonomo;", "F", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("G indennità corrisposte per la cessazione di attività sportiva professionale;", "G", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("H indennità corrisposte per la cessazione dei rapporti di agenzia delle persone fisiche e delle società di persone con esclusione delle somme maturate entro il 31 dicembre 2003, già imputate per competenza e tassate come reddito d’impresa;", "H", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("I indennità corrisposte per la cessazione da funzioni notarili;", "I", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("J compensi corrisposti ai raccoglitori occasionali di tartufi non identificati ai fini dell’imposta sul valore aggiunto, in relazione alla cessione di tartufi;", "J", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("K assegni di servizio civile di cui all’art.16 del D.lgs. n. 40 del 6 marzo 2019;", "K", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("L utilizzazione economica, da parte di soggetto diverso dall’autore o dall’inventore, di opere dell’ingegno, di brevetti industriali e di processi, formule e informazioni relativi ad esperienze acquisite in campo industriale, commerciale o scientifico;", "L", 0)
            'AGGIUNTO DA VERSIONE 1.6
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("L1 redditi derivanti dall’utilizzazione economica di opere dell’ingegno, di brevetti industriali e di processi, formule e informazioni relativi a esperienze acquisite in campo industriale, commerciale o scientifico, che sono percepiti da soggetti che abbiano acquistato a titolo oneroso i diritti alla loro utilizzazione;", "L1", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("M prestazioni di lavoro autonomo non esercitate abitualmente, obblighi di fare, di non fare o permettere;", "M", 0)
            'AGGIUNTO DA VERSIONE 1.6
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("M1 redditi derivanti dall’assunzione di obblighi di fare, di non fare o permettere;", "M1", 0)
            ' M2 sits between M1 and N, so the list follows code order rather than the order in
            ' which entries were added over time.
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("M2 prestazioni di lavoro autonomo non esercitate abitualmente per le quali sussiste l’obbligo di iscrizione alla Gestione Separata ENPAPI;", "M2", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("N indennità di trasferta, rimborso forfetario di spese, premi e compensi erogati:", "N", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("O prestazioni di lavoro autonomo non esercitate abitualmente, per le quali non sussiste l’obbligo di iscrizione alla gestione separata (Circ. INPS n. 104/2001);", "O", 0)
            'AGGIUNTO DA VERSIONE 1.6
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("O1 redditi derivanti dall’assunzione di obblighi di fare, di non fare o permettere, per le quali non sussiste l’obbligo di iscrizione alla gestione separata (Circ. INPS n. 104/2001);", "O1", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("P compensi corrisposti a soggetti non residenti;", "P", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("Q provvigioni corrisposte ad agente o rappresentante di commercio monomandatario;", "Q", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("R provvigioni corrisposte ad agente o rappresentante di commercio plurimandatario;", "R", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("S provvigioni corrisposte a commissionario;", "S", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("T provvigioni corrisposte a mediatore;", "T", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("U provvigioni corrisposte a procacciatore di affari;", "U", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("V provvigioni corrisposte a incaricato per le vendite a domicilio;", "V", 0)
            'AGGIUNTO DA VERSIONE 1.6
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("V1 redditi derivanti da attività commerciali non esercitate abitualmente (ad esempio, provvigioni corrisposte per prestazioni occasionali ad agente o rappresentante di commercio, mediatore, procacciatore d’affari o incaricato per le vendite a domicilio);", "V1", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("V2 redditi derivanti dalle prestazioni non esercitate abitualmente rese dagli incaricati alla vendita diretta a domicilio;", "V2", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("W corrispettivi erogati nel 2017 per prestazioni relative a contratti d’appalto;", "W", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("X canoni corrisposti nel 2004 da società o enti residenti;", "X", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("Y canoni corrisposti dal 1° gennaio 2005 al 26 luglio 2005 da società o enti residenti;", "Y", 0)
            cmbCAUSALEPAGAMENTO.Properties.Items.Add("ZO titolo diverso dai precedenti.", "ZO", 0)
            ' Index 0 is the blank entry, so the form starts with no payment reason and an empty
            ' value.
            cmbCAUSALEPAGAMENTO.SelectedIndex = 0

            'grCassapCombo0
            grCassapCombo0.Items.Clear()
            ' The grid lists from here on take one string per item and have no separate value. A
            ' cell filled from this list holds text such as "TC22 INPS", and the blank first entry
            ' lets a cell stay empty. Among the grid lists filled directly from literals in this
            ' routine, this is the only one that is cleared before it is refilled.
            grCassapCombo0.Items.Add("")
            grCassapCombo0.Items.Add("TC01 Cassa Nazionale Previdenza e Assistenza Avvocati e Procuratori Legali")
            grCassapCombo0.Items.Add("TC02 Cassa Previdenza Dottori Commercialisti")
            grCassapCombo0.Items.Add("TC03 Cassa Previdenza e Assistenza Geometri")
            grCassapCombo0.Items.Add("TC04 Cassa Nazionale Previdenza e Assistenza Ingegneri e Architetti Liberi Professionisti")
            grCassapCombo0.Items.Add("TC05 Cassa Nazionale del Notariato")
            grCassapCombo0.Items.Add("TC06 Cassa Nazionale Previdenza e Assistenza Ragionieri e Periti Commerciali")
            grCassapCombo0.Items.Add("TC07 Ente Nazionale Assistenza Agenti e Rappresentanti di Commercio (ENASARCO)")
            grCassapCombo0.Items.Add("TC08 Ente Nazionale Previdenza e Assistenza Consulenti del Lavoro (ENPACL)")
            grCassapCombo0.Items.Add("TC09 Ente Nazionale Previdenza e Assistenza Medici (ENPAM)")
            grCassapCombo0.Items.Add("TC10 Ente Nazionale Previdenza e Assistenza Farmacisti (ENPAF)")
            grCassapCombo0.Items.Add("TC11 Ente Nazionale Previdenza e Assistenza Veterinari (ENPAV)")
            grCassapCombo0.Items.Add("TC12 Ente Nazionale Previdenza e Assistenza Impiegati dell'Agricoltura (ENPAIA)")
            grCassapCombo0.Items.Add("TC13 Fondo Previdenza Impiegati Imprese di Spedizione e Agenzie Marittime")
            grCassapCombo0.Items.Add("TC14 Istituto Nazionale Previdenza Giornalisti Italiani (INPGI)")
            grCassapCombo0.Items.Add("TC15 Opera Nazionale Assistenza Orfani Sanitari Italiani (ONAOSI)")
            grCassapCombo0.Items.Add("TC16 Cassa Autonoma Assistenza Integrativa Giornalisti Italiani (CASAGIT)")
            grCassapCombo0.Items.Add("TC17 Ente Previdenza Periti Industriali e Periti Industriali Laureati (EPPI)")
            grCassapCombo0.Items.Add("TC18 Ente Previdenza e Assistenza Pluricategoriale (EPAP)")
            grCassapCombo0.Items.Add("TC19 Ente Nazionale Previdenza e Assistenza Biologi (ENPAB)")
            grCassapCombo0.Items.Add("TC20 Ente Nazionale Previdenza e Assistenza Professione Infermieristica (ENPAPI)")
            grCassapCombo0.Items.Add("TC21 Ente Nazionale Previdenza e Assistenza Psicologi (ENPAP)")
            grCassapCombo0.Items.Add("TC22 INPS")

            'grCassapCombo1
            grCassapCombo1.Items.Add("")

            ' grCassapCombo1 and grbRiepilogobsCombo0 receive the same nature codes from two
            ' separate literal blocks, and neither copies the other. A new code must be added to
            ' both blocks to keep the two grid columns offering the same choices. This list is not
            ' cleared first.
            grCassapCombo1.Items.Add("N1 escluse ex art.15")
            grCassapCombo1.Items.Add("N2 non soggette")
            grCassapCombo1.Items.Add("N2.1 non soggette ad IVA ai sensi degli artt. da 7 a 7-septies del DPR 633/72")
            grCassapCombo1.Items.Add("N2.2 non soggette altri casi")
            grCassapCombo1.Items.Add("N3 non imponibili")
            grCassapCombo1.Items.Add("N3.1 non imponibili - esportazioni")
            grCassapCombo1.Items.Add("N3.2 non imponibili - cessioni intracomunitarie")
            grCassapCombo1.Items.Add("N3.3 non imponibili - cessioni verso San Marino")
            grCassapCombo1.Items.Add("N3.4 non imponibili - operazioni assimilate alle cessioni all'esportazione")
            grCassapCombo1.Items.Add("N3.5 non imponibili - a seguito di dichiarazioni d'intento")
            grCassapCombo1.Items.Add("N3.6 non imponibili - altre operazioni che non concorrono alla formazione del plafond")
            grCassapCombo1.Items.Add("N4 esenti")
            grCassapCombo1.Items.Add("N5 regime del margine / IVA non esposta in fattura")
            grCassapCombo1.Items.Add("N6 inversione contabile (reverse charge)")
            grCassapCombo1.Items.Add("N6.1 inversione contabile - cessione di rottami e altri materiali di recupero")
            grCassapCombo1.Items.Add("N6.2 inversione contabile - cessione di oro e argento puro ai sensi della legge 7/2000 nonché di oreficeria usata ad OPO")
            grCassapCombo1.Items.Add("N6.3 inversione contabile - subappalto nel settore edile")
            grCassapCombo1.Items.Add("N6.4 inversione contabile - cessione di fabbricati")
            grCassapCombo1.Items.Add("N6.5 inversione contabile - cessione di telefoni cellulari")
            grCassapCombo1.Items.Add("N6.6 inversione contabile - cessione di prodotti elettronici")
            grCassapCombo1.Items.Add("N6.7 inversione contabile - prestazioni comparto edile e settori connessi")
            grCassapCombo1.Items.Add("N6.8 inversione contabile - operazioni settore energetico")
            grCassapCombo1.Items.Add("N6.9 inversione contabile - altri casi")
            'AGGIUNTO DA VERSIONE 1.5
            grCassapCombo1.Items.Add("N7 IVA assolta in altro stato UE (prestazione di servizi di telecomunicazioni, tele-radiodiffusione ed elettronici ex art. 7-octies, comma 1 lett. a, b, art. 74-sexies DPR 633/72)")


            'grbRiepilogobsCombo0
            grbRiepilogobsCombo0.Items.Add("")

            ' This is the same sequence as grCassapCombo1, entry for entry, starting with the
            ' blank item. Keep both blocks in step by hand.
            grbRiepilogobsCombo0.Items.Add("N1 escluse ex art.15")
            grbRiepilogobsCombo0.Items.Add("N2 non soggette")
            grbRiepilogobsCombo0.Items.Add("N2.1 non soggette ad IVA ai sensi degli artt. da 7 a 7-septies del DPR 633/72")
            grbRiepilogobsCombo0.Items.Add("N2.2 non soggette altri casi")
            grbRiepilogobsCombo0.Items.Add("N3 non imponibili")
            grbRiepilogobsCombo0.Items.Add("N3.1 non imponibili - esportazioni")
            grbRiepilogobsCombo0.Items.Add("N3.2 non imponibili - cessioni intracomunitarie")
            grbRiepilogobsCombo0.Items.Add("N3.3 non imponibili - cessioni verso San Marino")
            grbRiepilogobsCombo0.Items.Add("N3.4 non imponibili - operazioni assimilate alle cessioni all'esportazione")
            grbRiepilogobsCombo0.Items.Add("N3.5 non imponibili - a seguito di dichiarazioni d'intento")
            grbRiepilogobsCombo0.Items.Add("N3.6 non imponibili - altre operazioni che non concorrono alla formazione del plafond")
            grbRiepilogobsCombo0.Items.Add("N4 esenti")
            grbRiepilogobsCombo0.Items.Add("N5 regime del margine / IVA non esposta in fattura")
            grbRiepilogobsCombo0.Items.Add("N6 inversione contabile (reverse charge)")
            grbRiepilogobsCombo0.Items.Add("N6.1 inversione contabile - cessione di rottami e altri materiali di recupero")
            grbRiepilogobsCombo0.Items.Add("N6.2 inversione contabile - cessione di oro e argento puro ai sensi della legge 7/2000 nonché di oreficeria usata ad OPO")
            grbRiepilogobsCombo0.Items.Add("N6.3 inversione contabile - subappalto nel settore edile")
            grbRiepilogobsCombo0.Items.Add("N6.4 inversione contabile - cessione di fabbricati")
            grbRiepilogobsCombo0.Items.Add("N6.5 inversione contabile - cessione di telefoni cellulari")
            grbRiepilogobsCombo0.Items.Add("N6.6 inversione contabile - cessione di prodotti elettronici")
            grbRiepilogobsCombo0.Items.Add("N6.7 inversione contabile - prestazioni comparto edile e settori connessi")
            grbRiepilogobsCombo0.Items.Add("N6.8 inversione contabile - operazioni settore energetico")
            grbRiepilogobsCombo0.Items.Add("N6.9 inversione contabile - altri casi")
            'AGGIUNTO DA VERSIONE 1.5
            grbRiepilogobsCombo0.Items.Add("N7 IVA assolta in altro stato UE (prestazione di servizi di telecomunicazioni, tele-radiodiffusione ed elettronici ex art. 7-octies, comma 1 lett. a, b, art. 74-sexies DPR 633/72)")
            'grScontiCombo0
            grScontiCombo0.Items.Add("")
            ' There are only two real choices after the blank. A cell stores the full text, "SC
            ' sconto" or "MG maggiorazione", not just the two-letter code.
            grScontiCombo0.Items.Add("SC sconto")
            grScontiCombo0.Items.Add("MG maggiorazione")

            'grPagamentoCombo0
            grPagamentoCombo0.Items.Add("")
            ' This payment-condition list is appended to without a Clear, like the other grid
            ' lists here, and a blank entry comes first.
            grPagamentoCombo0.Items.Add("TP01 pagamento a rate")
            grPagamentoCombo0.Items.Add("TP02 pagamento completo")
            grPagamentoCombo0.Items.Add("TP03 anticipo")

            'grPagamentoCombo1

            grPagamentoCombo1.Items.Add("")

            ' This payment-method list is a blank entry followed by MP01 to MP23 in numeric order.
            ' Cells hold the full text such as "MP05 bonifico".
            grPagamentoCombo1.Items.Add("MP01 contanti")
            grPagamentoCombo1.Items.Add("MP02 assegno")
            grPagamentoCombo1.Items.Add("MP03 assegno circolare")
            grPagamentoCombo1.Items.Add("MP04 contanti presso Tesoreria")
            grPagamentoCombo1.Items.Add("MP05 bonifico")
            grPagamentoCombo1.Items.Add("MP06 vaglia cambiario")
            grPagamentoCombo1.Items.Add("MP07 bollettino bancario")
            grPagamentoCombo1.Items.Add("MP08 carta di pagamento")
            grPagamentoCombo1.Items.Add("MP09 RID")
            grPagamentoCombo1.Items.Add("MP10 RID utenze")
            grPagamentoCombo1.Items.Add("MP11 RID veloce")
            grPagamentoCombo1.Items.Add("MP12 Riba")
            grPagamentoCombo1.Items.Add("MP13 MAV")
            grPagamentoCombo1.Items.Add("MP14 quietanza erario stato")
            grPagamentoCombo1.Items.Add("MP15 giroconto su conti di contabilità speciale")
            grPagamentoCombo1.Items.Add("MP16 domiciliazione bancaria")
            grPagamentoCombo1.Items.Add("MP17 domiciliazione postale")
            grPagamentoCombo1.Items.Add("MP18 bollettino di c/c postale")
            grPagamentoCombo1.Items.Add("MP19 SEPA Direct Debit")
            grPagamentoCombo1.Items.Add("MP20 SEPA Direct Debit CORE")
            grPagamentoCombo1.Items.Add("MP21 SEPA Direct Debit B2B")
            grPagamentoCombo1.Items.Add("MP22 Trattenuta su somme già riscosse")
            'AGGIUNTO DA VERSIONE 1.6
            grPagamentoCombo1.Items.Add("MP23 pagoPA")

            ' The subject-type editor is cleared and refilled with a blank entry followed by CC
            ' and TZ, which are stored as the item values.
            cmbTipoSogg.Properties.Items.Clear()
            ' The blank entry with value "" comes first, so the selection of index 0 below leaves
            ' the subject type unset.
            cmbTipoSogg.Properties.Items.Add("", "", 0)
            cmbTipoSogg.Properties.Items.Add("CC cessionario/committente", "CC", 0)
            cmbTipoSogg.Properties.Items.Add("TZ terzo", "TZ", 0)
            cmbTipoSogg.SelectedIndex = 0

            ' This list holds seven entries, a blank one plus RT01 to RT06. GrRitenuteCombo0 is
            ' copied from it below, so it has to be filled before that copy runs.
            cmbTipoRitenuta.Properties.Items.Clear()
            cmbTipoRitenuta.Properties.Items.Add("", "", 0)
            cmbTipoRitenuta.Properties.Items.Add("RT01 Ritenuta acconto persone fisiche", "RT01", 0)
            cmbTipoRitenuta.Properties.Items.Add("RT02 Ritenuta acconto persone giuridiche", "RT02", 0)
            cmbTipoRitenuta.Properties.Items.Add("RT03 contributo INPS", "RT03", 0)
            cmbTipoRitenuta.Properties.Items.Add("RT04 contributo ENASARCO", "RT04", 0)
            cmbTipoRitenuta.Properties.Items.Add("RT05 contributo ENPAM", "RT05", 0)
            cmbTipoRitenuta.Properties.Items.Add("RT06 altro contributo previdenziale", "RT06", 0)

            ' Index 0 is the blank entry, so no withholding type is preselected.
            cmbTipoRitenuta.SelectedIndex = 0
            'GrRitenuteCombo0 uguale a cmbTipoRitenuta
            GrRitenuteCombo0.Items.Clear()
            ' Only the descriptions are copied, so the grid list gets 7 plain strings at indices 0
            ' to 6, the blank one first. In grid cells the codes RT01 to RT06 survive only as the
            ' start of the text.
            For I As Integer = 0 To cmbTipoRitenuta.Properties.Items.Count - 1
                GrRitenuteCombo0.Items.Add(cmbTipoRitenuta.Properties.Items(I).Description)
            Next I


            'GrRitenuteCombo1 uguale a cmbCAUSALEPAGAMENTO
            GrRitenuteCombo1.Items.Clear()
            For I As Integer = 0 To cmbCAUSALEPAGAMENTO.Properties.Items.Count - 1
                GrRitenuteCombo1.Items.Add(cmbCAUSALEPAGAMENTO.Properties.Items(I).Description)
            Next I


            ' I, D and S are the stored values and the words are only for display. The blank first
            ' entry gives an empty value by default.
            cmbSP.Properties.Items.Clear()
            cmbSP.Properties.Items.Add("", "", 0)
            cmbSP.Properties.Items.Add("Immediata", "I", 0)
            cmbSP.Properties.Items.Add("Differita", "D", 0)
            cmbSP.Properties.Items.Add("Scissione dei pagamenti", "S", 0)
            cmbSP.SelectedIndex = 0

            ' The currency list is the only one that depends on data. It holds a blank entry
            ' followed by one item per DIVISE row, with both description and value taken from the
            ' DIVISA field.
            cmbDivisa.Properties.Items.Clear()
            cmbDivisa.Properties.Items.Add("", "", 0)
            ' Opens a new recordset on the connection Base with a keyset cursor and a read-only
            ' lock, because the rows are only read and walked forward here.
            Rs = New Recordset
            Rs.Open("SELECT * FROM DIVISE", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            ' An empty DIVISE table skips the loop and leaves only the blank entry in the list.
            While Not Rs.EOF
                ' The description goes through CStr, but the value is the raw field value. A Null
                ' DIVISA makes CStr throw, which jumps to the Catch before the recordset is closed
                ' and leaves cmbTipoResa unfilled.
                cmbDivisa.Properties.Items.Add(CStr(Rs.Fields("DIVISA").Value), Rs.Fields("DIVISA").Value, 0)
                Rs.MoveNext()
            End While
            ' Close runs only when the loop finishes without an exception. It releases the cursor
            ' before the remaining lists are built.
            Rs.Close()
            Rs = Nothing
            ' The default currency is set by value rather than by index, so it does not depend on
            ' where "EUR" falls in the table's row order. It is set after the items exist so there
            ' is something to match against.
            cmbDivisa.EditValue = "EUR"

            'AGGIUNTO DA VERSIONE 1.9 del 17/01/2023
            cmbTipoResa.Properties.Items.Clear()
            ' The delivery-term list stores three-letter codes as values, with a blank entry
            ' first. Because it is built after the database step, a failed currency query leaves
            ' this list empty.
            cmbTipoResa.Properties.Items.Add("", "", 0)
            cmbTipoResa.Properties.Items.Add("CFR - cost and freight", "CFR", 0)
            cmbTipoResa.Properties.Items.Add("CIF - cost, insurance and freight", "CIF", 0)
            cmbTipoResa.Properties.Items.Add("CIP - carriage and insurance paid to", "CIP", 0)
            cmbTipoResa.Properties.Items.Add("DPU - delivery at place unloaded", "DPU", 0)
            cmbTipoResa.Properties.Items.Add("CPT - carriage paid to", "CPT", 0)
            cmbTipoResa.Properties.Items.Add("DAF - delivered at frontier", "DAF", 0)
            cmbTipoResa.Properties.Items.Add("DAP - delivered at place", "DAP", 0)
            cmbTipoResa.Properties.Items.Add("DAT - delivered at terminal", "DAT", 0)
            cmbTipoResa.Properties.Items.Add("DDP - delivered duty paid", "DDP", 0)
            cmbTipoResa.Properties.Items.Add("DDU - delivered duty unpaid", "DDU", 0)
            cmbTipoResa.Properties.Items.Add("DEQ - delivery ex quay", "DEQ", 0)
            cmbTipoResa.Properties.Items.Add("DES - delivery ex ship", "DES", 0)
            cmbTipoResa.Properties.Items.Add("EXW - ex works", "EXW", 0)
            cmbTipoResa.Properties.Items.Add("FAS - free alongside ship", "FAS", 0)
            cmbTipoResa.Properties.Items.Add("FCA - free carrier", "FCA", 0)
            cmbTipoResa.Properties.Items.Add("FOB - free on board", "FOB", 0)
            ' Index 0 is the blank entry, so no delivery term is preselected.
            cmbTipoResa.SelectedIndex = 0

        Catch ex As Exception
            ' Passes 0, the message text, the routine name in lower case and False to
            ' GestioneErroreNet. The exception type and stack trace are dropped.
            GestioneErroreNet(0, ex.Message, "riempicombo", False)
        End Try
    End Sub


End Class
