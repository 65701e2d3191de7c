<?xml version="1.0" encoding="utf-8"?>
<!-- Turns an <Answer> back into wiki text: the reverse of the patterns in WikiRegex.txt. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="xml" omit-xml-declaration="yes"/>
  <xsl:template match="Answer"><Answer><xsl:apply-templates/></Answer></xsl:template>
  <xsl:template match="b">'''<xsl:apply-templates/>'''</xsl:template>
  <xsl:template match="i">''<xsl:apply-templates/>''</xsl:template>
  <xsl:template match="tip">{{tip|<xsl:apply-templates/>|<xsl:value-of select="@text"/>}}</xsl:template>
  <xsl:template match="link">
    <xsl:choose>
      <xsl:when test="@target = string(.)">[[<xsl:value-of select="@target"/>]]</xsl:when>
      <xsl:otherwise>[[<xsl:value-of select="@target"/>|<xsl:apply-templates/>]]</xsl:otherwise>
    </xsl:choose>
  </xsl:template>
  <xsl:template match="br"><xsl:text>&#13;&#10;</xsl:text></xsl:template>
  <xsl:template match="ul"><xsl:apply-templates/></xsl:template>
  <xsl:template match="li">* <xsl:apply-templates/><xsl:text>&#13;&#10;</xsl:text></xsl:template>
  <xsl:template match="*"><xsl:copy-of select="."/></xsl:template>
</xsl:stylesheet>
