<?xml version="1.0" encoding="utf-8"?>
<!-- Short joint design report (text): the report, chapter, section and subsection names and each
     paragraph's text, check results marked; then the sections whose checks failed. Pictures are left out. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="utf-8"/>

  <xsl:template match="/DocumentReport">
    <xsl:value-of select="Name"/>
    <xsl:text>&#10;</xsl:text>
    <xsl:apply-templates select="Chapter"/>
    <xsl:if test="//Paragraph[@ParagraphStatus = 2]">
      <xsl:text>&#10;</xsl:text>
      <xsl:value-of select="m_sFailedVerifications"/>
      <xsl:text>&#10;</xsl:text>
      <xsl:for-each select="//Paragraph[@ParagraphStatus = 2]">
        <xsl:text>  </xsl:text>
        <xsl:value-of select="ancestor::Chapter/Name"/>
        <xsl:text> - </xsl:text>
        <xsl:value-of select="ancestor::Section/Name"/>
        <xsl:text>&#10;</xsl:text>
      </xsl:for-each>
    </xsl:if>
  </xsl:template>

  <xsl:template match="Chapter">
    <xsl:text>&#10;</xsl:text>
    <xsl:value-of select="Name"/>
    <xsl:text>&#10;</xsl:text>
    <xsl:apply-templates select="Section"/>
  </xsl:template>

  <xsl:template match="Section | SubSection">
    <xsl:value-of select="substring('      ', 1, 2 * (count(ancestor::Section) + 1))"/>
    <xsl:value-of select="Name"/>
    <xsl:text>&#10;</xsl:text>
    <xsl:apply-templates select="Paragraph[@ParagraphStatus != 5] | SubSection"/>
  </xsl:template>

  <xsl:template match="Paragraph">
    <xsl:value-of select="substring('        ', 1, 2 * (count(ancestor::Section | ancestor::SubSection) + 1))"/>
    <xsl:choose>
      <xsl:when test="@ParagraphStatus = 1">[OK] </xsl:when>
      <xsl:when test="@ParagraphStatus = 2">[FAILED] </xsl:when>
      <xsl:when test="@ParagraphStatus = 3">[WARNING] </xsl:when>
    </xsl:choose>
    <xsl:value-of select="normalize-space(Text)"/>
    <xsl:text>&#10;</xsl:text>
  </xsl:template>
</xsl:stylesheet>
