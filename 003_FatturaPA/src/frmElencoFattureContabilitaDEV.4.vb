' Sets up a DevExpress user control that lists electronic invoices and previews them.
' AttivaGestione fills the filter editors and the default date range, restores the saved grid and
' dock layouts, then loads the list and the counts. StampaRiga renders the chosen row's XML file
' into the preview browser, and NomeFileStampato remembers the last previewed file between calls.
' The CARICA flag is True while the filter editors are being set and goes back to False before the
' list is loaded. Grid handlers caption the detail tabs, select an editor's whole text on its
' first mouse-up, and expand or collapse every master row.
Imports ADODB
Imports quaviRel
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Windows.Forms
Imports System.Web
Imports System.Data.OleDb
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab
Imports DevExpress.XtraBars
Imports DevExpress.Pdf

Partial Public Class frmElencoFattureContabilitaDEV
    Inherits DevExpress.XtraEditors.XtraUserControl

    Public Sub AttivaGestione()
        Try
            Dim PrA As String

            ' ProfiloBianchi works as a run-once flag: while it is empty, the saved list layout
            ' file is deleted and the flag is set to "SI", so the layout is reset only on that
            ' first run.
            PrA = GetSetting("FatturaPAUI", "Costanti", "ProfiloBianchi", "")
            If Len(PrA) = 0 Then
                If File.Exists(CartellaDtb & "\" & "StampaFattureElettronicheListadev") Then
                    Kill(CartellaDtb & "\" & "StampaFattureElettronicheListadev")
                End If
                SaveSetting("FatturaPAUI", "Costanti", "ProfiloBianchi", "SI")
            End If

            CARICA = True
            Dim Rs As New Recordset
            Dim Modulo As String
            Dim AnnoInizio As Long
            Dim AnnoFine As Long
            Dim Dt As Date

            Modulo = GetSetting("FatturaPAUI", "Costanti", "Modulo", "Ministeriale")
            AnnoFine = Now.Year
            ' The range starts on the first day of the previous month. Month 3 becomes month 2 and
            ' is rebuilt as "01/2/" plus the year; in January the year also steps back. The string
            ' is turned into a Date using the current culture's day/month order.
            Dt = DateAdd(DateInterval.Month, -1, Now())
            Dt = "01/" & Dt.Month & "/" & Dt.Year
            BarEditItemDa.EditValue = Dt
            BarEditItemA.EditValue = Now()

            ControlloAturizzazioniSdi()

            Rs = New Recordset
            ' Reads the company's earliest DATAREALE, with quotes doubled inside the code.
            ' AnnoInizio stays 0 when there is no row or the value is null.
            Rs.Open("SELECT TOP 1 DATAREALE FROM T_DATIGENERALI WHERE CODICEAZ='" & Replace(CodAnaAzienda, "'", "''") & "' ORDER BY DATAREALE", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not Rs.EOF Then
                If Not IsDBNull(Rs(0).value) Then AnnoInizio = Year(Rs(0).value)
            End If

            Rs.Close()
            Rs = Nothing

            cmbRegistrate.Items.Clear()
            cmbRegistrate.Items.Add("Tutti")
            cmbRegistrate.Items.Add("Non registrate")
            cmbRegistrate.Items.Add("Registrate")
            BarEditItemRE.EditValue = "Ricevute"
            cmbModulo.Items.Clear()
            cmbModulo.Items.Add("Ministeriale")
            cmbModulo.Items.Add("AssoSoftware")
            BarEditItemModulo.EditValue = Modulo


            cmbRE.Items.Clear()
            cmbRE.Items.Add("Emesse")
            cmbRE.Items.Add("Ricevute")
            BarEditItemRegistrate.EditValue = "Non registrate"

            CARICA = False
            ' Layout restore errors are swallowed so that a missing or unreadable profile does not
            ' stop the list from loading.
            Try

                RichiamaProfileListeDEV(GridListaView, CartellaDtb & "\" & "StampaFattureElettronicheListadev")

                If File.Exists(CartellaDtb & "\" & "StampaFattureElettronichedev") Then
                    RichiamaProfiloPannelliDev(DockManager1, CartellaDtb & "\" & "StampaFattureElettronichedev")
                End If

            Catch ex As Exception

            End Try

            DockPanel2.Text = ""
            AbilitaBottoniGestionali()
            ' The list is filled first, and the SDI counts are computed after it.
            ElencaFatture()
            EseguiConteggioFattureSDI()
        Catch ex As Exception
            GestioneErroreNet(0, ex.Message, "frmElencoFattureAcquisti_Load", False)
        End Try
    End Sub

    ''' <summary>
    ''' With the default Indice of -1 the focused row is used; otherwise the row at that handle is
    ''' used.
    ''' </summary>
    Private Sub StampaRiga(Optional Indice As Integer = -1, Optional IngnoraLetto As Boolean = False)
        Dim Dtrv As DataRowView
        Try

            Dtrv = GridListaView.GetFocusedRow
            If Not Indice = -1 Then Dtrv = GridListaView.GetRow(Indice)
            ' When a file was already previewed, Letto("") runs for it before NomeFileStampato is
            ' replaced, unless IngnoraLetto is set.
            If Len(NomeFileStampato) > 0 Then
                If Not IngnoraLetto Then
                    Letto("")
                End If
            End If
            DockPanel2.Text = ""
            NomeFileStampato = Dtrv("NOMEFILEXML")
            DockPanel2.Text = Dtrv("TIPO") & " nr. " & Dtrv("NUMERO") & " del " & Dtrv("DATA")
            If File.Exists(Dtrv("NOMEFILEXML")) Then
                ' A null or empty TIPO switches the module editor to AssoSoftware. That choice
                ' persists for later previews because it is stored in the bar item.
                If IsDBNull(Dtrv("TIPO")) Then
                    BarEditItemModulo.EditValue = "AssoSoftware"
                ElseIf Dtrv("TIPO") = "" Then
                    BarEditItemModulo.EditValue = "AssoSoftware"
                End If
                wbAnteprima.Navigate(ConvertiFileStampa(Dtrv("NOMEFILEXML"), Dtrv("FORMATOTRASMISSIONE"), BarEditItemModulo.EditValue))
            Else
                MsgBox("Il file " & Dtrv("NOMEFILEXML") & " è stato rimosso", vbInformation, "Controllo: ")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RibbonControlMenu_ItemClick(sender As Object, e As ItemClickEventArgs) Handles RibbonControlMenu.ItemClick
        ' Items tagged SUBMENU only open a submenu, and every other item is dispatched by its
        ' caption.
        If e.Item.Tag = "SUBMENU" Then Exit Sub
        ComandiMenu(e.Item.Caption)
    End Sub


    Private Sub GridViewLinee_MasterRowGetRelationDisplayCaption(sender As Object, e As MasterRowGetRelationNameEventArgs) Handles GridViewLinee.MasterRowGetRelationDisplayCaption
        Try
            e.RelationName = "Dettaglio linee:"
        Catch
        End Try
    End Sub

    Private Sub GridListaView_MasterRowGetRelationDisplayCaption(sender As Object, e As MasterRowGetRelationNameEventArgs) Handles GridListaView.MasterRowGetRelationDisplayCaption
        ' The relation index sets the tab caption, and any index above 3 keeps its default
        ' caption.
        Select Case CType(e, CustomMasterRowEventArgs).RelationIndex
            Case 0
                e.RelationName = "Dettaglio linee:"
            Case 1
                e.RelationName = "Riepilogo:"
            Case 2
                e.RelationName = "Dati pagamento:"
            Case 3
                e.RelationName = "Allegati:"

        End Select
    End Sub

    Private Sub GridViewLinee_ShownEditor(sender As Object, e As EventArgs) Handles GridViewLinee.ShownEditor
        Try
            Dim view As GridView = TryCast(sender, GridView)
            ' A MouseUp handler is attached each time an editor opens, and it removes itself after
            ' the first click.
            AddHandler view.ActiveEditor.MouseUp, AddressOf GridViewLineeEdit_MouseUp
        Catch
        End Try
    End Sub

    Private Sub GridViewLineeEdit_MouseUp(sender As Object, e As MouseEventArgs)
        Try
            Dim edit As TextEdit = TryCast(sender, TextEdit)
            If edit IsNot Nothing Then
                edit.SelectAll()
            End If
            ' Unhooking here means only the first click after opening selects all the text, and
            ' later clicks place the caret normally.
            RemoveHandler edit.MouseUp, AddressOf GridViewLineeEdit_MouseUp
        Catch
        End Try
    End Sub

    Private Sub GridViewRiepilogo_ShownEditor(sender As Object, e As EventArgs) Handles GridViewRiepilogo.ShownEditor
        Try
            Dim view As GridView = TryCast(sender, GridView)
            ' This follows the same one-shot select-all pattern as the lines grid.
            AddHandler view.ActiveEditor.MouseUp, AddressOf GridViewRiepilogo_MouseUp
        Catch
        End Try
    End Sub

    Private Sub GridViewRiepilogo_MouseUp(sender As Object, e As MouseEventArgs)
        Try
            Dim edit As TextEdit = TryCast(sender, TextEdit)
            If edit IsNot Nothing Then
                edit.SelectAll()
            End If
            RemoveHandler edit.MouseUp, AddressOf GridViewRiepilogo_MouseUp
        Catch
        End Try
    End Sub

    Private Sub GridListaView_DetailTabStyle(sender As Object, e As DetailTabStyleEventArgs)
        ' The detail tab headers are set to bold Tahoma at 8.25 points.
        e.Appearance.Header.Font = New Font("Tahoma", 8.25, FontStyle.Bold)
    End Sub

    Private Sub EspandiLista()
        Try
            Dim rowHandle As Integer = 0
            ' Data row handles count up from 0, so the loop stops at the first invalid handle,
            ' just past the last row.
            While GridListaView.IsValidRowHandle(rowHandle)
                GridListaView.ExpandMasterRow(rowHandle)
                rowHandle += 1
            End While
        Catch
        End Try
    End Sub

    Private Sub ComprimiLista()
        Try
            Dim rowHandle As Integer = 0
            ' This walks the same handles as EspandiLista but collapses each master row.
            While GridListaView.IsValidRowHandle(rowHandle)
                GridListaView.CollapseMasterRow(rowHandle)
                rowHandle += 1
            End While
        Catch
        End Try
    End Sub


End Class
