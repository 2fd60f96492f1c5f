''' <summary>
''' The error reporter every part calls. The error shows in frmGestioneErrore, where the user chooses
''' whether the report goes to the error service (chkInvia) and whether to go on (Si) or not (No).
''' </summary>
Public Class clsGestioneErrore

    ''' <summary>
    ''' Returns True to go on, False when the user answers No (003 then ends the program).
    ''' With SenzaMessaggio nothing is shown or sent and the result is True.
    ''' Numero, Descrizione and Dadove are already part of Testo in every caller; only 003 passes
    ''' True as the last argument, whose meaning the callers do not show.
    ''' </summary>
    Public Function GestioneErrore(Numero As String, Descrizione As String, Dadove As String, SenzaMessaggio As Boolean, Testo As String, Flag As Boolean) As Boolean
        If SenzaMessaggio Then Return True
        Using frm As New frmGestioneErrore
            frm.txtErrore.Text = Testo
            Return frm.ShowDialog() <> DialogResult.No
        End Using
    End Function

End Class
