/*
 * Forwards an error number, description and origin to clsGestioneErrore, adding a log line built
 * as "Errore: " plus number and description, e.g. 0 and "msg" give "Errore: 0, msg".
 */
using System;
using Microsoft.VisualBasic;
using GestioneErrorePA;

namespace clsSemplificataFSM10
{
    internal static class basGestioneErrore
    {
        public static void GestioneErroreNet(int Numero, string Descrizione, string Dadove, bool SenzaMessaggio = false)
        {
            try
            {
                clsGestioneErrore GestErr;

                string LogErr = "";

                LogErr = "Errore: " + Numero.ToString() + ", " + Descrizione;

                GestErr = new clsGestioneErrore();
                GestErr.GestioneErrore(Numero.ToString(), Descrizione, Dadove, SenzaMessaggio, LogErr, false);
            }
            catch (Exception ex)
            {
                // If the reporting itself throws, that exception goes no further and a generic
                // critical message box is shown instead.
                Interaction.MsgBox("Errore imprevisto.", MsgBoxStyle.Critical, "Controllo:");
            }
        }
    }
}
