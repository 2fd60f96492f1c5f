''' <summary>
''' Each function opens the given XML file, deserializes all of it into FatturaElettronicaType,
''' closes the reader in a Finally, and returns one part: whether Signature is set, a header block,
''' the CedentePrestatore IdCodice, ProgressivoInvio as text, or the DatiDDT of the first body.
''' Nothing is shared between calls, so each call reads and parses the file again. Any exception,
''' such as a missing file, malformed XML or an absent intermediate element, goes to
''' GestioneErroreNet with number 0. The function then returns its initial value: False, Nothing or
''' an empty string.
''' </summary>
Module basOrdinariaPA
   Public Function OPAFirmaXades(NomeFileXml As String) As Boolean
      Dim bolFirma As Boolean = False


      Try

         Dim sr As New System.IO.StreamReader(NomeFileXml)
         Dim xx As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
         Dim fattura As FatturaElettronicaType
         Try
            fattura = xx.Deserialize(sr)
         Finally
            sr.Close()
         End Try
         If Not fattura.Signature Is Nothing Then
            bolFirma = True
         End If

      Catch ex As Exception
         GestioneErroreNet(0, ex.Message, "OPAFirmaXades", False)

      End Try

      Return bolFirma
   End Function


   Public Function OPACessionarioCommittente(NomeFileXml As String) As CessionarioCommittenteType
      Dim Cessionario As CessionarioCommittenteType = Nothing


      Try

         Dim sr As New System.IO.StreamReader(NomeFileXml)
         Dim xx As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
         Dim fattura As FatturaElettronicaType
         Try
            fattura = xx.Deserialize(sr)
         Finally
            sr.Close()
         End Try
         Cessionario = fattura.FatturaElettronicaHeader.CessionarioCommittente

      Catch ex As Exception
         GestioneErroreNet(0, ex.Message, "OPACessionarioCommittente", False)

      End Try

      Return Cessionario

   End Function

   Public Function OPACedentePrestatore(NomeFileXml As String) As CedentePrestatoreType
      Dim Cedente As CedentePrestatoreType = Nothing


      Try

         Dim sr As New System.IO.StreamReader(NomeFileXml)
         Dim xx As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
         Dim fattura As FatturaElettronicaType
         Try
            fattura = xx.Deserialize(sr)
         Finally
            sr.Close()
         End Try
         Cedente = fattura.FatturaElettronicaHeader.CedentePrestatore

      Catch ex As Exception
         GestioneErroreNet(0, ex.Message, "OPACedentePrestatore", False)

      End Try

      Return Cedente

   End Function


   Public Function OPDatiDDTType(NomeFileXml As String) As DatiDDTType()

      Dim DDT As DatiDDTType() = Nothing

      Try

         Dim sr As New System.IO.StreamReader(NomeFileXml)
         Dim xx As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
         Dim fattura As FatturaElettronicaType
         Try
            fattura = xx.Deserialize(sr)
         Finally
            sr.Close()
         End Try
         DDT = fattura.FatturaElettronicaBody(0).DatiGenerali.DatiDDT

      Catch ex As Exception
         GestioneErroreNet(0, ex.Message, "OPDatiDDTType", False)

      End Try

      Return DDT

   End Function

   Public Function OPAPartitaIVACedentePrestatore(NomeFileXml As String) As String
      Dim strPartita As String = ""


      Try
         Dim Cedente As CedentePrestatoreType
         Dim sr As New System.IO.StreamReader(NomeFileXml)
         Dim xx As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
         Dim fattura As FatturaElettronicaType
         Try
            fattura = xx.Deserialize(sr)
         Finally
            sr.Close()
         End Try
         Cedente = fattura.FatturaElettronicaHeader.CedentePrestatore
         strPartita = Cedente.DatiAnagrafici.IdFiscaleIVA.IdCodice

      Catch ex As Exception
         GestioneErroreNet(0, ex.Message, "OPAPartitaIVACedentePrestatore", False)

      End Try


      Return strPartita
   End Function

   Public Function OPAIdentificativoSDI(NomeFileXml As String) As String
      Dim strSDI As String = ""


      Try

         Dim sr As New System.IO.StreamReader(NomeFileXml)
         Dim xx As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
         Dim fattura As FatturaElettronicaType
         Try
            fattura = xx.Deserialize(sr)
         Finally
            sr.Close()
         End Try
         strSDI = fattura.FatturaElettronicaHeader.DatiTrasmissione.ProgressivoInvio.ToString()

      Catch ex As Exception
         GestioneErroreNet(0, ex.Message, "OPACedentePrestatore", False)

      End Try

      Return strSDI

   End Function
   Public Function OPARappresentanteFiscale(NomeFileXml As String) As RappresentanteFiscaleType
      Dim RappresentanteFisc As RappresentanteFiscaleType = Nothing


      Try

         Dim sr As New System.IO.StreamReader(NomeFileXml)
         Dim xx As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
         Dim fattura As FatturaElettronicaType
         Try
            fattura = xx.Deserialize(sr)
         Finally
            sr.Close()
         End Try
         RappresentanteFisc = fattura.FatturaElettronicaHeader.RappresentanteFiscale

      Catch ex As Exception
         GestioneErroreNet(0, ex.Message, "OPARappresentanteFiscale", False)

      End Try

      Return RappresentanteFisc

   End Function


   Public Function OATerzoIntermediarioSoggettoEmittenteType(NomeFileXml As String) As TerzoIntermediarioSoggettoEmittenteType

      Dim TerzoIntermediarioSoggettoEmittente As TerzoIntermediarioSoggettoEmittenteType = Nothing

      Try

         Dim sr As New System.IO.StreamReader(NomeFileXml)
         Dim xx As New System.Xml.Serialization.XmlSerializer(GetType(FatturaElettronicaType))
         Dim fattura As FatturaElettronicaType
         Try
            fattura = xx.Deserialize(sr)
         Finally
            sr.Close()
         End Try
         TerzoIntermediarioSoggettoEmittente = fattura.FatturaElettronicaHeader.TerzoIntermediarioOSoggettoEmittente

      Catch ex As Exception
         GestioneErroreNet(0, ex.Message, "OATerzoIntermediarioSoggettoEmittenteType", False)

      End Try

      Return TerzoIntermediarioSoggettoEmittente

   End Function

End Module
