/*
 * Opens the print preview. AttivaAnteprima records the paths in BasCostanti's static fields,
 * resolves the local database and download folders, fills the model choice and shows the form with
 * its browser pointed at the XML file. AttivaAnteprimaPrimoAvvio loads the same file in a hidden
 * form and closes it at once.
 */
using Microsoft.VisualBasic;
using System;
using System.Windows.Forms;

namespace clsAnteprimaStampa
{
    public class clsAnteprima
    {
        public clsAnteprima()
        {
            
        }

        public void AttivaAnteprima(string NomeFilexml, string Modello, string CartellaProgrammap, string NomeFileOriginalep)
        {
            // se versione TSPlus
            bool VersioneTSPlus = System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\WelvaNor\\JalvevioAziendale\\TsPlus.xml");

            // Later calls overwrite these static fields, so they always reflect the most recent
            // preview.
            BasCostanti.NomeFileXmlAnt = NomeFilexml;
            BasCostanti.CartellaProgramma = CartellaProgrammap;
            BasCostanti.NomeFileOriginale = NomeFileOriginalep;

            BasCostanti.CartellaDTB = Interaction.GetSetting("FatturaPAUI", "Costanti", "CartellaLocale", "");

            // With the marker file present, the download folder is fixed to the client share and
            // the stored setting is ignored.
            if (VersioneTSPlus == true)  
                BasCostanti.CartellaDownload = "\\\\tsclient\\WebFile";
            else
            {
                BasCostanti.CartellaDownload = Interaction.GetSetting("FatturazioneUI", "Costanti", "CartellaDownload", "");
            }

            frmAnteprima FrmAnt = new frmAnteprima();
            
            FrmAnt.cmbModulo.Items.Add("Ministeriale");
            FrmAnt.cmbModulo.Items.Add("AssoSoftware");

            // Strings.Len returns 0 for null or empty, so without a model the combo keeps its
            // default visibility and text.
            if (Strings.Len(Modello) > 0)
            {
                FrmAnt.cmbModulo.Text = Modello;
                FrmAnt.cmbModulo.Visible = true;
            }

            FrmAnt.Show();
            FrmAnt.TopMost = true;

            FrmAnt.wbAnteprima.Navigate(NomeFilexml);

            // Torna a normale
            FrmAnt.TopMost = false;

        }

        public void AttivaAnteprimaPrimoAvvio(string NomeFilexml)
        {

            BasCostanti.NomeFileXmlAnt= NomeFilexml;
            frmAnteprima FrmAnt = new frmAnteprima();

            FrmAnt.Hide();

           
            FrmAnt.wbAnteprima.Navigate(NomeFilexml);

           


            FrmAnt.TopMost = false;

            try
            {
                FrmAnt.Close();
                FrmAnt.Dispose();
            }
            catch (Exception E)
            {

            }

        }




    }
}
