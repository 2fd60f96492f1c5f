' Prefills the cessionario section of the form from the most recent matching T_CESSIONARIO row,
' then sets the cmbSP combo from the summary rows stored for that same row's NTESTATA.
' CaricaCessionario chooses its search key from whichever identifying textbox the user filled in,
' copies the found row into the form's textboxes and passes the row's NTESTATA to
' VerificaSPCLiente, which probes R_DATIRIEPILOGO. Both methods read through the shared ADODB
' connection Base and filter or look up by the company code basModulo.CodAnaAzienda. Nothing is
' loaded unless the form-level NTestata is zero.
Imports System.Drawing.Printing
Imports quaviRel.XMLFatturaClienteFornitore
Imports quaviRel.XMLFatturaDatiEx
Imports quaviRel.XMLFatturaDatiTrasmissione
Imports quaviRel.XMLFatturaGenerale
Imports clsRaccordoGestionali
Imports DevExpress.Pdf
Imports System.Data.SqlClient
Imports System.Xml.Schema
Imports DevExpress.Mvvm.Native
Imports DevExpress.Printing.Core
Imports DevExpress.Mvvm.Internal
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.ImageSlider.Cloning
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraRichEdit
Imports DevExpress.Data.Printing
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraScheduler.Outlook.Interop
Imports DevExpress.XtraEditors.Filtering
Imports DevExpress.XtraEditors.Filtering.Templates
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors.Code
Imports DevExpress.Data.Async
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Partial Public Class frmFatturadev
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Runs up to three lookups in a fixed order, each gated on which of the VAT number, fiscal
    ''' code and company name textboxes are empty, then falls back to the company record for the
    ''' administration reference. Because the first two lookups fill txtRAGIONESOCIALE on a hit, a
    ''' VAT-number match skips the fiscal-code lookup, and the name lookup runs only when the user
    ''' typed just a name.
    ''' </summary>
    Private Sub CaricaCessionario()
        ' Declared outside the Try so the Finally block can still close it after a failure in the
        ' middle of a read.
        Dim rs As ADODB.Recordset = Nothing
        Try
            ' With a non-zero NTestata the sub leaves every field exactly as it is.
            If NTestata <> 0 Then Exit Sub
            Dim Ntestatafat As Long
            rs = New ADODB.Recordset
            ' Searches by VAT number only while the name is still blank, so a name the user
            ' already entered is never overwritten. TOP 1 with ORDER BY NTESTATA DESC takes the
            ' newest row: if rows 12 and 40 share the number, row 40 is used.
            If Len(txtPARTITAIVA.Text) > 0 And Len(txtRAGIONESOCIALE.Text) = 0 Then
                rs.Open("SELECT TOP 1 * FROM T_CESSIONARIO WHERE PARTITAIVA='" & Replace(txtPARTITAIVA.Text, "'", "''") & "' ORDER BY NTESTATA DESC", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                If Not rs.EOF Then
                    ' Every identity and address column except the search key itself is copied
                    ' straight into its textbox.
                    txtRAGIONESOCIALE.Text = rs.Fields("RAGIONESOCIALE").Value
                    txtCODICEFISCALE.Text = rs.Fields("CODICEFISCALE").Value
                    txtCODEORI.Text = rs.Fields("CODEORI").Value
                    txtINDIRIZZO.Text = rs.Fields("INDIRIZZO").Value
                    txtNUMEROCIVICO.Text = rs.Fields("NUMEROCIVICO").Value
                    txtCAP.Text = rs.Fields("CAP").Value
                    txtCOMUNE.Text = rs.Fields("COMUNE").Value
                    txtPROVINCIA.Text = rs.Fields("PROVINCIA").Value
                    txtNAZIONE.Text = rs.Fields("NAZIONE").Value
                    txtCodiceUffAmm.Text = rs.Fields("CODICEDESTINATARIOPA").Value
                    ' Optional columns are written only when not null, so a null column leaves
                    ' whatever text the textbox already held.
                    If Not IsDBNull(rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then txtRIFERIMENTOAMMINISTRAZIONE.Text = rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                    If Not IsDBNull(rs.Fields("INDIRIZZOSTABILE").Value) Then txtINDIRIZZOSTABILE.Text = rs.Fields("INDIRIZZOSTABILE").Value
                    If Not IsDBNull(rs.Fields("NUMEROCIVICOSTABILE").Value) Then txtNUMEROCIVICOSTABILE.Text = rs.Fields("NUMEROCIVICOSTABILE").Value
                    If Not IsDBNull(rs.Fields("CAPSTABILE").Value) Then txtCAPSTABILE.Text = rs.Fields("CAPSTABILE").Value
                    If Not IsDBNull(rs.Fields("COMUNESTABILE").Value) Then txtCOMUNESTABILE.Text = rs.Fields("COMUNESTABILE").Value
                    If Not IsDBNull(rs.Fields("PROVINCIASTABILE").Value) Then txtPROVINCIASTABILE.Text = rs.Fields("PROVINCIASTABILE").Value
                    If Not IsDBNull(rs.Fields("NAZIONESTABILE").Value) Then txtNAZIONESTABILE.Text = rs.Fields("NAZIONESTABILE").Value

                    ' The RF group and PEC follow the same rule: they are skipped on null.
                    If Not IsDBNull(rs.Fields("NAZIONERF").Value) Then txtNAZIONERF.Text = rs.Fields("NAZIONERF").Value
                    If Not IsDBNull(rs.Fields("PARTITAIVARF").Value) Then txtPARTITAIVARF.Text = rs.Fields("PARTITAIVARF").Value
                    If Not IsDBNull(rs.Fields("RAGIONESOCIALERF").Value) Then txtRAGIONESOCIALERF.Text = rs.Fields("RAGIONESOCIALERF").Value
                    If Not IsDBNull(rs.Fields("NOMERF").Value) Then txtNOMERF.Text = rs.Fields("NOMERF").Value
                    If Not IsDBNull(rs.Fields("COGNOMERF").Value) Then txtCOGNOMERF.Text = rs.Fields("COGNOMERF").Value
                    If Not IsDBNull(rs.Fields("PEC").Value) Then txtPEC.Text = rs.Fields("PEC").Value
                    ' Keeps the matched row's NTESTATA so VerificaSPCLiente can inspect the
                    ' summary rows stored under it.
                    Ntestatafat = rs.Fields("ntestata").Value

                    VerificaSPCLiente(Ntestatafat)
                End If
                ' Closing and clearing rs here means the Finally block only has work to do if an
                ' exception interrupts a branch.
                rs.Close()
                rs = Nothing
            End If
            ' Reached with the name still empty only if the VAT lookup was skipped or found
            ' nothing. Here the VAT number is taken from the row and the fiscal code stays as
            ' typed.
            If Len(txtCODICEFISCALE.Text) > 0 And Len(txtRAGIONESOCIALE.Text) = 0 Then
                rs = New ADODB.Recordset
                rs.Open("SELECT TOP 1 * FROM T_CESSIONARIO WHERE CODICEFISCALE='" & Replace(txtCODICEFISCALE.Text, "'", "''") & "' ORDER BY NTESTATA DESC", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                If Not rs.EOF Then
                    txtRAGIONESOCIALE.Text = rs.Fields("RAGIONESOCIALE").Value
                    txtPARTITAIVA.Text = rs.Fields("PARTITAIVA").Value
                    txtCODEORI.Text = rs.Fields("CODEORI").Value
                    txtINDIRIZZO.Text = rs.Fields("INDIRIZZO").Value
                    txtNUMEROCIVICO.Text = rs.Fields("NUMEROCIVICO").Value
                    txtCAP.Text = rs.Fields("CAP").Value
                    txtCOMUNE.Text = rs.Fields("COMUNE").Value
                    txtPROVINCIA.Text = rs.Fields("PROVINCIA").Value
                    txtNAZIONE.Text = rs.Fields("NAZIONE").Value
                    txtCodiceUffAmm.Text = rs.Fields("CODICEDESTINATARIOPA").Value
                    If Not IsDBNull(rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then txtRIFERIMENTOAMMINISTRAZIONE.Text = rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                    If Not IsDBNull(rs.Fields("INDIRIZZOSTABILE").Value) Then txtINDIRIZZOSTABILE.Text = rs.Fields("INDIRIZZOSTABILE").Value
                    If Not IsDBNull(rs.Fields("NUMEROCIVICOSTABILE").Value) Then txtNUMEROCIVICOSTABILE.Text = rs.Fields("NUMEROCIVICOSTABILE").Value
                    If Not IsDBNull(rs.Fields("CAPSTABILE").Value) Then txtCAPSTABILE.Text = rs.Fields("CAPSTABILE").Value
                    If Not IsDBNull(rs.Fields("COMUNESTABILE").Value) Then txtCOMUNESTABILE.Text = rs.Fields("COMUNESTABILE").Value
                    If Not IsDBNull(rs.Fields("PROVINCIASTABILE").Value) Then txtPROVINCIASTABILE.Text = rs.Fields("PROVINCIASTABILE").Value
                    If Not IsDBNull(rs.Fields("NAZIONESTABILE").Value) Then txtNAZIONESTABILE.Text = rs.Fields("NAZIONESTABILE").Value

                    If Not IsDBNull(rs.Fields("NAZIONERF").Value) Then txtNAZIONERF.Text = rs.Fields("NAZIONERF").Value
                    If Not IsDBNull(rs.Fields("PARTITAIVARF").Value) Then txtPARTITAIVARF.Text = rs.Fields("PARTITAIVARF").Value
                    If Not IsDBNull(rs.Fields("RAGIONESOCIALERF").Value) Then txtRAGIONESOCIALERF.Text = rs.Fields("RAGIONESOCIALERF").Value
                    If Not IsDBNull(rs.Fields("NOMERF").Value) Then txtNOMERF.Text = rs.Fields("NOMERF").Value
                    If Not IsDBNull(rs.Fields("COGNOMERF").Value) Then txtCOGNOMERF.Text = rs.Fields("COGNOMERF").Value
                    If Not IsDBNull(rs.Fields("PEC").Value) Then txtPEC.Text = rs.Fields("PEC").Value
                    Ntestatafat = rs.Fields("ntestata").Value

                    VerificaSPCLiente(Ntestatafat)

                End If
                rs.Close()
                rs = Nothing
            End If
            ' Needs both identifiers blank, so it only runs when the user entered nothing but a
            ' name. The literal goes through basModulo.FmtSQLPar rather than the quote doubling
            ' used above.
            If Len(txtRAGIONESOCIALE.Text) > 0 And Len(txtCODICEFISCALE.Text) = 0 And Len(txtPARTITAIVA.Text) = 0 Then
                rs = New ADODB.Recordset
                rs.Open("SELECT TOP 1 * FROM T_CESSIONARIO WHERE RAGIONESOCIALE='" & basModulo.FmtSQLPar(txtRAGIONESOCIALE.Text) & "' ORDER BY NTESTATA DESC", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                If Not rs.EOF Then
                    txtCODICEFISCALE.Text = rs.Fields("CODICEFISCALE").Value
                    txtPARTITAIVA.Text = rs.Fields("PARTITAIVA").Value
                    txtCODEORI.Text = rs.Fields("CODEORI").Value
                    txtINDIRIZZO.Text = rs.Fields("INDIRIZZO").Value
                    txtNUMEROCIVICO.Text = rs.Fields("NUMEROCIVICO").Value
                    txtCAP.Text = rs.Fields("CAP").Value
                    txtCOMUNE.Text = rs.Fields("COMUNE").Value
                    txtPROVINCIA.Text = rs.Fields("PROVINCIA").Value
                    txtNAZIONE.Text = rs.Fields("NAZIONE").Value
                    txtCodiceUffAmm.Text = rs.Fields("CODICEDESTINATARIOPA").Value
                    If Not IsDBNull(rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then txtRIFERIMENTOAMMINISTRAZIONE.Text = rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                    ' NTESTATA is read before the optional columns in this branch. The order has
                    ' no effect because VerificaSPCLiente is called only after all the columns are
                    ' copied.
                    Ntestatafat = rs.Fields("ntestata").Value
                    If Not IsDBNull(rs.Fields("INDIRIZZOSTABILE").Value) Then txtINDIRIZZOSTABILE.Text = rs.Fields("INDIRIZZOSTABILE").Value
                    If Not IsDBNull(rs.Fields("NUMEROCIVICOSTABILE").Value) Then txtNUMEROCIVICOSTABILE.Text = rs.Fields("NUMEROCIVICOSTABILE").Value
                    If Not IsDBNull(rs.Fields("CAPSTABILE").Value) Then txtCAPSTABILE.Text = rs.Fields("CAPSTABILE").Value
                    If Not IsDBNull(rs.Fields("COMUNESTABILE").Value) Then txtCOMUNESTABILE.Text = rs.Fields("COMUNESTABILE").Value
                    If Not IsDBNull(rs.Fields("PROVINCIASTABILE").Value) Then txtPROVINCIASTABILE.Text = rs.Fields("PROVINCIASTABILE").Value
                    If Not IsDBNull(rs.Fields("NAZIONESTABILE").Value) Then txtNAZIONESTABILE.Text = rs.Fields("NAZIONESTABILE").Value

                    If Not IsDBNull(rs.Fields("NAZIONERF").Value) Then txtNAZIONERF.Text = rs.Fields("NAZIONERF").Value
                    If Not IsDBNull(rs.Fields("PARTITAIVARF").Value) Then txtPARTITAIVARF.Text = rs.Fields("PARTITAIVARF").Value
                    If Not IsDBNull(rs.Fields("RAGIONESOCIALERF").Value) Then txtRAGIONESOCIALERF.Text = rs.Fields("RAGIONESOCIALERF").Value
                    If Not IsDBNull(rs.Fields("NOMERF").Value) Then txtNOMERF.Text = rs.Fields("NOMERF").Value
                    If Not IsDBNull(rs.Fields("COGNOMERF").Value) Then txtCOGNOMERF.Text = rs.Fields("COGNOMERF").Value
                    If Not IsDBNull(rs.Fields("PEC").Value) Then txtPEC.Text = rs.Fields("PEC").Value
                    VerificaSPCLiente(Ntestatafat)
                End If
                rs.Close()
                rs = Nothing
            End If
            ' Applies when the administration reference is still blank after the lookups,
            ' including when none matched. The value then comes from the Aziende row for the
            ' current CodAnaAzienda.
            If Len(txtRIFERIMENTOAMMINISTRAZIONE.Text) = 0 Then
                rs = New ADODB.Recordset
                rs.Open("SELECT * FROM Aziende WHERE CodiceAZ='" & basModulo.CodAnaAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
                If Not rs.EOF Then
                    If Not IsDBNull(rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value) Then txtRIFERIMENTOAMMINISTRAZIONE.Text = rs.Fields("RIFERIMENTOAMMINISTRAZIONE").Value
                End If
                rs.Close()
                rs = Nothing
            End If

        Catch ex As Exception
            ' Any failure is reported under this method's name and the sub ends. Textboxes filled
            ' before the failure keep their new values.
            GestioneErroreNet(0, ex.Message, "CaricaCessionario", False)
        Finally
            ' State is a bit flag, so it is masked with adStateOpen. The recordset is closed only
            ' if it is still open, which happens when an exception struck between Open and Close.
            If rs IsNot Nothing AndAlso (rs.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rs.Close()
        End Try
    End Sub

    Private Sub VerificaSPCLiente(NTestatacessionario As Long)
        ' Cleared first, so when no query matches the combo ends up blank instead of showing the
        ' previous buyer's value.
        cmbSP.Text = ""

        Try
            Dim rs As New ADODB.Recordset
            rs = New ADODB.Recordset
            rs.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestatacessionario & " AND CODICEAZ='" & basModulo.CodAnaAzienda & "' AND ESIGIBILITAIVA='S'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not rs.EOF Then
                cmbSP.EditValue = "S"
                rs.Close()
                rs = Nothing
                ' Leaving as soon as a row is found is what enforces the S, I, D precedence.
                Exit Sub
            End If
            rs.Close()
            rs = Nothing
            rs = New ADODB.Recordset
            ' Reached only when no 'S' row exists.
            rs.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestatacessionario & " AND CODICEAZ='" & basModulo.CodAnaAzienda & "' AND ESIGIBILITAIVA='I'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not rs.EOF Then
                cmbSP.EditValue = "I"
                rs.Close()
                rs = Nothing
                Exit Sub
            End If
            rs.Close()
            rs = Nothing
            rs = New ADODB.Recordset
            ' Last candidate. If this query is empty too, cmbSP keeps the blank text set at the
            ' start.
            rs.Open("SELECT * FROM R_DATIRIEPILOGO WHERE NTESTATA=" & NTestatacessionario & " AND CODICEAZ='" & basModulo.CodAnaAzienda & "' AND ESIGIBILITAIVA='D'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not rs.EOF Then
                cmbSP.EditValue = "D"
                rs.Close()
                rs = Nothing
                Exit Sub
            End If
            rs.Close()
            rs = Nothing
        Catch ex As Exception
            ' Errors are reported under this method's name, and cmbSP keeps whatever value it held
            ' when the failure occurred.
            GestioneErroreNet(0, ex.Message, "VerificaSPCLiente", False)
        End Try
    End Sub
End Class
