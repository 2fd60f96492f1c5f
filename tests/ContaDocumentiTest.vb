' The document counters (006 clsContaDocumenti): frmAbout's link opens them through
' clsFatturaPA.ApriFormContatori; the screen counts the documents of each year and type, issued and
' received, in the program's database (found through the registry, as the program finds it).
Public Class ContaDocumentiTest
    Implements IDisposable

    ''' <summary>
    ''' The folder is created only by CreaDati, which is why Dispose checks that it exists.
    ''' </summary>
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "contadocumenti-" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Cartella) Then Directory.Delete(Cartella, True)
    End Sub

    ' Dati.mdb with the invoices header table and the given documents (date, type, V/A).
    Private Sub CreaDati(ParamArray Documenti As Object()())
        Directory.CreateDirectory(Cartella)
        Dim Dati = Path.Combine(Cartella, "Dati.mdb")
        File.WriteAllBytes(Dati, New Byte() {})
        Dim Base As New ADODB.Connection
        Base.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Dati & ";")
        Base.Execute("CREATE TABLE T_DATIGENERALI (CODICEAZ TEXT(6), NTESTATA LONG, NUMERO TEXT(20), DATAREALE DATETIME, TIPODOC TEXT(4), TIPOAV TEXT(1))")
        Dim Rs As New ADODB.Recordset
        ' A keyset cursor with optimistic locking gives an updatable recordset for AddNew and
        ' Update.
        Rs.Open("SELECT * FROM T_DATIGENERALI", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        For i = 0 To Documenti.Length - 1
            Rs.AddNew()
            Rs.Fields("CODICEAZ").Value = "000001"
            ' NTESTATA and NUMERO are the document's 1-based position in the argument list.
            Rs.Fields("NTESTATA").Value = i + 1
            Rs.Fields("NUMERO").Value = CStr(i + 1)
            Rs.Fields("DATAREALE").Value = Documenti(i)(0)
            Rs.Fields("TIPODOC").Value = Documenti(i)(1)
            Rs.Fields("TIPOAV").Value = Documenti(i)(2)
            Rs.Update()
        Next
        Rs.Close()
        Base.Close()
        ' Stores the database path in the registry value the program reads to find its database.
        SaveSetting("FatturaPAUI", "Costanti", "Connessione", Dati)
    End Sub

    ' Opens the counters as frmAbout does and returns what the screen's grid shows (years, then types).
    Private Function ApriContatori() As DataSet
        Dim Mostrati As DataSet = Nothing
        ' Ticks fire only while a message loop runs, that is, while ApriFormContatori is showing
        ' its form; the tick takes the grid's data and closes the form, which lets the call
        ' return.
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick,
                Sub()
                    ' A match by name and visibility, polled every 100 ms until the screen is up.
                    Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Name = "frmContatori" AndAlso x.Visible)
                    If f Is Nothing Then Return
                    ' Stopped first, so a later tick cannot read or close the form a second time.
                    t.Stop()
                    Mostrati = CType(CType(f.Controls.Find("GridControl1", True)(0), DevExpress.XtraGrid.GridControl).DataSource, DataSet)
                    f.Close()
                End Sub
            t.Start()
            Dim clsContaDocumenti As New clsContaDocumenti.clsFatturaPA
            clsContaDocumenti.ApriFormContatori()
        End Using
        Return Mostrati
    End Function

    <Fact>
    Public Sub IContatoriContanoIDocumentiDiOgniAnnoETipoEmessiERicevuti()
        ' The years are relative to today, so the data stays valid in any year.
        Dim Scorso = Year(Now) - 1, Questo = Year(Now)
        CreaDati({New Date(Scorso, 1, 10), "TD01", "V"}, {New Date(Scorso, 6, 30), "TD01", "V"}, {New Date(Scorso, 12, 31), "TD04", "V"},
                 {New Date(Scorso, 3, 1), "TD01", "A"}, {New Date(Questo, 1, 1), "TD04", "A"}, {New Date(Questo, 2, 15), "TD04", "A"})

        Dim Mostrati = ApriContatori()

        Dim Anni = Mostrati.Tables("PADRE").Rows.Cast(Of DataRow).ToDictionary(Function(r) CInt(r("Anno")), Function(r) CStr(r("Numero")) & "/" & CStr(r("Differenza")))
        ' One row per year from 2016 to the current one, both included; in 2025, for example, that
        ' is 10 rows.
        Assert.Equal(Questo - 2016 + 1, Anni.Count)
        ' The format is count/difference: last year has 3 issued and 1 received document, so 4,
        ' and 9999 - 4 = 9995; this year has 2, giving 9997; 2016 has none, giving 9999.
        Assert.Equal("4/9995", Anni(Scorso))
        Assert.Equal("2/9997", Anni(Questo))
        Assert.Equal("0/9999", Anni(2016))
        ' Issued and received documents of one type are separate child rows, for example TD01
        ' issued (2) and TD01 received (1) for last year.
        Dim Tipi = Mostrati.Tables("FIGLIO").Rows.Cast(Of DataRow).Select(Function(r) r("Anno") & " " & r("Tipo") & ": " & r("Numero")).ToList()
        Assert.Equal({Scorso & " TD01 fattura: 2", Scorso & " TD04 nota di credito: 1", Scorso & " TD01 fattura fornitore: 1",
                      Questo & " TD04 nota di credito fornitore: 2"}, Tipi)
    End Sub
End Class
