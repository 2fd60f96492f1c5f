<?xml version="1.0" encoding="UTF-8"?>
<!-- SdI receipt or notice (RC, NS, MC, NE, EC, SE, DT, AT, MT) as HTML: its name, then every
     element that holds a value, with the element above it. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="UTF-8" indent="yes"/>

  <xsl:template match="/">
    <html>
      <head>
        <title><xsl:value-of select="local-name(/*)"/></title>
        <style>
          body { font-family: Arial, sans-serif; font-size: 12px; }
          table { border-collapse: collapse; }
          th, td { border: 1px solid #999; padding: 3px; text-align: left; }
        </style>
      </head>
      <body>
        <h2><xsl:value-of select="local-name(/*)"/></h2>
        <table>
          <xsl:for-each select="/*//*[not(*) and normalize-space(.) != '']">
            <tr>
              <th><xsl:value-of select="local-name(..)"/> / <xsl:value-of select="local-name()"/></th>
              <td><xsl:value-of select="."/></td>
            </tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
