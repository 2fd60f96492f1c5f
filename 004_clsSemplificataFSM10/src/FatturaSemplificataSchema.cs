// Simplified invoice schema classes (FatturaPA semplificata, version FSM10, namespace
// http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.0) for XmlSerializer: the root element
// FatturaElettronicaSemplificata is in the namespace, the elements under it are unqualified. Only the
// members clsFatturaSemplificata reads; elements not declared here are skipped when reading.
using System;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace clsSemplificataFSM10
{
    /// <summary>
    /// Holds the one namespace constant that the root element and every XmlType attribute below
    /// refer to, so the whole mapping changes together.
    /// </summary>
    internal static class SchemaFSM10
    {
        /// <summary>
        /// XmlSerializer matches the root element by both name and namespace, so a document whose
        /// root carries any other namespace fails in Deserialize instead of being read.
        /// </summary>
        public const string NS = "http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.0";
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    [XmlRoot("FatturaElettronicaSemplificata", Namespace = SchemaFSM10.NS)]
    public class FatturaElettronicaType
    {
        /// <summary>
        /// Unqualified means the child element is matched with no namespace prefix; without this
        /// Form, the serializer would look for it in NS and leave the property null.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public FatturaElettronicaHeaderType FatturaElettronicaHeader { get; set; }

        /// <summary>
        /// Each FatturaElettronicaBody sibling becomes one array entry in document order, so a file
        /// with a single body gives an array of length 1.
        /// </summary>
        [XmlElement("FatturaElettronicaBody", Form = XmlSchemaForm.Unqualified)]
        public FatturaElettronicaBodyType[] FatturaElettronicaBody { get; set; }

        /// <summary>
        /// The XML-DSig Signature element is kept as a raw XmlElement and not mapped to classes; it
        /// is null when the document carries no signature.
        /// </summary>
        [XmlAnyElement("Signature", Namespace = "http://www.w3.org/2000/09/xmldsig#")]
        public XmlElement Signature { get; set; }
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    public class FatturaElettronicaHeaderType
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public DatiTrasmissioneType DatiTrasmissione { get; set; }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public CedentePrestatoreType CedentePrestatore { get; set; }

        /// <summary>
        /// The buyer block, read further through IdentificativiFiscali and AltriDatiIdentificativi;
        /// it is null when the element is absent.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public CessionarioCommittenteType CessionarioCommittente { get; set; }
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    public class DatiTrasmissioneType
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified, DataType = "normalizedString")]
        public string ProgressivoInvio { get; set; }
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    public class IdFiscaleType
    {
        /// <summary>
        /// IdPaese and IdCodice are kept as plain strings, so their format is not checked while
        /// reading.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string IdPaese { get; set; }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string IdCodice { get; set; }
    }

    /// <summary>Element names of the Denominazione / Nome + Cognome choice.</summary>
    [XmlType(Namespace = SchemaFSM10.NS, IncludeInSchema = false)]
    public enum ItemsChoiceType
    {
        /// <summary>
        /// Each member name must equal an element name in the XmlElement attributes of the Items
        /// arrays, because the serializer picks the member by that name.
        /// </summary>
        Cognome,
        Denominazione,
        Nome,
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    public class CedentePrestatoreType
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public IdFiscaleType IdFiscaleIVA { get; set; }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string CodiceFiscale { get; set; }

        /// <summary>
        /// Items[i] is paired by index with ItemsElementName[i]; for example, Nome "A" followed by
        /// Cognome "B" gives Items {"A","B"} and ItemsElementName {Nome, Cognome}, so callers must
        /// look values up by name and not by position.
        /// </summary>
        [XmlElement("Cognome", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlElement("Denominazione", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlElement("Nome", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlChoiceIdentifier("ItemsElementName")]
        public string[] Items { get; set; }

        /// <summary>
        /// XmlIgnore keeps this array out of the XML; the serializer fills it while reading, with
        /// the same length as Items.
        /// </summary>
        [XmlElement("ItemsElementName")]
        [XmlIgnore]
        public ItemsChoiceType[] ItemsElementName { get; set; }
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    public class CessionarioCommittenteType
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public IdentificativiFiscaliType IdentificativiFiscali { get; set; }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public AltriDatiIdentificativiType AltriDatiIdentificativi { get; set; }
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    public class IdentificativiFiscaliType
    {
        /// <summary>
        /// Same IdFiscaleType as the seller, so the buyer's VAT id is read through the same IdPaese
        /// and IdCodice pair.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public IdFiscaleType IdFiscaleIVA { get; set; }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string CodiceFiscale { get; set; }
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    public class AltriDatiIdentificativiType
    {
        /// <summary>
        /// Same choice mapping as the seller: Denominazione alone, or Nome with Cognome, resolved
        /// through ItemsElementName.
        /// </summary>
        [XmlElement("Cognome", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlElement("Denominazione", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlElement("Nome", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlChoiceIdentifier("ItemsElementName")]
        public string[] Items { get; set; }

        [XmlElement("ItemsElementName")]
        [XmlIgnore]
        public ItemsChoiceType[] ItemsElementName { get; set; }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public RappresentanteFiscaleType RappresentanteFiscale { get; set; }
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    public class RappresentanteFiscaleType
    {
        [XmlElement("Cognome", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlElement("Denominazione", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlElement("Nome", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlChoiceIdentifier("ItemsElementName")]
        public string[] Items { get; set; }

        [XmlElement("ItemsElementName")]
        [XmlIgnore]
        public ItemsChoiceType[] ItemsElementName { get; set; }
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    public class FatturaElettronicaBodyType
    {
        /// <summary>
        /// Reached per body as FatturaElettronicaBody[i].DatiGenerali.DatiGeneraliDocumento, which
        /// holds the document type, date and number.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public DatiGeneraliType DatiGenerali { get; set; }
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    public class DatiGeneraliType
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public DatiGeneraliDocumentoType DatiGeneraliDocumento { get; set; }
    }

    [XmlType(Namespace = SchemaFSM10.NS)]
    public class DatiGeneraliDocumentoType
    {
        /// <summary>
        /// Kept as a raw string with no enum, so any document type code is accepted.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string TipoDocumento { get; set; }

        /// <summary>
        /// The text is parsed as an xs:date such as 2020-01-31 into a DateTime at midnight; if the
        /// element is missing, the property keeps default(DateTime), which is DateTime.MinValue.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified, DataType = "date")]
        public DateTime Data { get; set; }

        [XmlElement(Form = XmlSchemaForm.Unqualified, DataType = "normalizedString")]
        public string Numero { get; set; }
    }
}
