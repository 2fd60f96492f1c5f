' Copies the lines of warehouse delivery documents from the BaseMAG database into the tables of
' one electronic invoice in Base, as one method of a partial class. Data moves from the matching
' source headers to each header's lines. Each line then becomes one main goods row in
' R_DATIBENISERVIZI, followed by child rows for article codes, discounts, lot, job, extra
' management data and related documents. The main row is saved first because its NRIGO is read
' back and stamped on every child as NRIGOPRINCIPALE. The method also reads and updates
' ContaRighiVen and sets AggiungiAliquota0, neither of which it declares, so their state carries
' over to whatever code uses them after this call.
Imports ADODB
Imports FatturaPA.basModulo
Imports FatturaPA.basCreaFileXML
Imports FatturaPA.basImpostazioniDefault
Imports FatturaPA.Licenza
Imports DevExpress.XtraEditors
Imports quaviRel.clsFileXml
Imports DevExpress.XtraScheduler.Outlook
Imports DevExpress.Office.Utils
Imports DevExpress.XtraEditors.ButtonsPanelControl
Imports DevExpress.XtraRichEdit.Model
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.DocumentServices.ServiceModel.DataContracts
Imports DevExpress.XtraPrinting.Native
Imports DevExpress.Utils.Extensions
Imports DevExpress.Pdf

Partial Public Class clsImportEsternoJalvevioEnterprise

  ''' <summary>
  ''' Copies every line of the warehouse headers matching NIndiceBolle and AnnoNIndiceBolle into the
  ''' invoice with header NTestata. It reads from BaseMAG under CodiceAzJalvevio and writes to Base
  ''' under CodAnaAzienda. NumeroRigo starts at 0 and numbers every child row written in this call,
  ''' across all tables.
  ''' </summary>
  Private Sub ImportaRighiBolle(ByVal NIndiceBolle As Long, ByVal AnnoDoc As String, _
                                ByVal NTestata As Long, ByVal CodiceValuta As String, ByVal AnnoNIndiceBolle As String)
    Try
      Dim Rs As ADODB.Recordset = New ADODB.Recordset
      Dim Rs1 As ADODB.Recordset = New ADODB.Recordset
      Dim Rs2 As ADODB.Recordset = New ADODB.Recordset
      Dim RsComp As ADODB.Recordset = New ADODB.Recordset
      ' NumeroRigo is never assigned before use, so it starts at 0 and only grows during this
      ' call. It is the NRIGO given to DDT, DDT-line, code, discount, lot, job, extra-data and
      ' related-document rows. It is not the main row's NRIGO, which comes from the saved
      ' R_DATIBENISERVIZI record.
      Dim NumeroRigo As Long
      Dim NRigoPrincipale As Long
      ' Holds the unit discount amounts already taken from Prezzo, so each later percentage
      ' discount is worked out on what remains.
      Dim ScontoFisso_Appoggio As Decimal
      Dim RsR_LineaDDT As ADODB.Recordset = New ADODB.Recordset
      Dim RsDDT As ADODB.Recordset = New ADODB.Recordset
      Dim TabellaTestate As String
      Dim TabellaRighi As String
      Dim TabellaMovPart As String

      ' Fixed names of the source header and line tables in BaseMAG.
      TabellaTestate = "TESTATEDOC"
      TabellaRighi = "RIGHIDOC"
      TabellaMovPart = "MOVPARTITE"
      If CodiceValuta <> "EUR" Then
        TabellaMovPart = "ValMOVPARTITE"
      End If

      Rs = New ADODB.Recordset
      RsDDT = New ADODB.Recordset
      ' One updatable cursor over the invoice's R_DDT rows stays open for the whole call. Every
      ' source header that is not type 7 appends its delivery reference through it, and it is
      ' closed only after all headers are done.
      RsDDT.Open("SELECT * FROM R_DDT WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
      ' Source headers are picked by bolla index and its year under the source company. Type 4
      ' documents are excluded, and the year is quote-escaped before it is concatenated.
      Rs.Open("SELECT * FROM [" & TabellaTestate & "] WHERE NIndiceBolle=" & NIndiceBolle & " AND AnnoNIndiceBolle='" & Replace(AnnoNIndiceBolle, "'", "''") & "' AND CODICEAZ='" & CodiceAzJalvevio & "' AND TIPODOC<>'4'", BaseMAG, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
      While Not Rs.EOF
        Rs1 = New ADODB.Recordset
        ' Lines are fetched per header by that header's own ntestata and ANNO, in Rigo order.
        ' NUMEROLINEA therefore follows the source line order, header after header.
        Rs1.Open("SELECT * FROM [" & TabellaRighi & "] WHERE NTESTATA=" & Rs.Fields("ntestata").Value & " AND CODICEAZ='" & CodiceAzJalvevio & "' AND ANNO='" & Rs.Fields("ANNO").Value & "' ORDER BY Rigo", BaseMAG, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        While Not Rs1.EOF
          ' Type 7 headers contribute their lines but add no DDT reference or DDT-line link.
          If Rs.Fields("TIPODOC").Value <> "7" Then
            RsDDT.AddNew()
            RsDDT.Fields("NTESTATA").Value = NTestata
            RsDDT.Fields("CODICEAZ").Value = CodAnaAzienda
            RsDDT.Fields("NRIGO").Value = NumeroRigo
            ' The reference combines bolla number and warehouse code, cut to the column's defined
            ' size. For example, bolla 123 in warehouse 01 gives "123 - MAG: 01".
            RsDDT.Fields("NUMERODDT").Value = Mid(Rs.Fields("NumeroBolla").Value & " - MAG: " & Rs.Fields("CodMagazz").Value, 1, RsDDT.Fields("NUMERODDT").DefinedSize)
            RsDDT.Fields("DATADDT").Value = Rs.Fields("DataBolla").Value
            RsDDT.Update()
            NumeroRigo = NumeroRigo + 1
            'inserimento riga linea
            RsR_LineaDDT = New ADODB.Recordset
            RsR_LineaDDT.Open("SELECT * FROM R_LINEADDT WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "' AND IDDDT=" & RsDDT.Fields("IDDDT").Value & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            RsR_LineaDDT.AddNew()
            RsR_LineaDDT.Fields("NTESTATA").Value = NTestata
            RsR_LineaDDT.Fields("CODICEAZ").Value = CodAnaAzienda
            RsR_LineaDDT.Fields("NRIGO").Value = NumeroRigo
            RsR_LineaDDT.Fields("IDDDT").Value = RsDDT.Fields("IDDDT").Value
            RsR_LineaDDT.Fields("RIFERIMENTONUMEROLINEADDT").Value = ContaRighiVen
            RsR_LineaDDT.Update()
            RsR_LineaDDT.Close()
            RsR_LineaDDT = Nothing
            NumeroRigo = NumeroRigo + 1
          End If
          Rs2 = New ADODB.Recordset
          ' Each target recordset is opened with a WHERE clause on this invoice only to get an
          ' updatable keyset cursor for AddNew. The rows it returns are never read.
          Rs2.Open("SELECT * FROM R_DATIBENISERVIZI WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
          Rs2.AddNew()
          Rs2.Fields("NTESTATA").Value = NTestata
          Rs2.Fields("codiceaz").Value = CodAnaAzienda
          ' Text columns start as empty strings rather than nulls. RITENUTA and
          ' RIFERIMENTOAMMINISTRAZIONE are overwritten below only when the source line supplies a
          ' value.
          Rs2.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
          Rs2.Fields("RITENUTA").Value = ""
          Rs2.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ""
          If Not IsDBNull(Rs1.Fields("NoteRigo").Value) Then
            ' Line notes are cut to the column size first and then passed through
            ' ControlloCaratteri.
            Rs2.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = ControlloCaratteri(Mid(Rs1.Fields("NoteRigo").Value, 1, Rs2.Fields("RIFERIMENTOAMMINISTRAZIONE").DefinedSize), False)
          End If
          Rs2.Fields("DATAINIZIOPERIODO").Value = ""
          Rs2.Fields("DATAFINEPERIODO").Value = ""
          Rs2.Fields("TIPOCESSIONEPRESTAZIONE").Value = ""
          ' ContaRighiVen gives the invoice line number. The same value is reused for the DDT link
          ' and for related-document rows of this source line, and it advances only once per line,
          ' at the end of the loop.
          Rs2.Fields("NUMEROLINEA").Value = ContaRighiVen
          Rs2.Fields("DESCRIZIONE").Value = ControlloCaratteri(Mid(Rs1.Fields("DescrizioneArt").Value, 1, Rs2.Fields("DESCRIZIONE").DefinedSize), False)
          ' A description that is empty or only spaces is replaced with "---", so the goods row
          ' never has a blank description.
          If Trim(Rs2.Fields("DESCRIZIONE").Value) = "" Then
            Rs2.Fields("DESCRIZIONE").Value = "---"
          End If

          ' Type 1 lines are written with zero price, total, VAT rate and quantity, no unit and a
          ' fixed nature code. They also raise AggiungiAliquota0. The discount and lot/job blocks
          ' below are skipped for this type.
          If Rs1.Fields("TipoRigo").Value = "1" Then
            'prezzo e sconti a 0
            Rs2.Fields("PREZZOUNITARIO").Value = "0"
            Rs2.Fields("PREZZOTOTALE").Value = "0"
            Rs2.Fields("ALIQUOTAIVA").Value = "0"
            AggiungiAliquota0 = True
            Rs2.Fields("QTA").Value = "0"
            Rs2.Fields("UM").Value = ""
            Rs2.Fields("NATURA").Value = "N2.2"

          Else
            Rs2.Fields("PREZZOUNITARIO").Value = Rs1.Fields("Prezzo").Value
            Rs2.Fields("PREZZOTOTALE").Value = Rs1.Fields("ImportoNetto").Value

            RsComp = New ADODB.Recordset
            ' Appending "" turns a null VAT code into an empty string before the quotes are
            ' doubled. When no CODICIIVA row matches, ALIQUOTAIVA is left unset on this row.
            RsComp.Open("SELECT * FROM CODICIIVA WHERE CodiceIVA='" & Replace(Rs1.Fields("CODICEIVA").Value & "", "'", "''") & "'", BaseMAG, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not RsComp.EOF Then
              Rs2.Fields("ALIQUOTAIVA").Value = RsComp.Fields("Aliquota").Value
            End If
            RsComp.Close()
            RsComp = Nothing

            ' A line with no VAT code and a zero price also raises AggiungiAliquota0. The flag is
            ' only ever set to True here, never cleared.
            If Trim(Rs1.Fields("CodiceIVA").Value & "") = "" And Rs1.Fields("Prezzo").Value = 0 Then
              AggiungiAliquota0 = True
            End If
            Rs2.Fields("NATURA").Value = TrovaNatura(Rs1.Fields("CodiceIVA").Value & "")
            Rs2.Fields("QTA").Value = Rs1.Fields("qta").Value
            Rs2.Fields("UM").Value = Rs1.Fields("um").Value
            ' RITENUTA becomes "SI" only when ImponibileRitenuta is present and non-zero.
            ' Otherwise it stays the empty string set above.
            If Not IsDBNull(Rs1.Fields("ImponibileRitenuta").Value) Then
              If Rs1.Fields("ImponibileRitenuta").Value <> 0 Then
                Rs2.Fields("RITENUTA").Value = "SI"
              End If
            End If
          End If
          Rs2.Update()
          'prendo id
          NRigoPrincipale = Rs2.Fields("NRIGO").Value
          Rs2.Close()
          Rs2 = Nothing
          ' Article code rows are written only for type 0 lines. A null or blank code adds no row
          ' and uses no NumeroRigo.
          If Rs1.Fields("TipoRigo").Value = "0" Then
            'CODICE ARTICOLO
            If Not IsDBNull(Rs1.Fields("CODICEART").Value) Then
              If Trim(Rs1.Fields("CODICEART").Value) <> "" Then
                Rs2 = New ADODB.Recordset
                Rs2.Open("SELECT * FROM R_Articolifornitore WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoPrincipale & "" & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                Rs2.AddNew()
                Rs2.Fields("CODICEAZ").Value = CodAnaAzienda
                Rs2.Fields("NTESTATA").Value = NTestata
                Rs2.Fields("NRIGOPRINCIPALE").Value = NRigoPrincipale
                Rs2.Fields("NRIGO").Value = NumeroRigo
                Rs2.Fields("CODICETIPO").Value = "CODICE"
                Rs2.Fields("CODICEVALORE").Value = Rs1.Fields("CODICEART").Value
                Rs2.Update()
                Rs2.Close()
                Rs2 = Nothing
                NumeroRigo = NumeroRigo + 1
              End If
            End If

            'CodiceArtAlternativo articolo
            If Not IsDBNull(Rs1.Fields("CodiceArtAlternativo").Value) Then
              If Trim(Rs1.Fields("CodiceArtAlternativo").Value) <> "" Then
                ' When the line gives no alternative-code type, the code is stored with type
                ' CODCLI.
                Dim CodiceTipoCliente As String = "CODCLI"
                If Not IsDBNull(Rs1.Fields("CodiceTipoArtAlt").Value) Then
                  If Trim(Rs1.Fields("CodiceTipoArtAlt").Value) <> "" Then
                    CodiceTipoCliente = Rs1.Fields("CodiceTipoArtAlt").Value
                  End If
                End If
                Rs2 = New ADODB.Recordset
                Rs2.Open("SELECT * FROM R_Articolifornitore WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoPrincipale & "" & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                Rs2.AddNew()
                Rs2.Fields("CODICEAZ").Value = CodAnaAzienda
                Rs2.Fields("NTESTATA").Value = NTestata
                Rs2.Fields("NRIGOPRINCIPALE").Value = NRigoPrincipale
                Rs2.Fields("NRIGO").Value = NumeroRigo
                Rs2.Fields("CODICETIPO").Value = CodiceTipoCliente
                Rs2.Fields("CODICEVALORE").Value = Mid(Rs1.Fields("CodiceArtAlternativo").Value, 1, Rs2.Fields("CODICEVALORE").DefinedSize)
                Rs2.Update()
                Rs2.Close()
                Rs2 = Nothing
                NumeroRigo = NumeroRigo + 1
              End If
            End If
            ' The discount base is reset here for TipoRigo 0, and again below before the cascade
            ' for every row type that has discounts.
            ScontoFisso_Appoggio = 0
          End If

          If Rs1.Fields("TipoRigo").Value <> "1" Then
            ScontoFisso_Appoggio = 0
            'SCONTI
            If CDec(Rs1.Fields("Sconto1").Value) <> 0 Then
              Rs2 = New ADODB.Recordset
              Rs2.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoPrincipale & "" & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
              Rs2.AddNew()
              Rs2.Fields("CODICEAZ").Value = CodAnaAzienda
              Rs2.Fields("NTESTATA").Value = NTestata
              Rs2.Fields("NRIGOPRINCIPALE").Value = NRigoPrincipale
              Rs2.Fields("NRIGO").Value = NumeroRigo
              Rs2.Fields("TIPOSCONTO").Value = "SC"
              Rs2.Fields("PERCENTUALESCONTO").Value = Rs1.Fields("Sconto1").Value
              ' The first discount is worked out on the full Prezzo, and its amount becomes the
              ' starting value of the running total.
              Rs2.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(Rs1.Fields("Prezzo").Value, Rs1.Fields("Sconto1").Value)
              ScontoFisso_Appoggio = Rs2.Fields("IMPORTOSCONTO").Value
              Rs2.Update()
              Rs2.Close()
              Rs2 = Nothing
              NumeroRigo = NumeroRigo + 1
            End If

            If CDec(Rs1.Fields("Sconto2").Value) <> 0 Then
              Rs2 = New ADODB.Recordset
              Rs2.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoPrincipale & "" & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
              Rs2.AddNew()
              Rs2.Fields("CODICEAZ").Value = CodAnaAzienda
              Rs2.Fields("NTESTATA").Value = NTestata
              Rs2.Fields("NRIGOPRINCIPALE").Value = NRigoPrincipale
              Rs2.Fields("NRIGO").Value = NumeroRigo
              Rs2.Fields("TIPOSCONTO").Value = "SC"
              Rs2.Fields("PERCENTUALESCONTO").Value = Rs1.Fields("Sconto2").Value
              ' This is a cascading discount. The base is Prezzo minus the amounts stored by the
              ' earlier steps, and this step's amount is then added to them for the next one.
              Rs2.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(Rs1.Fields("Prezzo").Value - ScontoFisso_Appoggio, Rs1.Fields("Sconto2").Value)
              ScontoFisso_Appoggio = ScontoFisso_Appoggio + CDec(Rs2.Fields("IMPORTOSCONTO").Value)
              Rs2.Update()
              Rs2.Close()
              Rs2 = Nothing
              NumeroRigo = NumeroRigo + 1
            End If

            If CDec(Rs1.Fields("Sconto3").Value) <> 0 Then
              Rs2 = New ADODB.Recordset
              Rs2.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoPrincipale & "" & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
              Rs2.AddNew()
              Rs2.Fields("CODICEAZ").Value = CodAnaAzienda
              Rs2.Fields("NTESTATA").Value = NTestata
              Rs2.Fields("NRIGOPRINCIPALE").Value = NRigoPrincipale
              Rs2.Fields("NRIGO").Value = NumeroRigo
              Rs2.Fields("TIPOSCONTO").Value = "SC"
              Rs2.Fields("PERCENTUALESCONTO").Value = Rs1.Fields("Sconto3").Value
              ' The third discount is worked out on Prezzo minus the value held after the first
              ' two steps.
              Rs2.Fields("IMPORTOSCONTO").Value = ConvertiScontoAPrezzoUnitario(Rs1.Fields("Prezzo").Value - ScontoFisso_Appoggio, Rs1.Fields("Sconto3").Value)
              ScontoFisso_Appoggio = Rs2.Fields("IMPORTOSCONTO").Value
              Rs2.Update()
              Rs2.Close()
              Rs2 = Nothing
              NumeroRigo = NumeroRigo + 1
            End If

          End If
          ' After the discount block, NumeroRigo advances once more for every source line, even
          ' when no discount row was written.
          NumeroRigo = NumeroRigo + 1

          ' Lot, job and fixed-discount rows are skipped for type 1 lines, like the discounts.
          If Rs1.Fields("TipoRigo").Value <> "1" Then

            'lotto
            If Not IsDBNull(Rs1.Fields("DescrizioneLotto").Value) Then
              If Trim(Rs1.Fields("DescrizioneLotto").Value) <> "" Then
                ' A non-blank lot description is stored as a Lotto management-data row. Its number
                ' and date are set to empty strings.
                Rs2 = New ADODB.Recordset
                Rs2.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoPrincipale & "" & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                Rs2.AddNew()
                Rs2.Fields("CODICEAZ").Value = CodAnaAzienda
                Rs2.Fields("NTESTATA").Value = NTestata
                Rs2.Fields("NRIGOPRINCIPALE").Value = NRigoPrincipale
                Rs2.Fields("NRIGO").Value = NumeroRigo
                Rs2.Fields("TIPODATO").Value = "Lotto"
                Rs2.Fields("RIFERIMENTOTESTO").Value = Rs1.Fields("DescrizioneLotto").Value
                Rs2.Fields("RIFERIMENTONUMERO").Value = ""
                Rs2.Fields("RIFERIMENTODATA").Value = ""
                Rs2.Update()
                Rs2.Close()
                Rs2 = Nothing
                NumeroRigo = NumeroRigo + 1
              End If
            End If

            'commessa
            If Not IsDBNull(Rs1.Fields("CODICECOMMESSA").Value) Then
              If Trim(Rs1.Fields("CODICECOMMESSA").Value) <> "" Then
                Rs2 = New ADODB.Recordset
                Rs2.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'  AND NRIGOPRINCIPALE=" & NRigoPrincipale & "" & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                Rs2.AddNew()
                Rs2.Fields("CODICEAZ").Value = CodAnaAzienda
                Rs2.Fields("NTESTATA").Value = NTestata
                Rs2.Fields("NRIGOPRINCIPALE").Value = NRigoPrincipale
                Rs2.Fields("NRIGO").Value = NumeroRigo
                Rs2.Fields("TIPODATO").Value = "Commessa"
                Rs2.Fields("RIFERIMENTOTESTO").Value = Rs1.Fields("CODICECOMMESSA").Value
                Rs2.Fields("RIFERIMENTONUMERO").Value = ""
                Rs2.Fields("RIFERIMENTODATA").Value = ""
                Rs2.Update()
                Rs2.Close()
                Rs2 = Nothing
                NumeroRigo = NumeroRigo + 1
              End If
            End If

            'SCONTO FISSO
            If CDec(Rs1.Fields("SCONTOFISSO").Value) <> 0 Then
              Rs2 = New ADODB.Recordset
              Rs2.Open("SELECT * FROM R_ScontiMaggiorazione WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "' AND NRIGOPRINCIPALE=" & NRigoPrincipale & "" & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
              Rs2.AddNew()
              Rs2.Fields("CODICEAZ").Value = CodAnaAzienda
              Rs2.Fields("NTESTATA").Value = NTestata
              Rs2.Fields("NRIGOPRINCIPALE").Value = NRigoPrincipale
              Rs2.Fields("NRIGO").Value = NumeroRigo
              Rs2.Fields("TIPOSCONTO").Value = "SC"
              Rs2.Fields("PERCENTUALESCONTO").Value = "0,00"
              Rs2.Fields("IMPORTOSCONTO").Value = Rs1.Fields("SCONTOFISSO").Value
              ' A fixed discount is spread over the quantity when qta is positive. For example, 10
              ' over qta 4 gives 2.5, formatted with two decimals. With qta zero or negative, the
              ' whole amount is stored.
              If CDec(Rs1.Fields("qta").Value) > 0 Then
                Rs2.Fields("IMPORTOSCONTO").Value = FormatNumber(CDec(Rs1.Fields("SCONTOFISSO").Value) / CDec(Rs1.Fields("qta").Value), 2)
              End If
              ScontoFisso_Appoggio = Rs2.Fields("IMPORTOSCONTO").Value
              Rs2.Update()
              Rs2.Close()
              Rs2 = Nothing
              NumeroRigo = NumeroRigo + 1
            End If
          End If

          ' altri dati gestionali
          Dim RsoggAltriDati As ADODB.Recordset = New ADODB.Recordset

          ' Extra management data is matched to the source line by the header's ntestata and ANNO
          ' plus the line's Rigo. Each match is copied field by field under the current main row.
          RsoggAltriDati.Open("SELECT * FROM [RighiDocAltriDatiGestionali] WHERE NTESTATA=" & Rs.Fields("ntestata").Value & " AND CODICEAZ='" & CodiceAzJalvevio & "' AND ANNO='" & Rs.Fields("ANNO").Value & "' AND RigoDoc=" & Rs1.Fields("Rigo").Value & "", BaseMAG, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

          While Not RsoggAltriDati.EOF
            Rs2 = New ADODB.Recordset
            Rs2.Open("SELECT * FROM R_altriDatiGestionali WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Rs2.AddNew()
            Rs2.Fields("CODICEAZ").Value = CodAnaAzienda
            Rs2.Fields("NTESTATA").Value = NTestata
            Rs2.Fields("NRIGOPRINCIPALE").Value = NRigoPrincipale
            Rs2.Fields("NRIGO").Value = NumeroRigo
            Rs2.Fields("TIPODATO").Value = RsoggAltriDati.Fields("TIPODATO").Value
            Rs2.Fields("RIFERIMENTOTESTO").Value = RsoggAltriDati.Fields("RIFERIMENTOTESTO").Value
            Rs2.Fields("RIFERIMENTONUMERO").Value = RsoggAltriDati.Fields("RIFERIMENTONUMERO").Value
            Rs2.Fields("RIFERIMENTODATA").Value = RsoggAltriDati.Fields("RIFERIMENTODATA").Value
            Rs2.Update()
            Rs2.Close()
            Rs2 = Nothing
            NumeroRigo = NumeroRigo + 1
            RsoggAltriDati.MoveNext()
          End While
          RsoggAltriDati.Close()


          'RsOrder
          Dim RsOrder As ADODB.Recordset = New ADODB.Recordset

          ' Related documents are found the same way as the extra data above. Each one is written
          ' to the target table chosen from its TIPOTABELLA.
          RsOrder.Open("SELECT * FROM [RighiDocDatiDocumentiCorrelati] WHERE NTESTATA=" & Rs.Fields("ntestata").Value & " AND CODICEAZ='" & CodiceAzJalvevio & "' AND ANNO='" & Rs.Fields("ANNO").Value & "' AND RigoDoc=" & Rs1.Fields("Rigo").Value & "", BaseMAG, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

          While Not RsOrder.EOF
            ' A null or unrecognised TIPOTABELLA falls back to R_Ordini.
            Dim Tabella_Ordini As String = "R_Ordini"
            'tipotabella
            If Not IsDBNull(RsOrder.Fields("TIPOTABELLA").Value) Then
              Select Case RsOrder.Fields("TIPOTABELLA").Value
                Case "Ordini"
                  Tabella_Ordini = "R_Ordini"
                Case "Contratti"
                  Tabella_Ordini = "R_Contratti"
                Case "Convenzioni"
                  Tabella_Ordini = "R_Convenzioni"
                Case "Ricezioni"
                  Tabella_Ordini = "R_Ricezioni"
                Case "Fatturecollegate"
                  Tabella_Ordini = "R_Fatturecollegate"
              End Select
            End If
            Rs2 = New ADODB.Recordset
            Rs2.Open("SELECT * FROM [" & Tabella_Ordini & "] WHERE NTESTATA=" & NTestata & " AND CODICEAZ='" & CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Rs2.AddNew()
            Rs2.Fields("CODICEAZ").Value = CodAnaAzienda
            Rs2.Fields("NTESTATA").Value = NTestata
            ' Related-document rows are linked through the invoice line number ContaRighiVen, not
            ' through NRIGOPRINCIPALE like the other child rows.
            Rs2.Fields("RIFERIMENTONUMEROLINEA").Value = ContaRighiVen
            Rs2.Fields("NRIGO").Value = NumeroRigo
            Rs2.Fields("NUMEROORDINE").Value = RsOrder.Fields("NUMEROORDINE").Value
            Rs2.Fields("DATAORDINE").Value = RsOrder.Fields("DATAORDINE").Value
            Rs2.Fields("NUMITEM").Value = RsOrder.Fields("NUMITEM").Value
            Rs2.Fields("CODICECOMMESSACONVENZIONE").Value = RsOrder.Fields("CODICECOMMESSACONVENZIONE").Value
            Rs2.Fields("CODICECUP").Value = RsOrder.Fields("CODICECUP").Value
            Rs2.Fields("CODICECIG").Value = RsOrder.Fields("CODICECIG").Value
            Rs2.Update()
            Rs2.Close()
            Rs2 = Nothing
            NumeroRigo = NumeroRigo + 1
            RsOrder.MoveNext()
          End While
          RsOrder.Close()

          'fine righi ordine
          ContaRighiVen = ContaRighiVen + 1
          Rs1.MoveNext()
        End While
        Rs1.Close()
        Rs1 = Nothing
        Rs.MoveNext()
      End While
      Rs.Close()
      Rs = Nothing
      RsDDT.Close()
      RsDDT = Nothing

    Catch ex As Exception
      ' Any error is logged under the name ImportRighiBolle and the method returns normally. Rows
      ' already saved stay saved, and the recordsets still open at that point are not closed here.
      GestioneErroreNet(0, ex.Message, "ImportRighiBolle", False)
    End Try

  End Sub

End Class
