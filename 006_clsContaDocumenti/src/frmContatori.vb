''' <summary>
''' Shows, for each year from 2016 to the current one, how many documents exist and how many of a
''' fixed 9999 remain, with an expandable per-type breakdown. On load, Aggiorna counts documents
''' through a clsFatturaPA connection opened before the counting and closed after it. It fills a
''' parent table of yearly totals and a child table of per-type counts, then links them by year in a
''' DataSet bound to the grid. Expanding a year row runs GridView1_MasterRowExpanded, which formats
''' that year's detail view.
''' </summary>
Public Class frmContatori

    Private Sub frmContatori_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Aggiorna()
    End Sub


    ''' <summary>
    ''' Rebuilds the whole data set on each call; any exception ends in a message box.
    ''' </summary>
    Private Sub Aggiorna()
        Try

            ' Only the success path at the end of the inner Try shows the grid again, so a failed
            ' count leaves it hidden and unbound.
            GridControl1.Visible = False

            Dim objFatt As New clsFatturaPA
            Dim dtsPadre As New DataTable
            Dim dtsFiglio As New DataTable
            Dim dtsDocumenti As New DataSet

            Dim objRigaP As DataRow
            Dim lRecord As Long
            Dim strCodice As String
            strCodice = ""

            dtsPadre.TableName = "PADRE"
            ' All columns hold strings, so numeric values are converted back with CLng where
            ' arithmetic is needed.
            dtsPadre.Columns.Add("Anno", GetType(String))
            dtsPadre.Columns.Add("Numero", GetType(String))
            dtsPadre.Columns.Add("Disponibili", GetType(String))
            dtsPadre.Columns.Add("Differenza", GetType(String))

            dtsFiglio.Columns.Add("Anno", GetType(String))
            dtsFiglio.Columns.Add("Tipo", GetType(String))
            dtsFiglio.Columns.Add("Numero", GetType(String))

            dtsFiglio.TableName = "FIGLIO"

            ' Opened outside the inner Try, so ChiudiConnessione runs only if opening succeeded.
            objFatt.ApriConnessione()
            Try

            Dim intI As Integer
            Dim intCounter As Integer
            Dim intCounter1 As Integer
            intI = Year(Now())
            ' One parent row per year, inclusive of the current year; in 2024 this gives nine
            ' rows.
            For intCounter = 2016 To intI
                objRigaP = dtsPadre.Rows.Add
                objRigaP.BeginEdit()
                objRigaP("Anno") = intCounter
                objRigaP("Numero") = objFatt.RestituisciNrDocPerAnno(intCounter)
                objRigaP("Disponibili") = 9999
                ' Remaining capacity out of 9999; for example, 120 documents in a year leaves
                ' 9879.
                objRigaP("Differenza") = CLng(objRigaP("Disponibili")) - CLng(objRigaP("Numero"))
                objRigaP.EndEdit()

                'documenti emessi
                For intCounter1 = 1 To 27
                    ' Format pads to two digits, so 5 becomes TD05, giving codes TD01 through
                    ' TD27.
                    strCodice = "TD" & Format(intCounter1, "00")
                    ' "V" selects issued documents; a type gets a child row only when its count is
                    ' above zero.
                    lRecord = objFatt.RestituisciNrDocPerAnnoeTipo(intCounter, strCodice, "V")
                    If lRecord > 0 Then
                        objRigaP = dtsFiglio.Rows.Add
                        objRigaP.BeginEdit()
                        objRigaP("Anno") = intCounter
                        objRigaP("Tipo") = basCostanti.RestituisciTipoDoc(strCodice)
                        objRigaP("Numero") = lRecord
                        objRigaP.EndEdit()
                    End If
                Next

                'documenti ricevuti
                For intCounter1 = 1 To 27
                    strCodice = "TD" & Format(intCounter1, "00")
                    ' "A" selects received documents; the " fornitore" suffix keeps these rows
                    ' distinct from issued rows of the same type.
                    lRecord = objFatt.RestituisciNrDocPerAnnoeTipo(intCounter, strCodice, "A")
                    If lRecord > 0 Then
                        objRigaP = dtsFiglio.Rows.Add
                        objRigaP.BeginEdit()
                        objRigaP("Anno") = intCounter
                        objRigaP("Tipo") = basCostanti.RestituisciTipoDoc(strCodice) & " fornitore"
                        objRigaP("Numero") = lRecord
                        objRigaP.EndEdit()
                    End If
                Next

            Next


            dtsDocumenti.Tables.Add(dtsPadre)
            dtsDocumenti.Tables.Add(dtsFiglio)
            ' Each year is added to PADRE only once, so Anno can act as the parent key, and each
            ' child row appears under its year.
            dtsDocumenti.Relations.Add(dtsPadre.Columns("Anno"), dtsFiglio.Columns("Anno"))
            dtsDocumenti.Relations(0).RelationName = "Documenti"

            GridControl1.Visible = True
            Finally
                objFatt.ChiudiConnessione()
            End Try
            objFatt = Nothing
            ' Binds the grid's master level to PADRE; the FIGLIO rows are reached through the
            ' relation.
            GridControl1.DataMember = "PADRE"
            GridControl1.DataSource = dtsDocumenti

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub GridView1_MasterRowGetChildList(sender As Object, e As DevExpress.XtraGrid.Views.Grid.MasterRowGetChildListEventArgs) Handles GridView1.MasterRowGetChildList

    End Sub

    ''' <summary>
    ''' Runs each time a year row expands, so the formatting is reapplied to every detail view
    ''' opened; errors are ignored and leave the view unformatted.
    ''' </summary>
    Private Sub GridView1_MasterRowExpanded(sender As Object, e As DevExpress.XtraGrid.Views.Grid.CustomMasterRowEventArgs) Handles GridView1.MasterRowExpanded
        Try

            Dim ParentView As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
            Dim objView As DevExpress.XtraGrid.Views.Grid.GridView
            objView = ParentView.GetDetailView(e.RowHandle, e.RelationIndex)

            ' Hidden because it repeats the parent row's year; Tipo and Numero are made read-only.
            objView.Columns("Anno").Visible = False
            objView.Columns("Tipo").OptionsColumn.AllowEdit = False
            objView.Columns("Numero").OptionsColumn.AllowEdit = False

            objView.Columns("Tipo").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            objView.Columns("Tipo").AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            objView.Columns("Tipo").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            objView.Columns("Tipo").AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center

            objView.Columns("Numero").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            objView.Columns("Numero").AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            objView.Columns("Numero").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            objView.Columns("Numero").AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center

        Catch ex As Exception

        End Try

    End Sub
End Class
