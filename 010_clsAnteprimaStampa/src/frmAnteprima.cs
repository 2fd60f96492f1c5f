using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Xsl;
using Microsoft.VisualBasic;
using quaviRel;

namespace clsAnteprimaStampa
{
    public partial class frmAnteprima : DevExpress.XtraEditors.XtraForm
    {
        public frmAnteprima()
        {
            InitializeComponent();
        }

        private void ToolStrip1_ItemClicked(object sender, System.Windows.Forms.ToolStripItemClickedEventArgs e)
        {
            try
            {
                switch (e.ClickedItem.Text)
                {
                    case "&Aggiorna":
                        wbAnteprima.Navigate(BasCostanti.NomeFileXmlAnt);
                        break;
                    case "&Stampa":
                        wbAnteprima.ShowPrintDialog();
                        break;
                    case "Apri in In&ternet Explorer":
                        BasCostanti.ApriSito(BasCostanti.NomeFileXmlAnt);
                        break;
                }
            }
            catch (Exception ex)
            {
            }
        }

        private void frmAnteprima_Load(object sender, System.EventArgs e)
        {
        }

        private void cmbModulo_Click(object sender, System.EventArgs e)
        {
        }

        private void cmbModulo_DropDownClosed(object sender, System.EventArgs e)
        {
            BasCostanti.NomeFileXmlAnt = ConvertiFileStampa();
            wbAnteprima.Navigate(BasCostanti.NomeFileXmlAnt);
        }

        [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
        private string ConvertiFileStampa()
        {
            string nomeFileXmlAntTmp = BasCostanti.NomeFileOriginale;
            try
            {
                string nomeFileFoglioStile = Environment.GetEnvironmentVariable("TEMP") + "\\";

                string formatoT = TrovaFormatoTrasmissione();

                string fileXmlAntTmp = Environment.GetEnvironmentVariable("TEMP") + "\\" +
                                       Strings.Replace(
                                           Path.GetFileName(Strings.LCase(BasCostanti.NomeFileOriginale)),
                                           ".xml", ".html", 1, -1, CompareMethod.Binary);

                XslCompiledTransform objXSLT = new XslCompiledTransform();

                string nomeFileFoglioStileOrg = "";

                string NomeFoglioStileStandard =
                    BasCostanti.CartellaProgramma + "\\fatturaordinaria_v1.2.3.xsl";
                switch (cmbModulo.Text)
                {
                    case "Ministeriale":
                        switch (formatoT)
                        {
                            case "FPA12":
                                NomeFoglioStileStandard =
                                    BasCostanti.CartellaProgramma + "\\fatturapa_v1.2.3.xsl";
                                nomeFileFoglioStileOrg = "fatturapa_v1.2.xsl";
                                break;
                            case "FPR12":
                            case "FSM10":
                            case "":
                                NomeFoglioStileStandard =
                                    BasCostanti.CartellaProgramma + "\\fatturaordinaria_v1.2.3.xsl";
                                nomeFileFoglioStileOrg = "fatturaordinaria_v1.2.1.xsl";
                                break;
                        }

                        break;
                    case "AssoSoftware":
                        NomeFoglioStileStandard =
                            BasCostanti.CartellaProgramma + "\\FoglioStileAssoSoftware.xsl";

                        nomeFileFoglioStileOrg =
                            "FoglioStileAssoSoftware.xsl";
                        break;
                    case "":
                        //spesometro

                        if (Strings.InStr(1, BasCostanti.NomeFileOriginale, "_RC_", CompareMethod.Binary) > 0)
                            nomeFileFoglioStileOrg = "RC_v1.1.xsl";
                        if (Strings.InStr(1, BasCostanti.NomeFileOriginale, "_NS_", CompareMethod.Binary) > 0)
                            nomeFileFoglioStileOrg = "NS_v1.1.xsl";
                        if (Strings.InStr(1, BasCostanti.NomeFileOriginale, "_MT_", CompareMethod.Binary) > 0)
                            nomeFileFoglioStileOrg = "MT_v1.1.xsl";
                        if (Strings.InStr(1, BasCostanti.NomeFileOriginale, "_EC_", CompareMethod.Binary) > 0)
                            nomeFileFoglioStileOrg = "EC_v1.0.xsl";
                        if (Strings.InStr(1, BasCostanti.NomeFileOriginale, "_NE_", CompareMethod.Binary) > 0)
                            nomeFileFoglioStileOrg = "NE_v1.0.xsl";
                        if (Strings.InStr(1, BasCostanti.NomeFileOriginale, "_SE_", CompareMethod.Binary) > 0)
                            nomeFileFoglioStileOrg = "SE_v1.0.xsl";
                        if (Strings.InStr(1, BasCostanti.NomeFileOriginale, "_MC_", CompareMethod.Binary) > 0)
                            nomeFileFoglioStileOrg = "MC_v1.1.xsl";
                        if (Strings.InStr(1, BasCostanti.NomeFileOriginale, "_DT_", CompareMethod.Binary) > 0)
                            nomeFileFoglioStileOrg = "DT_v1.0.xsl";
                        if (Strings.InStr(1, BasCostanti.NomeFileOriginale, "_AT_", CompareMethod.Binary) > 0)
                            nomeFileFoglioStileOrg = "AT_v1.1.xsl";

                        NomeFoglioStileStandard =
                            BasCostanti.CartellaProgramma + "\\" + nomeFileFoglioStileOrg;

                        break;
                }

                nomeFileFoglioStile += nomeFileFoglioStileOrg;

                //copio il file per averlo in temp
                if (System.IO.File.Exists(nomeFileFoglioStile))
                    Microsoft.VisualBasic.FileSystem.Kill(nomeFileFoglioStile);

                System.IO.File.Copy(NomeFoglioStileStandard, nomeFileFoglioStile);

                objXSLT.Load(NomeFoglioStileStandard);
                objXSLT.Transform(BasCostanti.NomeFileOriginale, fileXmlAntTmp); //Applica il foglio di stile (XSLT)

                if (System.IO.File.Exists(fileXmlAntTmp) &&
                    Strings.LCase(Path.GetExtension(fileXmlAntTmp)) == ".xml")
                {
                    //nel caso parte xml ripristino il file all'originale  e inserisco il foglio di stile
                    Microsoft.VisualBasic.FileSystem.Kill(fileXmlAntTmp);

                    System.IO.File.Copy(BasCostanti.NomeFileOriginale, fileXmlAntTmp);

                    //leggo completo
                    string Contenuto = System.IO.File.ReadAllText(fileXmlAntTmp);

                    int p;
                    string str =
                        "><?xml-stylesheet type=\"text/xsl\" href=\"" +
                        nomeFileFoglioStileOrg + "\"?>";
                    p = Strings.InStr(1, Contenuto, ">", CompareMethod.Binary);
                    if (p > 0)
                    {
                        //controllo che non ci sia già....
                        p = Strings.InStr(1, Contenuto, "xml-stylesheet type", CompareMethod.Binary);

                        if (p == 0)
                        {
                            //non cè lo metto
                            Contenuto = Strings.Replace(Contenuto, ">", str, 1, 1,
                                CompareMethod.Binary);

                            System.IO.File.WriteAllText(fileXmlAntTmp, Contenuto);
                        }
                    }
                }

                nomeFileXmlAntTmp = fileXmlAntTmp;
            }
            catch (Exception ex)
            {
            }

            return nomeFileXmlAntTmp;
        }

        private string TrovaFormatoTrasmissione()
        {
            string formatoT = "FPR12";
            try
            {
                System.Xml.Serialization.XmlSerializer mySerializer =
                    new System.Xml.Serialization.XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType DatiFattura;

                // To read the file, create a StreamReader.
                System.IO.StreamReader myFileStream = new System.IO.StreamReader(BasCostanti.NomeFileOriginale);

                // Call the Deserialize method and cast to the object type.
                DatiFattura = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);
                myFileStream.Close();

                //Fattura ord
                formatoT = DatiFattura.FatturaElettronicaHeader.DatiTrasmissione.FormatoTrasmissione.ToString();
            }
            catch (Exception ex)
            {
            }

            return formatoT;
        }
    }
}
