<?xml version="1.0" encoding="UTF-8"?>
<!-- Same layout as EC_v1.0.xsl (kept beside it in the program's folder). -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:include href="EC_v1.0.xsl"/>
</xsl:stylesheet>
