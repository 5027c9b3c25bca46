<?xml version="1.0"?>
<!-- Turns Output Script XML into its text: T gives its text, CR a new line, TAB a tab. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text"/>
  <xsl:template match="T"><xsl:value-of select="."/></xsl:template>
  <xsl:template match="CR"><xsl:text>&#13;&#10;</xsl:text></xsl:template>
  <xsl:template match="TAB"><xsl:text>&#9;</xsl:text></xsl:template>
</xsl:stylesheet>
