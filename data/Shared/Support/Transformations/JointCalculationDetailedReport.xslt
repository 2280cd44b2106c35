<?xml version="1.0" encoding="utf-8"?>
<!-- Detailed joint design report (HTML): the report as headings and paragraphs, check results in
     their status colours, pictures and formula markup kept; then the sections whose checks failed. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes"/>

  <xsl:template match="/DocumentReport">
    <html>
      <head>
        <title><xsl:value-of select="Name"/></title>
        <style type="text/css">
          body { font-family: Arial, sans-serif; font-size: 11pt }
          p.ok { color: green; font-weight: bold; font-style: italic }
          p.failed { color: red; font-weight: bold; font-style: italic }
          p.warning { color: orange; font-weight: bold; font-style: italic }
          p.bold { font-weight: bold }
        </style>
      </head>
      <body>
        <h1><xsl:value-of select="Name"/></h1>
        <xsl:apply-templates select="Chapter"/>
        <xsl:if test="//Paragraph[@ParagraphStatus = 2]">
          <h2><xsl:value-of select="m_sFailedVerifications"/></h2>
          <ul>
            <xsl:for-each select="//Paragraph[@ParagraphStatus = 2]">
              <li><xsl:value-of select="ancestor::Chapter/Name"/> - <xsl:value-of select="ancestor::Section/Name"/></li>
            </xsl:for-each>
          </ul>
        </xsl:if>
      </body>
    </html>
  </xsl:template>

  <xsl:template match="Chapter">
    <h2><xsl:value-of select="Name"/></h2>
    <xsl:apply-templates select="Section"/>
  </xsl:template>

  <xsl:template match="Section">
    <h3><xsl:value-of select="Name"/></h3>
    <xsl:apply-templates select="Paragraph | SubSection"/>
  </xsl:template>

  <xsl:template match="SubSection">
    <h4><xsl:value-of select="Name"/></h4>
    <xsl:apply-templates select="Paragraph"/>
  </xsl:template>

  <xsl:template match="Paragraph">
    <p>
      <xsl:choose>
        <xsl:when test="@ParagraphStatus = 1"><xsl:attribute name="class">ok</xsl:attribute></xsl:when>
        <xsl:when test="@ParagraphStatus = 2"><xsl:attribute name="class">failed</xsl:attribute></xsl:when>
        <xsl:when test="@ParagraphStatus = 3"><xsl:attribute name="class">warning</xsl:attribute></xsl:when>
        <xsl:when test="@ParagraphStatus = 4"><xsl:attribute name="class">bold</xsl:attribute></xsl:when>
      </xsl:choose>
      <xsl:copy-of select="Text/node()"/>
    </p>
  </xsl:template>
</xsl:stylesheet>
