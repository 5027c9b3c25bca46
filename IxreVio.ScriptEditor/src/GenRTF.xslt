<?xml version="1.0"?>
<!-- Turns SCRIPT XML into the RTF the script editor shows: T text, CR new line, TAB tab, TOKEN
     name between the token delimiters with each SCRIPT argument between the brackets, TOKEN
     _COMMENT between the comment delimiters. Colours: 1 plain, 2 token, 3 built-in, 4 comment.
     A node with a Tag attribute is wrapped in !@TAG...@! and !@ETAG@! for the control's markers.
     The XSLT namespace is the default one because the control splices built-in tests in. -->
<stylesheet version="1.0" xmlns="http://www.w3.org/1999/XSL/Transform">
  <output method="text"/>

  <template match="/">
    <text>{\rtf1\ansi\deff0{\fonttbl{\f0\fmodern Courier New;}}{\colortbl;\red0\green0\blue0;\red0\green0\blue255;\red255\green0\blue255;\red169\green169\blue169;}\pard\f0\fs17 </text>
    <apply-templates select="*/*"/>
    <text>}</text>
  </template>

  <template match="*">
    <if test="@Tag"><value-of select="concat('!@TAG', @Tag, '@!')"/></if>
    <apply-templates select="." mode="n"/>
    <if test="@Tag"><text>!@ETAG@!</text></if>
  </template>

  <template match="SCRIPT" mode="n"><apply-templates select="*"/></template>
  <template match="CR" mode="n"><text>\par </text></template>
  <template match="TAB" mode="n"><text>\tab </text></template>
  <template match="*" mode="n"/>

  <template match="T" mode="n">
    <call-template name="cf"/>
    <call-template name="spaces"><with-param name="n" select="number(concat('0', @spc))"/></call-template>
    <call-template name="esc"><with-param name="s" select="translate(., '&#13;&#10;', '')"/></call-template>
  </template>

  <template match="TOKEN[@Name='_COMMENT']" mode="n">
    <choose>
      <when test="ancestor::TOKEN[@Name='_COMMENT']"><apply-templates select="SCRIPT"/></when>
      <otherwise>
        <text>{\cf4 \fs16 \u9702?}</text>
        <apply-templates select="SCRIPT"/>
        <text>{\cf4 \fs16 \u8226?}</text>
      </otherwise>
    </choose>
  </template>

  <template match="TOKEN" mode="n">
    <text>{</text><call-template name="cf"/><text>\fs16 \u9643?}{</text><call-template name="cf"/>
    <call-template name="esc"><with-param name="s" select="@Name"/></call-template>
    <text>}</text>
    <for-each select="SCRIPT">
      <text>{</text><for-each select=".."><call-template name="cf"/></for-each><text>\fs20 \u8249?}</text>
      <apply-templates select="."/>
      <text>{</text><for-each select=".."><call-template name="cf"/></for-each><text>\fs20 \u8250?}</text>
    </for-each>
    <text>{</text><call-template name="cf"/><text>\fs16 \u9642?}</text>
  </template>

  <!-- Colour of the current node: comment, built-in, token or plain text. -->
  <template name="cf">
    <text>\cf</text>
    <choose>
      <when test="ancestor-or-self::TOKEN[@Name='_COMMENT']">4</when>
      <when test="not(self::TOKEN)">1</when>
      <!-- BUILT-INS -->
      <otherwise>2</otherwise>
    </choose>
    <text> </text>
  </template>

  <template name="spaces">
    <param name="n"/>
    <if test="$n &gt; 0"><text> </text><call-template name="spaces"><with-param name="n" select="$n - 1"/></call-template></if>
  </template>

  <!-- Escapes the RTF special characters \ { } -->
  <template name="esc">
    <param name="s"/>
    <choose>
      <when test="contains($s, '\') or contains($s, '{') or contains($s, '}')">
        <variable name="c" select="substring(translate($s, translate($s, '\{}', ''), ''), 1, 1)"/>
        <value-of select="substring-before($s, $c)"/>
        <value-of select="concat('\', $c)"/>
        <call-template name="esc"><with-param name="s" select="substring-after($s, $c)"/></call-template>
      </when>
      <otherwise><value-of select="$s"/></otherwise>
    </choose>
  </template>
</stylesheet>
