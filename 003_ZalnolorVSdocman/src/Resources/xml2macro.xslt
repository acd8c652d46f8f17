<?xml version="1.0" encoding="utf-8"?>
<!-- Turns the inline tags of an XML documentation comment into the template macros that the
     output templates define ($LS$cref$LE$text$EL$ for a link, $C$..$END-C$, $CODE$..$END-CODE$,
     $b$..$bb$, $i$..$ii$, $para$..$paraa$, lists). The top-level sections (summary, param, ...)
     stay elements, so the comment reader still finds them. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="xml" omit-xml-declaration="yes" />

  <xsl:template match="/xml_comment">
    <xml_comment xml:space="preserve"><xsl:for-each select="node()"><xsl:choose><xsl:when test="self::*"><xsl:element name="{name()}"><xsl:copy-of select="@*" /><xsl:apply-templates /></xsl:element></xsl:when><xsl:otherwise><xsl:apply-templates select="." /></xsl:otherwise></xsl:choose></xsl:for-each></xml_comment>
  </xsl:template>

  <xsl:template match="see[@cref]">$LS$<xsl:value-of select="@cref" />$LE$<xsl:apply-templates />$EL$</xsl:template>
  <xsl:template match="see[@href]">$LS$^<xsl:value-of select="@href" />$LE$<xsl:apply-templates />$EL$</xsl:template>
  <xsl:template match="see[@langword]">$b$<xsl:value-of select="@langword" />$bb$</xsl:template>
  <xsl:template match="c">$C$<xsl:apply-templates />$END-C$</xsl:template>
  <xsl:template match="code">$CODE$<xsl:apply-templates />$END-CODE$</xsl:template>
  <xsl:template match="para">$para$<xsl:apply-templates />$paraa$</xsl:template>
  <xsl:template match="b">$b$<xsl:apply-templates />$bb$</xsl:template>
  <xsl:template match="i">$i$<xsl:apply-templates />$ii$</xsl:template>
  <xsl:template match="paramref|typeparamref">$i$<xsl:value-of select="@name" />$ii$</xsl:template>
  <xsl:template match="list">$list$<xsl:apply-templates select="item" />$listt$</xsl:template>
  <xsl:template match="item">$item$<xsl:if test="term"><xsl:apply-templates select="term/node()" /> - </xsl:if><xsl:apply-templates select="description/node()" /><xsl:apply-templates select="text()" />$itemm$</xsl:template>
  <xsl:template match="br">$br$</xsl:template>
</xsl:stylesheet>
