' Holds two private XmlNode fields, visible to every part of this partial module.
Imports System.Xml

Partial Module basCreaXMLFile
    Private Elemento1 As System.Xml.XmlNode

    Private NodoPadre As System.Xml.XmlNode


End Module
