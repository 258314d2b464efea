<!-- The IML as it is, but each leaf element's text replaced by $(vN), its entry in varmap.xml. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="@*|node()">
    <xsl:copy><xsl:apply-templates select="@*|node()"/></xsl:copy>
  </xsl:template>
  <xsl:template match="*[not(*)]">
    <xsl:copy><xsl:apply-templates select="@*"/>$(v<xsl:value-of select="count(preceding::*[not(*)]) + 1"/>)</xsl:copy>
  </xsl:template>
</xsl:stylesheet>
