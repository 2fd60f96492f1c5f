' Shared helpers for the FatturaPA program. They save company records and their send counter,
' generate company codes, format amounts, numbers and dates for display and SQL, compare versions,
' create working folders and check for duplicate invoices. Every database routine uses the
' module-level ADODB connection `Base`, so it must be open before any of them runs. SQL text is
' built by joining strings, with each text value passed through `FmtSQLPar`. Some routines log
' errors and carry on; others let errors reach the caller.
Imports System.IO
Imports ADODB
Imports System.Runtime.InteropServices


Imports System.Drawing.Printing
Imports System.DirectoryServices.AccountManagement
Imports System.Security.AccessControl
Imports System.Security.Cryptography
Imports DevExpress.Utils.Drawing
Imports System.Runtime.CompilerServices

Imports DevExpress.Utils.Extensions
Imports Newtonsoft.Json
Imports DevExpress.Office.History
Imports DevExpress.XtraRichEdit.Utils
Imports DevExpress.Utils
Imports DevExpress.Office.Utils
Imports FatturaPA.RitornoEccezzione

Partial Module basModulo
    ''' <summary>
    ''' Shared connection used by every query in this module; none of the routines opens or closes
    ''' it.
    ''' </summary>
    Public Base As ADODB.Connection
    ''' <summary>
    ''' Root folder under which `Verificapath` creates its working subfolders; it must be set before
    ''' that call.
    ''' </summary>
    Public CartellaDtb As String
    ''' <summary>
    ''' Code of the current company; `ControlloFatturaGiaPresente` filters on it, so set it before
    ''' checking invoices.
    ''' </summary>
    Public CodAnaAzienda As String
    
    ''' <summary>
    ''' Inserts or updates the `Aziende` row keyed by `CodiceAzienda` and stores the send counter
    ''' under `IDCodice`. Returns the code used, which is newly generated when the input was empty.
    ''' There is no error handler, so ADO errors reach the caller.
    ''' </summary>
    Public Function SalvaAzienda(ByVal CodiceAzienda As String, ByVal TITOLO As String, ByVal RAGIONESOCIALE As String, ByVal NOME As String, ByVal COGNOME As String, ByVal CODICEFISCALE As String, ByVal PARTITAIVA As String, ByVal CODEORI As String, ByVal Frazione As String, ByVal INDIRIZZO As String, ByVal NUMEROCIVICO As String, ByVal COMUNE As String, ByVal CAP As String, ByVal PROVINCIA As String, ByVal NAZIONE As String, ByVal EMAIL As String, ByVal TELEFONO As String, ByVal FAX As String, ByVal ALBOPROFESSIONALE As String, ByVal PROVINCIAALBO As String, ByVal NUMEROISCRIZIONEALBO As String, ByVal DATAISCRIZIONEALBO As String, ByVal REGIMEFISCALE As String, ByVal INDIRIZZOSTABILE As String, ByVal NUMEROCIVICOSTABILE As String, ByVal COMUNESTABILE As String, ByVal CAPSTABILE As String, ByVal PROVINCIASTABILE As String, ByVal NAZIONESTABILE As String, ByVal UFFICIOREA As String, ByVal NUMEROREA As String, ByVal CAPITALESOCIALE As String, ByVal SOCIOUNICO As String, ByVal STATOLIQUIDAZIONE As String, ByVal RIFERIMENTOAMMINISTRAZIONE As String, ByVal TITOLORF As String, ByVal RAGIONESOCIALERF As String, ByVal NOMERF As String, ByVal COGNOMERF As String, ByVal PARTITAIVARF As String, ByVal CODICEFISCALERF As String, ByVal NAZIONERF As String, ByVal CODEORIRF As String, ByVal IDCodice As String, ByVal EmailT As String, ByVal TelefonoT As String, ByVal PROGRESSIVOINVIO As Long, ByVal TIPONUMERAZIONE As String, ByVal TIPOINVIO As String, ByVal Conservazione As String, ByVal FoglioStile As String, ByVal DescrizioneBollo As String, ByVal WB2 As Boolean, ByVal WBDIRETTO As Boolean, ByVal ScaricaAzMT As Boolean) As String
        Dim RsAz As New ADODB.Recordset, Ins As Boolean = False
        ' An empty code means a new company; the generated code is returned so the caller can keep
        ' it.
        If CodiceAzienda = "" Then
            CodiceAzienda = CreaCodiceAzienda()
        End If

        ' Falls back first to the tax code, then to the VAT number. For example, with both
        ' `IDCodice` and the tax code empty and VAT number "01234567890", `IDCodice` becomes
        ' "01234567890".
        If Len(IDCodice) = 0 Then IDCodice = CODICEFISCALE
        If Len(IDCodice) = 0 Then IDCodice = PARTITAIVA

        ' ADO cursor type 1 (keyset) and lock type 3 (optimistic) are needed so that `AddNew` and
        ' `Update` work on this recordset.
        RsAz.Open("SELECT * FROM Aziende WHERE CodiceAZ='" & FmtSQLPar(CodiceAzienda) & "'", Base, 1, 3)
        If RsAz.EOF Then
            RsAz.AddNew()
            RsAz.Fields("CODICEAZ").Value = CodiceAzienda
            RsAz.Fields("TIPONUMERAZIONE").Value = TIPONUMERAZIONE
            RsAz.Fields("TIPOINVIO").Value = TIPOINVIO
            ' "A" is the default only for a new row. On update an empty value keeps the stored one
            ' (see the update branch).
            If Len(Conservazione) > 0 Then RsAz.Fields("Conservazione").Value = Conservazione Else RsAz.Fields("Conservazione").Value = "A" 'Defaul Sostituzione
            RsAz.Fields("FOGLIOSTILE").Value = FoglioStile
            RsAz.Fields("ALBOPROFESSIONALE").Value = ALBOPROFESSIONALE
            RsAz.Fields("PROVINCIAALBO").Value = PROVINCIAALBO
            RsAz.Fields("NUMEROISCRIZIONEALBO").Value = NUMEROISCRIZIONEALBO
            RsAz.Fields("DATAISCRIZIONEALBO").Value = DATAISCRIZIONEALBO
            RsAz.Fields("REGIMEFISCALE").Value = REGIMEFISCALE
            RsAz.Fields("INDIRIZZOSTABILE").Value = INDIRIZZOSTABILE
            RsAz.Fields("NUMEROCIVICOSTABILE").Value = NUMEROCIVICOSTABILE
            RsAz.Fields("COMUNESTABILE").Value = COMUNESTABILE
            RsAz.Fields("CAPSTABILE").Value = CAPSTABILE
            RsAz.Fields("PROVINCIASTABILE").Value = PROVINCIASTABILE
            RsAz.Fields("NAZIONESTABILE").Value = NAZIONESTABILE
            RsAz.Fields("UFFICIOREA").Value = UFFICIOREA
            RsAz.Fields("NUMEROREA").Value = NUMEROREA
            RsAz.Fields("CAPITALESOCIALE").Value = CAPITALESOCIALE
            RsAz.Fields("SOCIOUNICO").Value = SOCIOUNICO
            RsAz.Fields("STATOLIQUIDAZIONE").Value = STATOLIQUIDAZIONE
            RsAz.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = RIFERIMENTOAMMINISTRAZIONE
            RsAz.Fields("TITOLORF").Value = TITOLORF
            RsAz.Fields("RAGIONESOCIALERF").Value = RAGIONESOCIALERF
            RsAz.Fields("NOMERF").Value = NOMERF
            RsAz.Fields("COGNOMERF").Value = COGNOMERF
            RsAz.Fields("PARTITAIVARF").Value = PARTITAIVARF
            RsAz.Fields("CODICEFISCALERF").Value = CODICEFISCALERF
            RsAz.Fields("NAZIONERF").Value = NAZIONERF
            RsAz.Fields("CODEORIRF").Value = CODEORIRF
            RsAz.Fields("IDCODICE").Value = IDCodice
            RsAz.Fields("EMAILT").Value = EmailT
            RsAz.Fields("TELEFONOT").Value = TelefonoT
            RsAz.Fields("CODEORI").Value = CODEORI
            RsAz.Fields("WB2").Value = False
            RsAz.Fields("WBDIRETTO").Value = False
            Ins = True
        End If

        ' These fields are written on both insert and update, so an empty argument clears the
        ' stored value.
        RsAz.Fields("PROGRESSIVOINVIO").Value = PROGRESSIVOINVIO
        RsAz.Fields("TITOLO").Value = TITOLO
        RsAz.Fields("RAGIONESOCIALE").Value = RAGIONESOCIALE
        RsAz.Fields("NOME").Value = NOME
        RsAz.Fields("COGNOME").Value = COGNOME
        RsAz.Fields("CODICEFISCALE").Value = CODICEFISCALE
        RsAz.Fields("PARTITAIVA").Value = PARTITAIVA
        RsAz.Fields("Frazione").Value = Frazione
        RsAz.Fields("INDIRIZZO").Value = INDIRIZZO
        RsAz.Fields("NUMEROCIVICO").Value = NUMEROCIVICO
        RsAz.Fields("COMUNE").Value = COMUNE
        RsAz.Fields("CAP").Value = CAP
        RsAz.Fields("PROVINCIA").Value = PROVINCIA
        RsAz.Fields("NAZIONE").Value = NAZIONE
        RsAz.Fields("EMAIL").Value = EMAIL
        RsAz.Fields("TELEFONO").Value = TELEFONO
        RsAz.Fields("FAX").Value = FAX
        RsAz.Fields("DescrizioneBollo").Value = DescrizioneBollo
        RsAz.Fields("WB2").Value = WB2
        RsAz.Fields("WBDIRETTO").Value = WBDIRETTO
        RsAz.Fields("ScaricaAzMT").Value = ScaricaAzMT


        ' On update the same fields as the insert block are rewritten. Callers must pass every
        ' value, even unchanged ones, or the stored data is replaced with what they pass.
        If Ins = False Then
            RsAz.Fields("CODEORI").Value = CODEORI
            RsAz.Fields("TIPONUMERAZIONE").Value = TIPONUMERAZIONE
            RsAz.Fields("TIPOINVIO").Value = TIPOINVIO
            If Len(Conservazione) > 0 Then RsAz.Fields("Conservazione").Value = Conservazione
            RsAz.Fields("FOGLIOSTILE").Value = FoglioStile
            RsAz.Fields("ALBOPROFESSIONALE").Value = ALBOPROFESSIONALE
            RsAz.Fields("PROVINCIAALBO").Value = PROVINCIAALBO
            RsAz.Fields("NUMEROISCRIZIONEALBO").Value = NUMEROISCRIZIONEALBO
            RsAz.Fields("DATAISCRIZIONEALBO").Value = DATAISCRIZIONEALBO
            RsAz.Fields("REGIMEFISCALE").Value = REGIMEFISCALE
            RsAz.Fields("INDIRIZZOSTABILE").Value = INDIRIZZOSTABILE
            RsAz.Fields("NUMEROCIVICOSTABILE").Value = NUMEROCIVICOSTABILE
            RsAz.Fields("COMUNESTABILE").Value = COMUNESTABILE
            RsAz.Fields("CAPSTABILE").Value = CAPSTABILE
            RsAz.Fields("PROVINCIASTABILE").Value = PROVINCIASTABILE
            RsAz.Fields("NAZIONESTABILE").Value = NAZIONESTABILE
            RsAz.Fields("UFFICIOREA").Value = UFFICIOREA
            RsAz.Fields("NUMEROREA").Value = NUMEROREA
            RsAz.Fields("CAPITALESOCIALE").Value = CAPITALESOCIALE
            RsAz.Fields("SOCIOUNICO").Value = SOCIOUNICO
            RsAz.Fields("STATOLIQUIDAZIONE").Value = STATOLIQUIDAZIONE
            RsAz.Fields("RIFERIMENTOAMMINISTRAZIONE").Value = RIFERIMENTOAMMINISTRAZIONE
            RsAz.Fields("TITOLORF").Value = TITOLORF
            RsAz.Fields("RAGIONESOCIALERF").Value = RAGIONESOCIALERF
            RsAz.Fields("NOMERF").Value = NOMERF
            RsAz.Fields("COGNOMERF").Value = COGNOMERF
            RsAz.Fields("PARTITAIVARF").Value = PARTITAIVARF
            RsAz.Fields("CODICEFISCALERF").Value = CODICEFISCALERF
            RsAz.Fields("NAZIONERF").Value = NAZIONERF
            RsAz.Fields("CODEORIRF").Value = CODEORIRF
            RsAz.Fields("IDCODICE").Value = IDCodice
            RsAz.Fields("EMAILT").Value = EmailT
            RsAz.Fields("TELEFONOT").Value = TelefonoT
        End If

        ' Runs on the pending row before `Update`, so anything it changes is saved with the rest.
        ControlloBitNulli(RsAz)

        RsAz.Update()
        RsAz.Close()

        'Gestione Progrssivi Invio
        RsAz = New ADODB.Recordset
        ' The counter row is keyed by `IDCodice`, not by company code. Companies that share an
        ' `IDCodice` share one counter, and the last save wins.
        RsAz.Open("SELECT * FROM PROGRESSIVOINVIO WHERE CODICEFISCALE='" & FmtSQLPar(IDCodice) & "'", Base, 1, 3)
        If RsAz.EOF Then
            RsAz.AddNew()
            RsAz.Fields("CODICEFISCALE").Value = IDCodice
        End If
        ' The counter is overwritten with the caller's value, not incremented.
        RsAz.Fields("NRPROGRESSIVOINVIO").Value = PROGRESSIVOINVIO
        RsAz.Update()
        RsAz.Close()
        RsAz = Nothing

        SalvaAzienda = CodiceAzienda

    End Function

    ''' <summary>
    ''' Builds a numeric code not yet present in `Aziende`. It starts from the row count and tries
    ''' count+1, count+2 and so on until one is free. Example: 3 rows with codes "1","2","3".
    ''' Candidate "3" is taken, so "4" is tried and returned. An empty table yields "0".
    ''' </summary>
    Public Function CreaCodiceAzienda() As String
        On Error GoTo ErrorHandler
        Dim Rs As New ADODB.Recordset, i As Integer = 1
        Rs.Open("SELECT COUNT(*) FROM Aziende", Base, 3, 1)
        CreaCodiceAzienda = Rs.Fields(0).Value
        Rs.Close()

        Do While True
            Rs.Open("SELECT * FROM Aziende WHERE CodiceAZ='" & CreaCodiceAzienda & "'", Base, 3, 1)
            If Rs.EOF Then
                Rs.Close()
                Exit Do
            Else
                Rs.Close()
                ' The count is read again on each pass, so the candidate is always the current
                ' count plus the attempt number.
                Rs.Open("SELECT COUNT(*) FROM Aziende", Base, 3, 1)
                CreaCodiceAzienda = (Rs.Fields(0).Value + i)
                i += 1
                Rs.Close()
            End If
        Loop
        Exit Function

' The error is logged through the shared handler and then rethrown, so the caller still sees the
' failure.
ErrorHandler:
        Dim ErrCorrente As Exception = Err.GetException()
        basGestioneErrore.GestioneErroreNet(Err.Number, Err.Description, "CreaCodiceAzienda", False)
        ' Errors are logged and then passed on to the caller.
        Throw ErrCorrente
    End Function

    ''' <summary>
    ''' Turns an amount string into a whole number with group separators. Blank or non-numeric input
    ''' gives "0". Values strictly between 0 and 1 become 1, so a small positive amount never shows
    ''' as zero. `CLng` rounds halves to even. Examples: "0.3" → "1", "2.5" → "2", "-0.4" → "0".
    ''' </summary>
    Public Function ArrotondaImporto(ByVal Importo As String) As String
        If Trim(Importo) = "" Then Importo = "0"
        If Not (IsNumeric(Importo)) Then Importo = "0"
        If CDbl(Importo) > 0 And CDbl(Importo) < 1 Then
            Importo = 1
        End If
        ArrotondaImporto = FormatNumber(CLng(Importo), 0)
    End Function

    ''' <summary>
    ''' Left-pads an integer to `Lung` digits: ("42", 5) → "00042". Longer numbers are not cut:
    ''' ("123456", 3) → "123456". Non-numeric text makes `CLng` throw, and there is no handler.
    ''' </summary>
    Public Function FormattaNumero(ByVal Stringa As String, ByVal Lung As Integer) As String
        If Trim(Stringa) = "" Then Stringa = "0"

        Dim i As Integer, FMT As String = ""
        For i = 1 To Lung
            FMT = FMT & "0"
        Next

        FormattaNumero = Format(CLng(Stringa), FMT)

    End Function

    Public Sub Aspetta(Millisecondi As Long)

        System.Threading.Thread.Sleep(Millisecondi)

    End Sub

    ''' <summary>
    ''' With `Minore` True, returns True when version V (Maj.Min.Rev) is lower than N. With `Minore`
    ''' False, returns True when V is higher. Each later part counts only when the earlier parts are
    ''' not greater. Example: V=2.0.3, N=2.1.0, `Minore` True → True. Equal versions give False.
    ''' </summary>
    Public Function ControlloVersione(ByVal MajV As Integer, ByVal MinV As Integer, ByVal RevV As Integer, ByVal MajN As Integer, ByVal MinN As Integer, ByVal RevN As Integer, ByVal Minore As Boolean) As Boolean
        ControlloVersione = False

        If Minore Then
            If MajV < MajN Then
                ControlloVersione = True
                Exit Function
            ElseIf MinV < MinN And Not MajV > MajN Then
                ControlloVersione = True
                Exit Function
            ElseIf RevV < RevN And Not MajV > MajN And Not MinV > MinN Then
                ControlloVersione = True
                Exit Function
            End If
        Else
            ' Mirror of the branch above with the roles of V and N swapped; the nested single-line
            ' Ifs act as And conditions.
            If MajN < MajV Then ControlloVersione = True : Exit Function
            If MinN < MinV Then If Not MajN > MajV Then ControlloVersione = True : Exit Function
            If RevN < RevV Then If Not MajN > MajV Then If Not MinN > MinV Then ControlloVersione = True : Exit Function
        End If
    End Function

    ''' <summary>
    ''' Ensures the three working subfolders exist. `CreateDirectory` also creates a missing
    ''' `CartellaDtb`. A failure is logged and swallowed, and folders already made stay in place.
    ''' </summary>
    Public Sub Verificapath()
        Try

            If Not System.IO.Directory.Exists(CartellaDtb & "\Filexml") Then System.IO.Directory.CreateDirectory(CartellaDtb & "\Filexml")
            If Not System.IO.Directory.Exists(CartellaDtb & "\FileFirmati") Then System.IO.Directory.CreateDirectory(CartellaDtb & "\FileFirmati")
            If Not System.IO.Directory.Exists(CartellaDtb & "\Email") Then System.IO.Directory.CreateDirectory(CartellaDtb & "\Email")

        Catch ex As Exception
            basGestioneErrore.GestioneErroreNet(0, ex.Message, "Verificapath", False)
        End Try
    End Sub

    ''' <summary>
    ''' Formats a date as an SQL literal. The server type comes from the user's registry setting
    ''' unless `ServerEsterno` overrides it. Access (or blank) gives `#...#` with `Formato`. Any
    ''' other server gives a quoted yyyy/MM/dd string and ignores `Formato`. As in any .NET custom
    ''' pattern, "/" is written as the current culture's date separator.
    ''' </summary>
    Public Function DQ(ByVal DataVB As DateTime, Optional ByVal Formato As String = "MM/dd/yyyy", Optional ByVal ServerEsterno As String = "") As String
        Dim TipoServer As String = GetSetting("FatturaPAUI", "Costanti", "TipoServer", "ACCESS")
        If Len(ServerEsterno) > 0 Then TipoServer = ServerEsterno
        If TipoServer = "" OrElse TipoServer = "ACCESS" Then
            Return "#" & Format(DataVB, Formato) & "#"
        Else
            Return "'" & Format(DataVB, "yyyy/MM/dd") & "'"
        End If
    End Function

    ''' <summary>
    ''' Returns False only for the eight listed codes and True for anything else, including empty or
    ''' unknown codes. The match is case-sensitive, so "gb" returns True.
    ''' </summary>
    Public Function StatoConValutaEuro(ByVal cStato As String) As Boolean

        Select Case cStato
            Case "BG", "CZ", "DK", "GB", "HU", "PL", "RO", "SE"
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside an SQL string literal. After inserting
    ''' a quote, `i` skips it so the same quote is not doubled twice. `Len(Par)` is re-read each
    ''' pass as the string grows. Example: "O'Neil" → "O''Neil".
    ''' </summary>
    Public Function FmtSQLPar(ByVal Par As String) As String
        Dim i As Integer = 1
        Do While i <= Len(Par)
            If Mid(Par, i, 1) = "'" Then
                Par = Left(Par, i) & "'" & Mid(Par, i + 1)
                i += 1
            End If
            i += 1
        Loop
        FmtSQLPar = Par
    End Function

    ''' <summary>
    ''' Search result shared with `frmRicerca`. `CercaStato` does not clear it before opening the
    ''' dialog, so whatever it holds afterwards is used.
    ''' </summary>
    Public RisultatoRicerca As String
    ''' <summary>
    ''' `OggettoTXT` is late-bound; any object with a `Text` property works. The text is replaced
    ''' only when the search returns a non-empty result.
    ''' </summary>
    Public Sub CercaStato(ByVal OggettoTXT As Object)
        Try

            Dim mf As New frmRicerca
            mf.CortruisciRicerca("Stati", "", Nothing)
            mf.ShowDialog()

            If Len(RisultatoRicerca) > 0 Then
                OggettoTXT.Text = RisultatoRicerca
            End If

        Catch ex As Exception
            basGestioneErrore.GestioneErroreNet(0, ex.Message, "CercaStato", False)
        End Try
    End Sub

    ''' <summary>
    ''' Advances a single-row header counter and returns the new value. Example: stored 41 → 42. An
    ''' empty table gets a row with 1. Only the first row is read. Errors are not caught.
    ''' </summary>
    Public Function NumeraTestata() As Long
        Dim Rs As New ADODB.Recordset
        NumeraTestata = 1

        Rs.Open("SELECT * FROM CONTATORETESTATA", Base, 1, 3)
        If Not Rs.EOF Then
            Rs.Fields("NTESTATA").Value = Rs.Fields("NTESTATA").Value + 1
            Rs.Update()
            NumeraTestata = Rs.Fields("NTESTATA").Value
        Else
            Rs.AddNew()
            Rs.Fields("NTESTATA").Value = 1
            Rs.Update()
            NumeraTestata = Rs.Fields("NTESTATA").Value
        End If

        Rs.Close()
        Rs = Nothing
    End Function

    ''' <summary>
    ''' Pads numeric invoice numbers to ten digits ("123" → "0000000123") and returns other text
    ''' unchanged ("A/12" stays "A/12"). Empty input returns "". A number outside the Long range
    ''' makes `CLng` throw; the error is logged and "" is returned.
    ''' </summary>
    Public Function FormattaNfatt(ByVal Nfatt As String) As String
        FormattaNfatt = ""
        Try

            If Len(Nfatt) = 0 Then Exit Function
            If IsNumeric(Nfatt) Then FormattaNfatt = Format(CLng(Nfatt), "0000000000") Else FormattaNfatt = Nfatt

        Catch ex As Exception
            basGestioneErrore.GestioneErroreNet(0, ex.Message, "basCostanti - FormattaNfatt", False)
        End Try
    End Function

    ''' <summary>
    ''' True when a sale invoice (`TIPOAV='V'`) with this number and date already exists for
    ''' `CodAnaAzienda`. The date is compared as text, so the stored `DATA` must use the same
    ''' short-date form as the current culture. On any error, including an unparsable date, the
    ''' error is logged and the result is False.
    ''' </summary>
    Public Function ControlloFatturaGiaPresente(ByVal Nfatt As String, ByVal DataFatt As String) As Boolean
        ControlloFatturaGiaPresente = False
        Try

            ' Normalizes the date to the culture's short date so that differently written inputs
            ' for the same day match the same stored text.
            If Len(DataFatt) > 0 Then DataFatt = FormatDateTime(CDate(DataFatt), DateFormat.ShortDate)
            Dim Rs As New ADODB.Recordset
            Rs.Open("SELECT * FROM T_DATIGENERALI WHERE CODICEAZ='" & FmtSQLPar(CodAnaAzienda) & "' AND NUMERO='" & FmtSQLPar(Nfatt) & "' AND DATA='" & FmtSQLPar(DataFatt) & "' AND T_DatiGenerali.TIPOAV='V'", Base, 1, 1)
            If Not Rs.EOF Then ControlloFatturaGiaPresente = True
            Rs.Close()
            Rs = Nothing

        Catch ex As Exception
            basGestioneErrore.GestioneErroreNet(0, ex.Message, "ControlloFatturaGiaPresente", False)
        End Try
    End Function

End Module
