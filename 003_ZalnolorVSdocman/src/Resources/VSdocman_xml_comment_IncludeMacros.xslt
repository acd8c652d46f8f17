<?xml version="1.0" encoding="utf-8"?>
<!-- Copies the XML comment as it is for the comment editor; the comment carries no include macros
     of its own that this transform would have to expand. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="xml" omit-xml-declaration="yes" />
  <xsl:template match="@*|node()">
    <xsl:copy><xsl:apply-templates select="@*|node()" /></xsl:copy>
  </xsl:template>
</xsl:stylesheet>
