<?xml version="1.0" encoding="utf-8"?>
<!--
  Pages of the help browser and the guides. Input: <HelpItems> (topics) or <Answer> (a guide).
  Links of the page go back to the help browser as link:{current}/{topic link}, search:{current}/{words},
  edit:{id}, delete:{id}, edittrans:{id}, createtrans:{id}, or http://somehost/showtooltip.php?{id}.
-->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" indent="no"/>
  <xsl:param name="selection"/>
  <xsl:param name="canEdit"/>
  <xsl:param name="export"/>
  <xsl:param name="language"/>
  <xsl:param name="fallback"/>
  <xsl:param name="rtl"/>

  <xsl:template match="/">
    <html>
      <head>
        <style type="text/css">
          body { font-family: Arial, Helvetica, sans-serif; font-size: 10pt; }
          h3 { font-size: 11pt; margin: 4px 0px; }
          .question { display: block; margin: 2px 0px; }
          .edit { font-size: 8pt; }
          .tooltip { background-color: #FFFFC0; border: 1px solid gray; padding: 1px; }
          guidestep { background-color: #8080FF; border: 1px solid black; font-family: Sans-Serif; color: White; padding: 0px 3px 0px 3px; font-size: 9pt; font-weight: bold; }
        </style>
      </head>
      <body>
        <xsl:if test="$rtl"><xsl:attribute name="dir">rtl</xsl:attribute></xsl:if>
        <xsl:apply-templates select="HelpItems|Answer"/>
      </body>
    </html>
  </xsl:template>

  <xsl:template match="HelpItems">
    <xsl:variable name="single" select="count(HelpItem) = 1"/>
    <xsl:for-each select="HelpItem">
      <xsl:choose>
        <xsl:when test="$export or $single or @Link = $selection">
          <div class="topic">
            <h3><xsl:value-of select="Question"/></h3>
            <xsl:apply-templates select="Answer"><xsl:with-param name="current" select="@Link"/></xsl:apply-templates>
            <xsl:if test="$canEdit and not($export)">
              <div class="edit">
                <a href="edit:{@Id}">Edit</a><xsl:text> </xsl:text>
                <a href="delete:{@Id}">Delete</a><xsl:text> </xsl:text>
                <xsl:choose>
                  <xsl:when test="@Language = $language and $language != $fallback"><a href="edittrans:{@Id}">Edit translation</a></xsl:when>
                  <xsl:when test="$language != $fallback"><a href="createtrans:{@Id}">Translate</a></xsl:when>
                </xsl:choose>
              </div>
            </xsl:if>
          </div>
        </xsl:when>
        <xsl:otherwise>
          <a class="question" href="link:{$selection}/{@Link}"><xsl:value-of select="Question"/></a>
        </xsl:otherwise>
      </xsl:choose>
    </xsl:for-each>
  </xsl:template>

  <xsl:template match="Answer">
    <xsl:param name="current"/>
    <div class="answer"><xsl:apply-templates><xsl:with-param name="current" select="$current"/></xsl:apply-templates></div>
  </xsl:template>

  <xsl:template match="link">
    <xsl:param name="current"/>
    <xsl:choose>
      <xsl:when test="starts-with(@target, 'http:') or starts-with(@target, 'https:')"><a href="{@target}"><xsl:apply-templates/></a></xsl:when>
      <xsl:when test="starts-with(@target, 'search:')"><a href="search:{$current}/{substring-after(@target, 'search:')}"><xsl:apply-templates/></a></xsl:when>
      <xsl:otherwise><a href="link:{$current}/{@target}"><xsl:apply-templates/></a></xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template match="tip">
    <xsl:variable name="id" select="generate-id()"/>
    <a href="http://somehost/showtooltip.php?{$id}"><xsl:apply-templates/></a>
    <span id="{$id}" class="tooltip" style="display: none;"><xsl:value-of select="@text"/><xsl:text> </xsl:text><a href="http://somehost/hidetooltip.php?{$id}">x</a></span>
  </xsl:template>

  <xsl:template match="guidestep"><guidestep><xsl:value-of select="@label"/></guidestep></xsl:template>

  <xsl:template match="error"><p style="color: red;"><xsl:value-of select="."/></p></xsl:template>

  <xsl:template match="b|i|ul|li|br|p">
    <xsl:param name="current"/>
    <xsl:element name="{local-name()}"><xsl:apply-templates><xsl:with-param name="current" select="$current"/></xsl:apply-templates></xsl:element>
  </xsl:template>
</xsl:stylesheet>
