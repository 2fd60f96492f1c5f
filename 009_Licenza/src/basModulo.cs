/*
 * Keeps string values in a small XML file in the current user's local application data folder and
 * creates the folder and file on first use. Callers pass a logical name, which ConvertiNomeNodo
 * maps to the element name actually stored, so reads and writes must go through the same mapping.
 * LeggiDatoXml and ScriviDatoXml each load the whole file on every call and report any exception
 * in a message box instead of throwing.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Licenza
{
    [StandardModule]
    internal sealed class basModulo
    {

        /// <summary>
        /// Searches every element named NomeNodoPadre for a child whose name matches the mapped
        /// name, ignoring case; if several match, the text of the last one is returned. Returns ""
        /// when nothing matches, when the name has no mapping, or when an error occurs.
        /// </summary>
        public static string LeggiDatoXml(string NomeNodoPadre, string NomeNodo)
        {
            System.Xml.XmlDocument XmlDocument;
            string Path;
            string Datoritorno;
            int i;
            System.Xml.XmlNode nd;
            System.Xml.XmlNodeList ndlist;

            Path = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\\ZallaFen\\";
            Datoritorno = "";
            try
            {
                NomeNodo = ConvertiNomeNodo(NomeNodo);
                // If the file cannot be created, Load below throws, and the catch shows the error
                // and returns "".
                if (System.IO.File.Exists(Path + "backupftpa.xml") == false) CreaFileXmlLicenza();
                XmlDocument = new System.Xml.XmlDocument();
                XmlDocument.Load(Path + "backupftpa.xml"); // carica in memoria il file xml
                ndlist = XmlDocument.GetElementsByTagName(NomeNodoPadre); // posiziona il cursore del parsing sul nodo desiderato
                for (i = 0; i <= ndlist.Count - 1; i++)
                {
                    nd = ndlist.Item(i);
                    foreach (System.Xml.XmlNode objChildNode in nd.ChildNodes)
                    {
                        if (Strings.UCase(objChildNode.Name) == Strings.UCase(NomeNodo))
                        {
                            Datoritorno = objChildNode.InnerText;
                        }
                    }
                }
            }
            catch (Exception exc) // cattura eventuale errore e lo mostra in messagebox
            {
                Interaction.MsgBox(exc.Message, MsgBoxStyle.OkOnly);
            }
            return Datoritorno;
        }

        /// <summary>
        /// Sets the text of the first matching child under each matching parent; break leaves only
        /// the inner loop, so every parent named NomeNodoPadre is updated. A name that maps to
        /// nothing, or to no existing element, changes nothing, but the file is still saved.
        /// </summary>
        public static void ScriviDatoXml(string NomeNodoPadre, string NomeNodo, string Valore)
        {
            string Path;
            System.Xml.XmlDocument XmlDocument;
            int i;
            System.Xml.XmlNode nd;
            System.Xml.XmlNodeList ndlist;
            try
            {
                NomeNodo = ConvertiNomeNodo(NomeNodo);
                Path = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\\ZallaFen\\";
                if (System.IO.File.Exists(Path + "backupftpa.xml") == false) CreaFileXmlLicenza();
                // Checks again after creation because CreaFileXmlLicenza reports failure only
                // through a message box, not through a return value.
                if (System.IO.File.Exists(Path + "backupftpa.xml") == false)
                {
                    Interaction.MsgBox("Impossibile trovare la cartella " + Path, MsgBoxStyle.Exclamation, "Controllo:");
                    return;
                }
                XmlDocument = new System.Xml.XmlDocument();
                XmlDocument.Load(Path + "backupftpa.xml");
                ndlist = XmlDocument.GetElementsByTagName(NomeNodoPadre);
                for (i = 0; i <= ndlist.Count - 1; i++)
                {
                    nd = ndlist.Item(i);
                    foreach (System.Xml.XmlNode objChildNode in nd.ChildNodes)
                    {
                        if (Strings.UCase(objChildNode.Name) == Strings.UCase(NomeNodo))
                        {
                            objChildNode.InnerText = Valore;
                            break;
                        }
                    }
                }
                XmlDocument.Save(Path + "backupftpa.xml");
            }
            catch (Exception exc)
            {
                Interaction.MsgBox(exc.Message, MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Builds an XML declaration, a root element, one FatturaElettronica element and its three
        /// empty children, which carry exactly the names ConvertiNomeNodo produces. Without these
        /// children ScriviDatoXml would have nothing to update. Nothing is written when the folder
        /// is still missing after the attempt to create it.
        /// </summary>
        private static void CreaFileXmlLicenza()
        {
            string Path;
            System.Xml.XmlDocument myXmlDocument = new System.Xml.XmlDocument();
            System.Xml.XmlNode parent;
            System.Xml.XmlNode child;
            System.Xml.XmlNode dd;
            System.Xml.XmlNode objRoot;
            System.Xml.XmlNode objPI;

            Path = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\\ZallaFen\\";
            parent = myXmlDocument.CreateNode(System.Xml.XmlNodeType.Element, "FatturaElettronica", "");
            try
            {
                if (System.IO.Directory.Exists(Path) == false) System.IO.Directory.CreateDirectory(Path);
            }
            catch (Exception exc)
            {
                Interaction.MsgBox(exc.Message, MsgBoxStyle.OkOnly);
            }
            if (System.IO.Directory.Exists(Path) == false)
            {
                Interaction.MsgBox("Impossibile trovare la cartella " + Path, MsgBoxStyle.Exclamation, "Controllo:");
            }
            else
            {
                objPI = myXmlDocument.CreateXmlDeclaration("1.0", "utf-8", "");
                objRoot = myXmlDocument.CreateElement("ZallaFen"); // Root node.
                myXmlDocument.InsertBefore(objPI, myXmlDocument.DocumentElement);
                myXmlDocument.AppendChild(objRoot);
                objRoot.AppendChild(parent);
                dd = myXmlDocument.CreateElement("Codbackup");
                dd.InnerText = "";
                parent.AppendChild(dd);
                child = myXmlDocument.CreateElement("Ripristino");
                child.InnerText = "";
                parent.AppendChild(child);
                dd = myXmlDocument.CreateElement("Codripristino");
                dd.InnerText = "";
                parent.AppendChild(dd);
                myXmlDocument.Save(Path + "backupftpa.xml");
            }
        }

        /// <summary>
        /// Maps Licenza, GUID and Codicemacchina to the stored element names; the match is
        /// case-sensitive, and any other name yields "", which no element matches.
        /// </summary>
        public static string ConvertiNomeNodo(string NomeNodo)
        {
            string LocalNodo;
            LocalNodo = "";
            switch (NomeNodo)
            {
                case "Licenza":
                    LocalNodo = "Codbackup";
                    break;
                case "GUID":
                    LocalNodo = "Ripristino";
                    break;
                case "Codicemacchina":
                    LocalNodo = "Codripristino";
                    break;
            }
            return LocalNodo;
        }

    }
}
