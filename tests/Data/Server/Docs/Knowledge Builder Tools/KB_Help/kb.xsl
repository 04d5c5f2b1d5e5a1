<?xml version="1.0" encoding="utf-8"?>
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="/Glossary">
    <html><body><h1>Glossary</h1><xsl:for-each select="Term"><h2><xsl:value-of select="@name"/></h2><p><xsl:value-of select="."/></p></xsl:for-each></body></html>
  </xsl:template>
</xsl:stylesheet>
