/*
 * Reads values out of an electronic-invoice XML file. Every public method takes the file path,
 * deserializes the whole document into a FatturaElettronicaType with XmlSerializer, and walks the
 * header or the first body to one field. The methods share no state, so each call reopens and
 * reparses the file, and they can be called in any order. On failure most methods pass the
 * exception message to basGestioneErrore.GestioneErroreNet and return their starting value: an
 * empty string, null, false or a fixed code. ValidaFile reports nothing, and VerificaTipoAV also
 * compares the two parties' tax identifiers with the AZIENDE table through ADODB to tell which
 * side the given company is on.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using GestioneErrorePA;

namespace clsSemplificataFSM10
{
    /// <summary>
    /// Has no fields, so one instance can serve any number of files and calls without carrying
    /// anything between them.
    /// </summary>
    public class clsFatturaSemplificata
    {
        /// <summary>
        /// Counts a file as valid when it can be opened and deserialized into
        /// FatturaElettronicaType without an exception; the parsed object is discarded and nothing
        /// is checked beyond what the serializer itself requires.
        /// </summary>
        public bool ValidaFile(string NomeFileXml)
        {
            bool retvalue = true;
            try
            { 
                // A new serializer is built on every call here and in every method below; none is
                // kept between calls.
                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));
                StreamReader myFileStream = new StreamReader(NomeFileXml);
                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);
                // The object graph is fully built by Deserialize, so the stream can be closed
                // before any field is read.
                myFileStream.Close();
            }
            catch (Exception ex)
            {
                // Any failure lands here, from a missing path to XML that does not fit the type,
                // and yields false without any error report.
                retvalue = false;
            }

            return retvalue;
        }
        //--------------------
        //Cessionario_committente
        public CessionarioCommittenteType CessionarioCommittente(string NomeFileXml)
        {

            // Stays null when reading fails, so callers must check for null before using the
            // returned block.
            CessionarioCommittenteType CessionarioCommittente = null;
            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();

                CessionarioCommittente = (myObject.FatturaElettronicaHeader.CessionarioCommittente);
            }

            catch (Exception ex)
            {
                // Passes false for SenzaMessaggio and the method name as the origin, with error
                // number 0 as in every method below.
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "CessionarioCommittente", false);
            }

            return CessionarioCommittente;

        }

        //-------------------------
        public string RagioneSocialeCessionarioCommittente(string NomeFileXml)
        {
            string Retvalue = "";
            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();

                CessionarioCommittenteType CC = myObject.FatturaElettronicaHeader.CessionarioCommittente;
                // ItemsElementName tells which choice element filled Items: when the first is
                // Denominazione that single item is returned, otherwise the first two items are
                // joined with a space, e.g. "X" and "Y" give "X Y".
                if (CC.AltriDatiIdentificativi.ItemsElementName[0].ToString() == "Denominazione")
                    Retvalue = CC.AltriDatiIdentificativi.Items[0].ToString();
                else
                {
                    Retvalue = CC.AltriDatiIdentificativi.Items[0].ToString() + " " + CC.AltriDatiIdentificativi.Items[1].ToString();
                }
            }

            catch (Exception ex)
            {
                // Passes true for SenzaMessaggio, as the two tax-name readers do; a missing
                // AltriDatiIdentificativi or a one-item array also ends here with an empty string.
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "CessionarioCommittente", true);
            }

            return Retvalue;
        }

        //-----------------
        public string PartitaIVACessionarioCommittente(string NomeFileXml)
        {
            string Retvalue = "";
            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();

                CessionarioCommittenteType CC = myObject.FatturaElettronicaHeader.CessionarioCommittente;

                // When the buyer block has no IdFiscaleIVA element the property is left null, the
                // access throws, and the caught error leaves the empty string.
                Retvalue = CC.IdentificativiFiscali.IdFiscaleIVA.IdCodice.ToString();

            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "CessionarioCommittente", true);
            }

            return Retvalue;
        }

        //------------------
        public string RappresentanteFiscaleItemsElementName0(string NomeFileXml)
        {
            string Retvalue = "";

            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();

                CessionarioCommittenteType CC = myObject.FatturaElettronicaHeader.CessionarioCommittente;

                // Returns the enum name of the first chosen element, the same text
                // RagioneSocialeCessionarioCommittente compares with "Denominazione", so a caller
                // can tell what Items[0] of the representative holds.
                Retvalue = CC.AltriDatiIdentificativi.RappresentanteFiscale.ItemsElementName[0].ToString();
            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "RappresentanteFiscaleItemsElementName0", false);
            }

            return Retvalue;
        }
        //----------------
        public string RagioneSocaileFR(string NomeFileXml)
        {
            string Retvalue = "";

            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();

                CessionarioCommittenteType CC = myObject.FatturaElettronicaHeader.CessionarioCommittente;

                // Reads Items[0] whatever element it is, the same slot COGNOMERF reads; the
                // element name from RappresentanteFiscaleItemsElementName0 tells which meaning
                // applies.
                Retvalue = CC.AltriDatiIdentificativi.RappresentanteFiscale.Items[0].ToString();

            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "RagioneSocaileFR", false);
            }

            return Retvalue;
        }
        //-----
        public string NOMERF(string NomeFileXml)
        {
            string Retvalue = "";

            try
            {

                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();

                CessionarioCommittenteType CC = myObject.FatturaElettronicaHeader.CessionarioCommittente;

                // Reads the second slot; when the choice holds a single item the index throws and
                // the empty string is returned.
                Retvalue = CC.AltriDatiIdentificativi.RappresentanteFiscale.Items[1].ToString();

            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "NOMERF", false);
            }

            return Retvalue;
        }
        //------
        public string COGNOMERF(string NomeFileXml)
        {
            string Retvalue = "";

            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();

                CessionarioCommittenteType CC = myObject.FatturaElettronicaHeader.CessionarioCommittente;

                // Same slot as RagioneSocaileFR; only the origin label passed to the error handler
                // differs.
                Retvalue = CC.AltriDatiIdentificativi.RappresentanteFiscale.Items[0].ToString();

            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "COGNOMERF", false);
            }

            return Retvalue;
        }

        //--------
        /// <summary>
        /// Torna V se il cedente è l'azienda, torna A se lo è il cessionario, torna '' se non trova
        /// </summary>
        /// <param name="CodAnaAzienda">Codice interno TelmeNex</param>
        public string VerificaTipoAV(string NomeFileXml, string CodAnaAzienda, string ConnessioneDTB)
        {
            // Stays empty unless one of the AZIENDE lookups below finds a row.
            string Retvalue = "";

            try
            {

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));
                StreamReader myFileStream;
                FatturaElettronicaType myObject;

                string PartitaIVACedente, PartitaIVACesc, CodiceFiscaleCedente, CodiceFiscaleCesc;

                ADODB.Recordset OpenRec = new ADODB.Recordset();
                // One connection is opened further down and shared by every query this call builds
                // through ComandoAziende.
                ADODB.Connection cn = new ADODB.Connection();

                myFileStream = new StreamReader(NomeFileXml);

                myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();

                CessionarioCommittenteType CC = myObject.FatturaElettronicaHeader.CessionarioCommittente;
                // Each identifier is read in its own try, so a missing block on one side gives an
                // empty string and does not stop the check of the other side.
                try
                {
                    PartitaIVACedente = myObject.FatturaElettronicaHeader.CedentePrestatore.IdFiscaleIVA.IdCodice;
                }
                catch
                {
                    PartitaIVACedente = "";
                }
                try
                {
                    PartitaIVACesc = CC.IdentificativiFiscali.IdFiscaleIVA.IdCodice;
                }
                catch
                {
                    PartitaIVACesc = "";
                }
                // ConnessioneDTB must be a full ADO connection string; an open failure goes to the
                // outer catch and returns the empty string.
                cn.ConnectionString = ConnessioneDTB;
                cn.Open();

                OpenRec = new ADODB.Recordset();
                // A row means company CodAnaAzienda carries the seller's partita IVA, so the
                // company is taken as the seller.
                OpenRec.Open(ComandoAziende(cn, "PARTITAIVA", CodAnaAzienda, PartitaIVACedente), Type.Missing, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly);
                if (!OpenRec.EOF)
                    Retvalue = "V";
                OpenRec.Close();
                OpenRec = null;

                OpenRec = new ADODB.Recordset();
                // Runs after the seller lookup and overwrites its result, so when both identifiers
                // match the company the answer is A.
                OpenRec.Open(ComandoAziende(cn, "PARTITAIVA", CodAnaAzienda, PartitaIVACesc), Type.Missing, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly);
                if (!OpenRec.EOF)
                    Retvalue = "A";
                OpenRec.Close();
                OpenRec = null;

                if (Retvalue.Length == 0)           //Se ho già trovato anagrafica vuol dire che non devo fare controllo su codice fiscale
                {
                    try
                    {
                        // The codice fiscale fallback repeats the same order as the partita IVA
                        // step, so a buyer match again wins over a seller match.
                        CodiceFiscaleCedente = myObject.FatturaElettronicaHeader.CedentePrestatore.CodiceFiscale;
                    }
                    catch
                    {
                        CodiceFiscaleCedente = "";
                    }
                    try
                    {
                        CodiceFiscaleCesc = CC.IdentificativiFiscali.CodiceFiscale;
                    }
                    catch
                    {
                        CodiceFiscaleCesc = "";
                    }
                    OpenRec = new ADODB.Recordset();
                    // An empty identifier is still sent as a value of size 1 through
                    // ComandoAziende, and a row is found only if the stored field equals that
                    // empty string.
                    OpenRec.Open(ComandoAziende(cn, "CODICEFISCALE", CodAnaAzienda, CodiceFiscaleCedente), Type.Missing, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly);
                    if (!OpenRec.EOF)
                        Retvalue = "V";
                    OpenRec.Close();
                    OpenRec = null;

                    OpenRec = new ADODB.Recordset();
                    OpenRec.Open(ComandoAziende(cn, "CODICEFISCALE", CodAnaAzienda, CodiceFiscaleCesc), Type.Missing, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly);
                    if (!OpenRec.EOF)
                        Retvalue = "A";
                    OpenRec.Close();
                    OpenRec = null;
                }
                cn.Close();
                cn = null;
            }

            catch (Exception ex)
            {
                // The value returned after an error is whatever had been set before it, e.g. V
                // when the seller lookup matched and a later query threw.
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "VerificaTipoAV", false);
            }
            return Retvalue;
        }

        //Query parametrica su AZIENDE per codice azienda e campo indicato
        private static ADODB.Command ComandoAziende(ADODB.Connection cn, string Campo, string CodAnaAzienda, string Valore)
        {
            // Null inputs become empty strings so the parameter sizes and values built below are
            // always defined.
            string codice = CodAnaAzienda ?? "";
            string valore = Valore ?? "";
            ADODB.Command cmd = new ADODB.Command();
            cmd.ActiveConnection = cn;
            // Both values go in as ? placeholders, filled by position from the parameters appended
            // below in the order CODICEAZ then Campo; Campo itself is placed into the text, so it
            // must be a column of AZIENDE, as the callers pass PARTITAIVA or CODICEFISCALE.
            cmd.CommandText = "SELECT PARTITAIVA FROM AZIENDE WHERE CODICEAZ=? AND " + Campo + "=?";
            // Math.Max keeps the declared size at least 1, e.g. an empty code of length 0 is
            // declared as 1 while a code of length 11 stays 11.
            cmd.Parameters.Append(cmd.CreateParameter("CODICEAZ", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, codice.Length), codice));
            cmd.Parameters.Append(cmd.CreateParameter(Campo, ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, valore.Length), valore));
            return cmd;
        }

        //------------------
        public bool FirmaXades(string NomeFileXml)
        {
            bool Retvalue = false;

            try
            {

                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();

                // Only checks that a Signature element was deserialized; the signature content
                // itself is not examined.
                if (myObject.Signature != null)
                    Retvalue = true;
            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "FirmaXades", false);
            }
            return Retvalue;
        }
        //-------------------------
        public CedentePrestatoreType CedentePrestatore(string NomeFileXml)
        {

            // Stays null when reading fails, as in CessionarioCommittente.
            CedentePrestatoreType CedentePrestatore = null;
            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();

                CedentePrestatore = (myObject.FatturaElettronicaHeader.CedentePrestatore);
            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "CedentePrestatore", false);
            }

            return CedentePrestatore;

        }
        //--------------------------
        public string RagioneSocialeCedentePrestatore(string NomeFileXml)
        {
            string Retvalue = "";
            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();
                CedentePrestatoreType CP = myObject.FatturaElettronicaHeader.CedentePrestatore;
                // Same rule as for the buyer, applied to the seller's own Items: a Denominazione
                // alone, or the first two items joined with a space.
                if (CP.ItemsElementName[0].ToString() == "Denominazione")
                    Retvalue = CP.Items[0].ToString();
                else
                {
                    Retvalue = CP.Items[0].ToString() + " " + CP.Items[1].ToString();
                }
            }

            catch (Exception ex)
            {
                // Passes true for SenzaMessaggio, like RagioneSocialeCessionarioCommittente.
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "CedentePrestatore", true);
            }

            return Retvalue;
        }

        //--------------------
        public string PartitaIVACedentePrestatore(string NomeFileXml)
        {
            string Retvalue = "";

            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();
                CedentePrestatoreType CP = myObject.FatturaElettronicaHeader.CedentePrestatore;
                // When the seller has no IdFiscaleIVA the access throws and the caught error
                // leaves the empty string.
                Retvalue = CP.IdFiscaleIVA.IdCodice.ToString();
            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "OPAPartitaIVACedentePrestatore", false);
            }

            return Retvalue;
        }
        /// <summary>
        /// Torna il progressivo di invio della fattura
        /// </summary>
        public string IdentificativoSDI(string NomeFileXml)
        {
            string Retvalue = "";

            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();

                // Read from DatiTrasmissione in the header, so it needs no body and works even
                // when FatturaElettronicaBody is empty.
                Retvalue = myObject.FatturaElettronicaHeader.DatiTrasmissione.ProgressivoInvio.ToString();
            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "OPACedentePrestatore", false);
            }

            return Retvalue;
        }
        //-------------------------

        public string TipoDoc(string NomeFileXml)
        {
            // TD07 is the value returned when reading fails, unlike the other readers, which
            // return an empty string.
            string Retvalue = "TD07";

            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();
                FatturaElettronicaBodyType[] FatturaBody = myObject.FatturaElettronicaBody;
                // Only the first body is read, so a file holding several invoices yields the type
                // of the first; an empty or missing body array throws and leaves TD07.
                FatturaElettronicaBodyType FattutraBody1 = FatturaBody[0];
                Retvalue = FattutraBody1.DatiGenerali.DatiGeneraliDocumento.TipoDocumento.ToString();
            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "TipoDoc", false);
            }

            return Retvalue;
        }
        public string DataDoc(string NomeFileXml)
        {
            string Retvalue = "";

            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();
                FatturaElettronicaBodyType[] FatturaBody = myObject.FatturaElettronicaBody;
                FatturaElettronicaBodyType FattutraBody1 = FatturaBody[0];
                // Also taken from the first body only; any failure returns the empty string.
                Retvalue = FattutraBody1.DatiGenerali.DatiGeneraliDocumento.Data.ToString();
            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "DataDoc", false);
            }

            return Retvalue;
        }
        public string NumeroDoc(string NomeFileXml)
        {
            string Retvalue = "";

            try
            {
                StreamReader myFileStream = new StreamReader(NomeFileXml);

                XmlSerializer mySerializer = new XmlSerializer(typeof(FatturaElettronicaType));

                FatturaElettronicaType myObject = (FatturaElettronicaType)mySerializer.Deserialize(myFileStream);

                myFileStream.Close();
                FatturaElettronicaBodyType[] FatturaBody = myObject.FatturaElettronicaBody;
                FatturaElettronicaBodyType FattutraBody1 = FatturaBody[0];
                // Same path as DataDoc, reading Numero from the first body's
                // DatiGeneraliDocumento.
                Retvalue = FattutraBody1.DatiGenerali.DatiGeneraliDocumento.Numero.ToString();
            }

            catch (Exception ex)
            {
                basGestioneErrore.GestioneErroreNet(0, ex.Message, "DataDoc", false);
            }

            return Retvalue;
        }

    }
}
