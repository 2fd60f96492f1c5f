' Stand-in for the Janus GridEXPrintDocument: a PrintDocument that prints the rows shown in a GridEX
' as lines of text (headers first), with the page header and footer centred.
Namespace Janus.Windows.GridEX

    ''' <summary>
    ''' NextRow spans pages: OnBeginPrint resets it, each page repeats header and column titles,
    ''' prints rows until two lines above the bottom margin, and asks for another page while rows
    ''' remain.
    ''' </summary>
    Public Class GridEXPrintDocument
        Inherits System.Drawing.Printing.PrintDocument

        Private NextRow As Integer

        Public Property GridEX As GridEX
        Public Property PageHeaderCenter As String
        Public Property PageFooterCenter As String

        Protected Overrides Sub OnBeginPrint(e As System.Drawing.Printing.PrintEventArgs)
            MyBase.OnBeginPrint(e)
            NextRow = 0
        End Sub

        Protected Overrides Sub OnPrintPage(e As System.Drawing.Printing.PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            Dim grid As DataGridView = GridEX
            Dim b As Rectangle = e.MarginBounds
            Dim lineHeight As Single = grid.Font.GetHeight(e.Graphics)
            Dim centre As New StringFormat With {.Alignment = StringAlignment.Center}
            Dim shown = grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible AndAlso TypeOf c Is DataGridViewTextBoxColumn).ToList()
            Dim y As Single = b.Top
            e.Graphics.DrawString(PageHeaderCenter, grid.Font, Brushes.Black, New RectangleF(b.Left, y, b.Width, lineHeight), centre)
            y += 2 * lineHeight
            e.Graphics.DrawString(String.Join("   ", shown.Select(Function(c) c.HeaderText)), grid.Font, Brushes.Black, New RectangleF(b.Left, y, b.Width, lineHeight))
            y += lineHeight
            Do While NextRow < grid.Rows.Count AndAlso y + lineHeight <= b.Bottom - 2 * lineHeight
                Dim r As DataGridViewRow = grid.Rows(NextRow)
                e.Graphics.DrawString(String.Join("   ", shown.Select(Function(c) CStr(r.Cells(c.Index).FormattedValue))), grid.Font, Brushes.Black, New RectangleF(b.Left, y, b.Width, lineHeight))
                y += lineHeight
                NextRow += 1
            Loop
            e.Graphics.DrawString(PageFooterCenter, grid.Font, Brushes.Black, New RectangleF(b.Left, b.Bottom - lineHeight, b.Width, lineHeight), centre)
            e.HasMorePages = NextRow < grid.Rows.Count
        End Sub
    End Class

End Namespace
