<?xml version="1.0" encoding="UTF-8"?>
<!-- Invoice (FatturaPA 1.2.x, FPA12 / FPR12) as HTML: header, parties, lines, summary and payment.
     Only the root element is in the FatturaPA namespace; the elements under it are unqualified. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="UTF-8" indent="yes"/>

  <xsl:template match="/">
    <html>
      <head>
        <title>Fattura elettronica</title>
        <style>
          body { font-family: Arial, sans-serif; font-size: 12px; }
          table { border-collapse: collapse; width: 100%; margin-bottom: 12px; }
          th, td { border: 1px solid #999; padding: 3px; text-align: left; }
          th { background: #eee; }
          .num { text-align: right; }
        </style>
      </head>
      <body>
        <xsl:apply-templates select="*/FatturaElettronicaHeader"/>
        <xsl:apply-templates select="*/FatturaElettronicaBody"/>
      </body>
    </html>
  </xsl:template>

  <xsl:template match="FatturaElettronicaHeader">
    <h2>Fattura elettronica <xsl:value-of select="/*/@versione"/></h2>
    <table>
      <tr><th>Progressivo invio</th><th>Formato</th><th>Codice destinatario</th><th>PEC destinatario</th></tr>
      <tr>
        <td><xsl:value-of select="DatiTrasmissione/ProgressivoInvio"/></td>
        <td><xsl:value-of select="DatiTrasmissione/FormatoTrasmissione"/></td>
        <td><xsl:value-of select="DatiTrasmissione/CodiceDestinatario"/></td>
        <td><xsl:value-of select="DatiTrasmissione/PECDestinatario"/></td>
      </tr>
    </table>
    <table>
      <tr><th>Cedente / prestatore</th><th>Cessionario / committente</th></tr>
      <tr>
        <td><xsl:apply-templates select="CedentePrestatore"/></td>
        <td><xsl:apply-templates select="CessionarioCommittente"/></td>
      </tr>
    </table>
  </xsl:template>

  <xsl:template match="CedentePrestatore | CessionarioCommittente">
    <b>
      <xsl:value-of select="DatiAnagrafici/Anagrafica/Denominazione"/>
      <xsl:value-of select="DatiAnagrafici/Anagrafica/Nome"/>
      <xsl:text> </xsl:text>
      <xsl:value-of select="DatiAnagrafici/Anagrafica/Cognome"/>
    </b>
    <br/>
    <xsl:if test="DatiAnagrafici/IdFiscaleIVA">
      Partita IVA: <xsl:value-of select="DatiAnagrafici/IdFiscaleIVA/IdPaese"/><xsl:value-of select="DatiAnagrafici/IdFiscaleIVA/IdCodice"/><br/>
    </xsl:if>
    <xsl:if test="DatiAnagrafici/CodiceFiscale">
      Codice fiscale: <xsl:value-of select="DatiAnagrafici/CodiceFiscale"/><br/>
    </xsl:if>
    <xsl:value-of select="Sede/Indirizzo"/><xsl:text> </xsl:text><xsl:value-of select="Sede/NumeroCivico"/><br/>
    <xsl:value-of select="Sede/CAP"/><xsl:text> </xsl:text><xsl:value-of select="Sede/Comune"/>
    <xsl:if test="Sede/Provincia"> (<xsl:value-of select="Sede/Provincia"/>)</xsl:if>
    <xsl:text> </xsl:text><xsl:value-of select="Sede/Nazione"/>
  </xsl:template>

  <xsl:template match="FatturaElettronicaBody">
    <xsl:variable name="doc" select="DatiGenerali/DatiGeneraliDocumento"/>
    <table>
      <tr><th>Tipo documento</th><th>Numero</th><th>Data</th><th>Divisa</th><th>Totale documento</th></tr>
      <tr>
        <td><xsl:value-of select="$doc/TipoDocumento"/></td>
        <td><xsl:value-of select="$doc/Numero"/></td>
        <td><xsl:value-of select="$doc/Data"/></td>
        <td><xsl:value-of select="$doc/Divisa"/></td>
        <td class="num"><xsl:value-of select="$doc/ImportoTotaleDocumento"/></td>
      </tr>
    </table>
    <xsl:for-each select="$doc/Causale">
      <p><xsl:value-of select="."/></p>
    </xsl:for-each>

    <table>
      <tr><th>N.</th><th>Codice</th><th>Descrizione</th><th>Quantità</th><th>U.M.</th><th>Prezzo unitario</th><th>Sconto</th><th>Prezzo totale</th><th>IVA %</th><th>Natura</th></tr>
      <xsl:for-each select="DatiBeniServizi/DettaglioLinee">
        <tr>
          <td><xsl:value-of select="NumeroLinea"/></td>
          <td><xsl:value-of select="CodiceArticolo/CodiceValore"/></td>
          <td><xsl:value-of select="Descrizione"/></td>
          <td class="num"><xsl:value-of select="Quantita"/></td>
          <td><xsl:value-of select="UnitaMisura"/></td>
          <td class="num"><xsl:value-of select="PrezzoUnitario"/></td>
          <td class="num"><xsl:value-of select="ScontoMaggiorazione/Percentuale"/></td>
          <td class="num"><xsl:value-of select="PrezzoTotale"/></td>
          <td class="num"><xsl:value-of select="AliquotaIVA"/></td>
          <td><xsl:value-of select="Natura"/></td>
        </tr>
      </xsl:for-each>
    </table>

    <table>
      <tr><th>IVA %</th><th>Natura</th><th>Imponibile</th><th>Imposta</th><th>Esigibilità</th><th>Riferimento normativo</th></tr>
      <xsl:for-each select="DatiBeniServizi/DatiRiepilogo">
        <tr>
          <td class="num"><xsl:value-of select="AliquotaIVA"/></td>
          <td><xsl:value-of select="Natura"/></td>
          <td class="num"><xsl:value-of select="ImponibileImporto"/></td>
          <td class="num"><xsl:value-of select="Imposta"/></td>
          <td><xsl:value-of select="EsigibilitaIVA"/></td>
          <td><xsl:value-of select="RiferimentoNormativo"/></td>
        </tr>
      </xsl:for-each>
    </table>

    <xsl:if test="DatiPagamento">
      <table>
        <tr><th>Condizioni</th><th>Modalità</th><th>Scadenza</th><th>Importo</th><th>IBAN</th><th>Beneficiario</th></tr>
        <xsl:for-each select="DatiPagamento/DettaglioPagamento">
          <tr>
            <td><xsl:value-of select="../CondizioniPagamento"/></td>
            <td><xsl:value-of select="ModalitaPagamento"/></td>
            <td><xsl:value-of select="DataScadenzaPagamento"/></td>
            <td class="num"><xsl:value-of select="ImportoPagamento"/></td>
            <td><xsl:value-of select="IBAN"/></td>
            <td><xsl:value-of select="Beneficiario"/></td>
          </tr>
        </xsl:for-each>
      </table>
    </xsl:if>
  </xsl:template>
</xsl:stylesheet>
