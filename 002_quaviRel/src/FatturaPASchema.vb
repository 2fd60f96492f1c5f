' FatturaPA invoice schema classes (format versions 1.2 / 1.2.1, namespace
' http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2) for XmlSerializer: the root element is in
' the namespace, the elements under it are unqualified. Only the members the program reads; elements
' not declared here are skipped when reading.
Imports System.Xml.Serialization

''' <summary>
''' Holds the one namespace constant that every XmlType and XmlRoot attribute in the file refers to.
''' Changing it changes which documents the root element is recognised in.
''' </summary>
Friend Module FatturaPANamespace
    Public Const NS As String = "http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2"
End Module

''' <summary>
''' XmlRoot names the element and namespace that XmlSerializer expects at the top of the document. A
''' root with another name or namespace makes Deserialize throw. The children are declared
''' Unqualified, so they are matched by local name with no namespace.
''' </summary>
<XmlType(Namespace:=FatturaPANamespace.NS), XmlRoot("FatturaElettronica", Namespace:=FatturaPANamespace.NS)>
Public Class FatturaElettronicaType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property FatturaElettronicaHeader As FatturaElettronicaHeaderType
    ''' <summary>
    ''' Declared as an array with an explicit element name, so each repeated FatturaElettronicaBody
    ''' directly under the root becomes one entry. A file with three bodies yields an array of
    ''' three.
    ''' </summary>
    <XmlElement("FatturaElettronicaBody", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property FatturaElettronicaBody As FatturaElettronicaBodyType()
    ''' <summary>
    ''' The signature is not mapped to classes. The whole element in the XML-DSig namespace is kept
    ''' as a raw XmlElement, so it can be read or written back as it came.
    ''' </summary>
    <XmlAnyElement("Signature", Namespace:="http://www.w3.org/2000/09/xmldsig#")> Public Property Signature As Xml.XmlElement
End Class

' Moved from 010_clsAnteprimaStampa (frmAnteprima.cs), as it was.
<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class FatturaElettronicaHeaderType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DatiTrasmissione As DatiTrasmissioneType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CedentePrestatore As CedentePrestatoreType
    ''' <summary>
    ''' Optional section: when the element is absent the property stays Nothing, so readers must
    ''' check it before going deeper.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property RappresentanteFiscale As RappresentanteFiscaleType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CessionarioCommittente As CessionarioCommittenteType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property TerzoIntermediarioOSoggettoEmittente As TerzoIntermediarioSoggettoEmittenteType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property SoggettoEmittente As SoggettoEmittenteType
    ''' <summary>
    ''' XmlSerializer's Specified convention: because SoggettoEmittente is an enum (a value type),
    ''' an absent element would still read as its first member, CC. The serializer sets this flag to
    ''' True only when the element is present, and it writes the element only when the flag is True.
    ''' XmlIgnore keeps the flag itself out of the XML.
    ''' </summary>
    <XmlIgnore> Public Property SoggettoEmittenteSpecified As Boolean
End Class

' Moved from 010_clsAnteprimaStampa (frmAnteprima.cs), as it was.
<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DatiTrasmissioneType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property IdTrasmittente As IdFiscaleType
    ''' <summary>
    ''' DataType normalizedString still maps to a String. The text is taken as it stands in the
    ''' document.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="normalizedString")> Public Property ProgressivoInvio As String
    ''' <summary>
    ''' Read through FormatoTrasmissioneType: the element text must equal one of its member names
    ''' exactly, otherwise deserialization fails.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property FormatoTrasmissione As FormatoTrasmissioneType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CodiceDestinatario As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property ContattiTrasmittente As ContattiTrasmittenteType
    ''' <summary>
    ''' DataType token also reads as a plain String.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="token")> Public Property PECDestinatario As String
End Class

''' <summary>
''' Enum members are matched to element text by name, case included. "FPA12" reads as FPA12; any
''' value not listed here makes Deserialize throw InvalidOperationException.
''' </summary>
<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Enum FormatoTrasmissioneType
    FPA12
    FPR12
End Enum

''' <summary>
''' Only CC and TZ are accepted. CC, the first member, is also the value an absent SoggettoEmittente
''' element reads as, which is why the header carries SoggettoEmittenteSpecified.
''' </summary>
<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Enum SoggettoEmittenteType
    CC
    TZ
End Enum

''' <summary>
''' Shared by IdTrasmittente and every IdFiscaleIVA: a country code plus the identifier within it,
''' both kept as strings.
''' </summary>
<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class IdFiscaleType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property IdPaese As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property IdCodice As String
End Class

''' <summary>
''' Contacts of the transmitter: telephone and e-mail only. ContattiType below adds fax for the
''' supplier.
''' </summary>
<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class ContattiTrasmittenteType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Telefono As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Email As String
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class ContattiType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Telefono As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Fax As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Email As String
End Class

''' <summary>Element names of the Denominazione / Nome + Cognome choice.</summary>
<XmlType(Namespace:=FatturaPANamespace.NS, IncludeInSchema:=False)>
Public Enum ItemsChoiceType
    ''' <summary>
    ''' Each member has the name of an element of the choice, so an entry of ItemsElementName tells
    ''' which element the matching entry of Items came from. IncludeInSchema False keeps the enum
    ''' out of any schema generated from these classes.
    ''' </summary>
    Cognome
    Denominazione
    Nome
End Enum

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class AnagraficaType
    ''' <summary>
    ''' XmlChoiceIdentifier pairs each entry of Items with the entry of ItemsElementName at the same
    ''' index. For example, a Nome element followed by a Cognome element reads as Items {"N", "C"}
    ''' with ItemsElementName {Nome, Cognome}, and a lone Denominazione reads as one-entry arrays.
    ''' To find the surname, search ItemsElementName for Cognome and take Items at that index.
    ''' </summary>
    <XmlElement("Cognome", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
     XmlElement("Denominazione", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
     XmlElement("Nome", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
     XmlChoiceIdentifier("ItemsElementName")>
    Public Property Items As String()
    ''' <summary>
    ''' XmlIgnore keeps this array out of the XML. It is filled by the serializer alongside Items
    ''' and must have the same length when the object is written.
    ''' </summary>
    <XmlElement("ItemsElementName"), XmlIgnore> Public Property ItemsElementName As ItemsChoiceType()
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Titolo As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CodEORI As String
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class IndirizzoType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Indirizzo As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property NumeroCivico As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CAP As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Comune As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Provincia As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Nazione As String
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class CedentePrestatoreType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DatiAnagrafici As DatiAnagraficiCedenteType
    ''' <summary>
    ''' Sede and StabileOrganizzazione share IndirizzoType. An absent StabileOrganizzazione stays
    ''' Nothing.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Sede As IndirizzoType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property StabileOrganizzazione As IndirizzoType
    ''' <summary>
    ''' Optional: absent in the document means Nothing here.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property IscrizioneREA As IscrizioneREAType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Contatti As ContattiType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property RiferimentoAmministrazione As String
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DatiAnagraficiCedenteType
    ''' <summary>
    ''' The supplier's data; the three Anagrafica-based classes below differ in that only this one
    ''' adds the professional register and tax regime.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property IdFiscaleIVA As IdFiscaleType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CodiceFiscale As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Anagrafica As AnagraficaType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property AlboProfessionale As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property ProvinciaAlbo As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property NumeroIscrizioneAlbo As String
    ''' <summary>
    ''' DataType date reads only the date part. With no Specified flag, an absent DataIscrizioneAlbo
    ''' and the default Date value cannot be told apart.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> Public Property DataIscrizioneAlbo As Date
    ''' <summary>
    ''' Kept as free text: any code in the document is accepted without checking.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property RegimeFiscale As String
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class IscrizioneREAType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Ufficio As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property NumeroREA As String
    ''' <summary>
    ''' Read as Decimal with the invariant XML number format (dot as decimal separator). When the
    ''' element is absent the value is 0.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CapitaleSociale As Decimal
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property SocioUnico As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property StatoLiquidazione As String
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class RappresentanteFiscaleType
    ''' <summary>
    ''' Only the registry data of the fiscal representative of the supplier is mapped.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DatiAnagrafici As DatiAnagraficiRappresentanteType
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DatiAnagraficiRappresentanteType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property IdFiscaleIVA As IdFiscaleType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CodiceFiscale As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Anagrafica As AnagraficaType
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class CessionarioCommittenteType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DatiAnagrafici As DatiAnagraficiCessionarioType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Sede As IndirizzoType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property StabileOrganizzazione As IndirizzoType
    ''' <summary>
    ''' The customer's representative uses its own type, which holds the name choice directly
    ''' instead of through an Anagrafica element.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property RappresentanteFiscale As RappresentanteFiscaleCessionarioType
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DatiAnagraficiCessionarioType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property IdFiscaleIVA As IdFiscaleType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CodiceFiscale As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Anagrafica As AnagraficaType
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class RappresentanteFiscaleCessionarioType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property IdFiscaleIVA As IdFiscaleType
    ''' <summary>
    ''' Same name choice as AnagraficaType: entries of Items pair by index with ItemsElementName,
    ''' which says whether each one was Cognome, Denominazione or Nome.
    ''' </summary>
    <XmlElement("Cognome", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
     XmlElement("Denominazione", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
     XmlElement("Nome", GetType(String), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
     XmlChoiceIdentifier("ItemsElementName")>
    Public Property Items As String()
    ''' <summary>
    ''' Filled by the serializer and ignored as an element, exactly as in AnagraficaType.
    ''' </summary>
    <XmlElement("ItemsElementName"), XmlIgnore> Public Property ItemsElementName As ItemsChoiceType()
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class TerzoIntermediarioSoggettoEmittenteType
    ''' <summary>
    ''' Only the registry data of the third party or issuer is mapped.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DatiAnagrafici As DatiAnagraficiTerzoIntermediarioType
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DatiAnagraficiTerzoIntermediarioType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property IdFiscaleIVA As IdFiscaleType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CodiceFiscale As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Anagrafica As AnagraficaType
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class FatturaElettronicaBodyType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DatiGenerali As DatiGeneraliType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DatiBeniServizi As DatiBeniServiziType
    ''' <summary>
    ''' Repeated DatiPagamento elements sit directly under the body, with no wrapper. None present
    ''' leaves the property Nothing, not an empty array.
    ''' </summary>
    <XmlElement("DatiPagamento", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DatiPagamento As DatiPagamentoType()
    ''' <summary>
    ''' Attachments repeat the same way; when there are none the array is Nothing.
    ''' </summary>
    <XmlElement("Allegati", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Allegati As AllegatiType()
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DatiGeneraliType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DatiGeneraliDocumento As DatiGeneraliDocumentoType
    ''' <summary>
    ''' Each transport document becomes one array entry; without any the property is Nothing.
    ''' </summary>
    <XmlElement("DatiDDT", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DatiDDT As DatiDDTType()
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DatiGeneraliDocumentoType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property TipoDocumento As String
    ''' <summary>
    ''' An absent Data reads as the default Date value, since there is no Specified flag.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> Public Property Data As Date
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="normalizedString")> Public Property Numero As String
    ''' <summary>
    ''' Absent reads as 0, the same value as an explicit zero total.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property ImportoTotaleDocumento As Decimal
    ''' <summary>
    ''' Causale may repeat. Each element becomes one string in document order, so a long reason
    ''' split over two elements needs joining.
    ''' </summary>
    <XmlElement("Causale", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="normalizedString")> Public Property Causale As String()
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DatiDDTType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="normalizedString")> Public Property NumeroDDT As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> Public Property DataDDT As Date
    ''' <summary>
    ''' xsd integer kept as String, so line numbers arrive as text such as "1" and are compared as
    ''' text unless converted.
    ''' </summary>
    <XmlElement("RiferimentoNumeroLinea", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")> Public Property RiferimentoNumeroLinea As String()
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DatiBeniServiziType
    ''' <summary>
    ''' Both arrays take repeated elements directly under DatiBeniServizi; each missing kind leaves
    ''' its property Nothing.
    ''' </summary>
    <XmlElement("DettaglioLinee", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DettaglioLinee As DettaglioLineeType()
    <XmlElement("DatiRiepilogo", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DatiRiepilogo As DatiRiepilogoType()
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DettaglioLineeType
    ''' <summary>
    ''' The line number is kept as text, like RiferimentoNumeroLinea, so it can be matched to those
    ''' references without conversion.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="integer")> Public Property NumeroLinea As String
    ''' <summary>
    ''' A line can carry several article codes, each a type and value pair.
    ''' </summary>
    <XmlElement("CodiceArticolo", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CodiceArticolo As CodiceArticoloType()
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="normalizedString")> Public Property Descrizione As String
    ''' <summary>
    ''' Quantita is optional in the document; absent reads as 0, so a zero here does not prove the
    ''' line had a quantity.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Quantita As Decimal
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property PrezzoTotale As Decimal
    ''' <summary>
    ''' Read as Decimal, so a rate of "22.00" reads as 22 and "0.00" as 0.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property AliquotaIVA As Decimal
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class CodiceArticoloType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CodiceTipo As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CodiceValore As String
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DatiRiepilogoType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property AliquotaIVA As Decimal
    ''' <summary>
    ''' Natura is present only on exempt or non-taxable summaries. Otherwise it is Nothing.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Natura As String
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property ImponibileImporto As Decimal
    ''' <summary>
    ''' Decimal keeps the amount exactly as written, with no floating-point rounding.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property Imposta As Decimal
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="normalizedString")> Public Property RiferimentoNormativo As String
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DatiPagamentoType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property CondizioniPagamento As String
    ''' <summary>
    ''' Each instalment of one payment condition becomes one entry.
    ''' </summary>
    <XmlElement("DettaglioPagamento", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property DettaglioPagamento As DettaglioPagamentoType()
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class DettaglioPagamentoType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property ModalitaPagamento As String
    ''' <summary>
    ''' An absent due date reads as the default Date value.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> Public Property DataScadenzaPagamento As Date
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Public Property ImportoPagamento As Decimal
End Class

<XmlType(Namespace:=FatturaPANamespace.NS)>
Public Class AllegatiType
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="normalizedString")> Public Property NomeAttachment As String
    ''' <summary>
    ''' DataType base64Binary makes the serializer decode the element text into bytes. The array
    ''' holds the file content itself, ready to write to disk under NomeAttachment.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")> Public Property Attachment As Byte()
End Class
