<!-- One var for each leaf element of the IML (no child elements), numbered v1, v2, ... in document order. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="/">
    <varmap>
      <xsl:for-each select="//*[not(*)]">
        <var name="v{position()}"><xsl:value-of select="."/></var>
      </xsl:for-each>
    </varmap>
  </xsl:template>
</xsl:stylesheet>
