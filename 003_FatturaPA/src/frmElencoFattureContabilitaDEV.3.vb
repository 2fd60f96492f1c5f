' Lists and fills in electronic invoices for accounting, in the FatturaPA format. Three shared
' lookups turn FatturaPA codes for document type (TD), payment terms (TP) and payment method (MP)
' into readable labels. Two private routines read detail and summary rows through ADODB on
' basModulo.Base, filtered by the current company and an invoice header number (NTESTATA). They
' reduce those rows to one header-level value and write it into the header rows of the in-memory
' DataSet DS. A final routine shows the toolbar buttons that fit the program that launched the
' control.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Data
Imports DevExpress.Utils
Imports System.Windows.Forms


Imports System
Imports ADODB
Imports FatturaPA.clsGestioneXML

Partial Public Class frmElencoFattureContabilitaDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' Returns the code followed by its description, such as "TD04" giving "TD04 nota di credito".
    ''' A code not listed, such as "TD10", comes back unchanged because the result is preset to the
    ''' input. The TD19 label ends with a tab character.
    ''' </summary>
    Friend Shared Function ConvertiTipo(ByVal TipoD As String) As String
        ConvertiTipo = TipoD
        Select Case TipoD
            Case "TD01"
                ConvertiTipo = "TD01 fattura"
            Case "TD02"
                ConvertiTipo = "TD02 acconto/anticipo su fattura"
            Case "TD03"
                ConvertiTipo = "TD03 acconto/anticipo su parcella"
            Case "TD04"
                ConvertiTipo = "TD04 nota di credito"
            Case "TD05"
                ConvertiTipo = "TD05 nota di debito"
            Case "TD06"
                ConvertiTipo = "TD06 parcella"
            Case "TD07"
                ConvertiTipo = "TD07 fattura semplificata"
            Case "TD08"
                ConvertiTipo = "TD08 nota di credito semplificata"
            Case "TD09"
                ConvertiTipo = "TD09 nota di debito semplificata"
            Case "TD16"
                ConvertiTipo = "TD16 integrazione fattura reverse charge interno"
            Case "TD17"
                ConvertiTipo = "TD17 integrazione / autofattura per acquisto servizi dall'estero"
            Case "TD18"
                ConvertiTipo = "TD18 integrazione per acquisto di beni intracomunitari"
            Case "TD19"
                ConvertiTipo = "TD19 integrazione / autofattura per acquisto di beni ex art.17 c.2 DPR 633/72" & vbTab
            Case "TD20"
                ConvertiTipo = "TD20 Autofattura per regolarizzazione e integrazione delle fatture (ex art. 6 c.9-bis d.lgs. 471/97 o art. 46 c.5 d.l. 331/93)"
            Case "TD21"
                ConvertiTipo = "TD21 autofattura per splafonamento"
            Case "TD22"
                ConvertiTipo = "TD22 estrazione beni da Deposito IVA"
            Case "TD23"
                ConvertiTipo = "TD23 estrazione beni da Deposito IVA con versamento dell'IVA"
            Case "TD24"
                ConvertiTipo = "TD24 fattura differita di cui all'art. 21, comma 4, terzo periodo lett. a) DPR 633/72"
            Case "TD25"
                ConvertiTipo = "TD25 fattura differita di cui all'art. 21, comma 4, terzo periodo lett. b) DPR 633/72"
            Case "TD26"
                ConvertiTipo = "TD26 cessione di beni ammortizzabili e per passaggi interni (ex art.36 DPR 633/72)"
            Case "TD27"
                ConvertiTipo = "TD27 fattura per autoconsumo o per cessioni gratuite senza rivalsa"
            Case "TD28"
                ConvertiTipo = "TD28 acquisti da San Marino con IVA (fattura cartacea)"
            Case "TD29"
                ConvertiTipo = "TD29 Comunicazione per omessa o irregolare fatturazione (art. 6, comma 8, D.Lgs. 471/97)"
        End Select
    End Function
    ''' <summary>
    ''' Returns "" for any code other than TP01 to TP03, so callers get an empty label rather than
    ''' the raw code for unknown payment terms.
    ''' </summary>
    Friend Shared Function CompletaCondizioniPagamaneto(ByVal CodPag As String) As String
        CompletaCondizioniPagamaneto = ""
        Select Case CodPag
            Case "TP01"
                CompletaCondizioniPagamaneto = "TP01 pagamento a rate"
            Case "TP02"
                CompletaCondizioniPagamaneto = "TP02 pagamento completo"
            Case "TP03"
                CompletaCondizioniPagamaneto = "TP03 anticipo"
        End Select
    End Function
    ''' <summary>
    ''' Builds the label by putting the incoming code in front of the description, so "MP05" gives
    ''' "MP05 bonifico". Codes outside MP01 to MP23 give "".
    ''' </summary>
    Friend Shared Function CompletaModalitaPagamaneto(ByVal CodPag As String) As String
        CompletaModalitaPagamaneto = ""

        Select Case CodPag
            Case "MP01"
                CompletaModalitaPagamaneto = CodPag & " contanti"
            Case "MP02"
                CompletaModalitaPagamaneto = CodPag & " assegno"
            Case "MP03"
                CompletaModalitaPagamaneto = CodPag & " assegno circolare"
            Case "MP04"
                CompletaModalitaPagamaneto = CodPag & " contanti presso Tesoreria"
            Case "MP05"
                CompletaModalitaPagamaneto = CodPag & " bonifico"
            Case "MP06"
                CompletaModalitaPagamaneto = CodPag & " vaglia cambiario"
            Case "MP07"
                CompletaModalitaPagamaneto = CodPag & " bollettino bancario"
            Case "MP08"
                CompletaModalitaPagamaneto = CodPag & " carta di pagamento"
            Case "MP09"
                CompletaModalitaPagamaneto = CodPag & " RID"
            Case "MP10"
                CompletaModalitaPagamaneto = CodPag & " RID utenze"
            Case "MP11"
                CompletaModalitaPagamaneto = CodPag & " RID veloce"
            Case "MP12"
                CompletaModalitaPagamaneto = CodPag & " Riba"
            Case "MP13"
                CompletaModalitaPagamaneto = CodPag & " MAV"
            Case "MP14"
                CompletaModalitaPagamaneto = CodPag & " quietanza erario stato"
            Case "MP15"
                CompletaModalitaPagamaneto = CodPag & " giroconto su conti di contabilità speciale"
            Case "MP16"
                CompletaModalitaPagamaneto = CodPag & " domiciliazione bancaria"
            Case "MP17"
                CompletaModalitaPagamaneto = CodPag & " domiciliazione postale"
            Case "MP18"
                CompletaModalitaPagamaneto = CodPag & " bollettino di c/c postale"
            Case "MP19"
                CompletaModalitaPagamaneto = CodPag & " SEPA Direct Debit"
            Case "MP20"
                CompletaModalitaPagamaneto = CodPag & " SEPA Direct Debit CORE"
            Case "MP21"
                CompletaModalitaPagamaneto = CodPag & " SEPA Direct Debit B2B"
            Case "MP22"
                CompletaModalitaPagamaneto = CodPag & " Trattenuta su somme già riscosse"
            Case "MP23"
                CompletaModalitaPagamaneto = CodPag & " pagoPA"
        End Select
    End Function

    ''' <summary>
    ''' Reduces the CONTO values of one header's detail lines to a single header account and writes
    ''' it, with a description and the ROSSO flag, to every matching row of DS.Tables(0).
    ''' </summary>
    Private Sub VerificaContoTestataDiversi(ByVal Ntestata As Long)
        Try
            Dim ContoTestata As String = ""
            Dim rs As New ADODB.Recordset
            Dim Cont As Short = 0
            Dim VuotoPresente As Boolean = False

            Dim ContoPresente As Boolean = False
            rs = New Recordset
            ' The company code has its single quotes doubled before it goes into the SQL text. The
            ' keyset cursor is what lets RecordCount report a real row count used below.
            rs.Open("SELECT * FROM R_DatiBeniServizi WHERE CODICEAZ='" & Replace(basModulo.CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & Ntestata & "", basModulo.Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            Cont = rs.RecordCount
            Do While Not rs.EOF
                ' A null or empty CONTO marks the header as having a line without an account. The
                ' first non-empty value becomes the candidate, and any later value that differs,
                ' including an empty one, turns it into "Vedi dettaglio", which then stays.
                ' Example: A, A gives "A"; A, B gives "Vedi dettaglio".
                If Not IsDBNull(rs.Fields("CONTO").Value) Then
                    If Len(rs.Fields("CONTO").Value) = 0 Then VuotoPresente = True
                    If Len(ContoTestata) = 0 Then
                        ContoTestata = rs.Fields("CONTO").Value
                    End If
                    If ContoTestata <> rs.Fields("CONTO").Value Then
                        ContoTestata = "Vedi dettaglio"
                    End If
                Else
                    VuotoPresente = True
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            rs = Nothing
            ' With exactly one line, a missing account gives "Conto non presente" and ROSSO True.
            ' With zero or several lines, any empty or null account gives the same result, even
            ' over "Vedi dettaglio": A, null gives "Conto non presente". With zero lines the value
            ' stays "" and ROSSO stays False.
            If Cont = 1 Then
                If Len(ContoTestata) = 0 Then
                    ContoTestata = "Conto non presente"
                    ContoPresente = True
                End If
            Else
                If VuotoPresente Then
                    ContoPresente = True
                    ContoTestata = "Conto non presente"
                End If
            End If
            ' Every header row with this NTESTATA gets the same result. The description is copied
            ' from the first row of DS.Tables(1) with that NTESTATA, unless the accounts differ.
            ' If there is no such row, it stays "".
            For Each RW As DataRow In DS.Tables(0).Select("NTESTATA=" & Ntestata)
                RW.BeginEdit()
                RW("CONTOTESTATA") = ContoTestata
                RW("CONTODESCRIZIONETESTATA") = ""
                RW("ROSSO") = ContoPresente
                If ContoTestata = "Vedi dettaglio" Then
                    RW("CONTODESCRIZIONETESTATA") = ""
                Else
                    Dim RigheDescrizione As DataRow() = DS.Tables(1).Select("NTESTATA=" & Ntestata & "")
                    If RigheDescrizione.Length > 0 Then
                        RW("CONTODESCRIZIONETESTATA") = RigheDescrizione(0)("CONTODESCRIZIONE")
                    End If
                End If
                RW.EndEdit()
            Next

        Catch ex As Exception
            ' Any failure, such as a query error or a missing column, is passed to
            ' GestioneErroreNet, and the DataSet rows keep whatever was already written.
            GestioneErroreNet(0, ex.Message, "VerificaContoTestataDiversi", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reduces the DETRAIBILE values in the summary rows of RW's header to one text value: the
    ''' shared value, "Vedi dettaglio" when they differ, or "" when every row is null or there are
    ''' no rows.
    ''' </summary>
    Private Sub VerificaDetraibileTestataDiversi(ByVal RW As DataRow)
        Try
            Dim Dettraibile As Decimal = 0
            Dim DettraibileTestata As String = ""
            Dim rs As New ADODB.Recordset

            rs = New Recordset

            rs.Open("SELECT * FROM R_DATIRIEPILOGO WHERE CODICEAZ='" & Replace(basModulo.CodAnaAzienda, "'", "''") & "' AND NTESTATA=" & RW("NTESTATA") & "", basModulo.Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            ' Null values are skipped. The first non-null value is kept both as a Decimal for
            ' comparing and as text for display, using the current culture's conversion. At the
            ' first value that differs the loop stops early. Example: 100, 100 gives "100"; 100,
            ' 50 gives "Vedi dettaglio".
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("DETRAIBILE").Value) Then
                    If Len(DettraibileTestata) = 0 Then
                        Dettraibile = rs.Fields("DETRAIBILE").Value
                        DettraibileTestata = rs.Fields("DETRAIBILE").Value
                    End If
                    If Dettraibile <> CDec(rs.Fields("DETRAIBILE").Value) Then
                        DettraibileTestata = "Vedi dettaglio"
                        Exit Do
                    End If
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            rs = Nothing
            ' If RW is itself a row of the TESTATE table it is updated directly. Otherwise RW only
            ' supplies NTESTATA, and every matching row of DS.Tables(0) is updated instead. RW is
            ' reused as the loop variable for this.
            If RW.Table.TableName = "TESTATE" Then
                RW.BeginEdit()
                RW("DETRAIBILETESTATA") = DettraibileTestata
                RW.EndEdit()
            Else
                For Each row As DataRow In DS.Tables(0).Select("NTESTATA=" & RW("NTESTATA"))
                    RW = row
                    RW.BeginEdit()
                    RW("DETRAIBILETESTATA") = DettraibileTestata
                    RW.EndEdit()
                Next
            End If
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "VerificaDetraibileTestataDiversi", False)
        End Try
    End Sub


    ''' <summary>
    ''' Hides all nine integration buttons first, so that a change of launch context or of
    ''' BarEditItemRE never leaves a button from the previous state showing. It then shows a subset
    ''' only when the control was launched from outside.
    ''' </summary>
    Private Sub AbilitaBottoniGestionali()
        Me.BarButtonRegistra.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        BarButtonGestionaleA.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        BarButtonGestionaleR.Visibility = DevExpress.XtraBars.BarItemVisibility.Never

        BarButtonParcellazioneA.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        BarButtonParcellazioneR.Visibility = DevExpress.XtraBars.BarItemVisibility.Never

        BarButtonJalvevioCF.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        BarButtonJalvevioDR.Visibility = DevExpress.XtraBars.BarItemVisibility.Never

        BarButtonItemRecuperaConto.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        BarButtonJalvevioRC.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        If basModulo.AvvioEsterno Then
            ' GESTIONALE and PARCELLAZIONE show Registra and their own pair of buttons only while
            ' BarEditItemRE shows "Ricevute". ENTERPRISE shows its five buttons whatever that
            ' selector holds. Any other origin leaves all the buttons hidden.
            Select Case basModulo.PROGRAMMADIORIGINE
                Case "GESTIONALE"
                    Select Case BarEditItemRE.EditValue
                        Case "Ricevute"
                            BarButtonRegistra.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                            BarButtonGestionaleA.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                            BarButtonGestionaleR.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    End Select
                Case "PARCELLAZIONE"
                    Select Case BarEditItemRE.EditValue
                        Case "Ricevute"
                            BarButtonRegistra.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                            BarButtonParcellazioneA.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                            BarButtonParcellazioneR.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    End Select
                Case "ENTERPRISE"
                    BarButtonRegistra.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    BarButtonJalvevioCF.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    BarButtonJalvevioDR.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

                    BarButtonItemRecuperaConto.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    BarButtonJalvevioRC.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            End Select
        End If
    End Sub
End Class
