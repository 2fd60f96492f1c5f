' Reports errors in one place. It builds a line from the number, description, caller, application
' version and PROGRAMMADIORIGINE, and passes it to clsGestioneErrore.GestioneErrore. SilenteAPI
' set to True forces silent reporting.
Imports System.Runtime.CompilerServices

Module basGestioneErrore


    <MethodImpl(MethodImplOptions.NoOptimization Or MethodImplOptions.NoInlining)>
    Public Sub GestioneErroreNet(Numero As Integer, Descrizione As String, Dadove As String, Optional SenzaMessaggio As Boolean = False)

        Try

            If SilenteAPI = True Then
                SenzaMessaggio = True
            End If

            ' Clears the VB Err object before reporting.
            Err.Number = 0

            Dim DaInserire As String = ""

            DaInserire = "Errore: " & Numero & ", " & Descrizione & ", " & Dadove & " " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision & " Provenienza:" & PROGRAMMADIORIGINE

            Dim Account As New GestioneErrorePA.clsGestioneErrore

            ' A False result closes Base, ignoring any close error so that End still runs, and
            ' then ends the whole application.
            If Account.GestioneErrore(CStr(Numero), Descrizione, Dadove, SenzaMessaggio, DaInserire, True) = False Then
                Try
                    Base.Close()
                Catch ex As Exception

                End Try

                End
            End If

            Account = Nothing

        Catch ex As Exception
            ' If reporting itself fails, a critical message box appears even in silent mode.
            MsgBox("Errore imprevisto.", MsgBoxStyle.Critical, "Controllo:")
        End Try
    End Sub

End Module
