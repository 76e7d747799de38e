<?xml version="1.0" encoding="utf-8"?>
<!-- Local cache 1.0.0.0 to 1.1.0.0: everything is copied, and the Version element is raised. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="@*|node()">
    <xsl:copy>
      <xsl:apply-templates select="@*|node()"/>
    </xsl:copy>
  </xsl:template>
  <xsl:template match="*[local-name()='Version'][.='1.0.0.0']">
    <xsl:copy>
      <xsl:apply-templates select="@*"/>
      <xsl:text>1.1.0.0</xsl:text>
    </xsl:copy>
  </xsl:template>
</xsl:stylesheet>
