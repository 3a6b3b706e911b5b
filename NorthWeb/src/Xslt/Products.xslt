<?xml version="1.0"?>
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" />
  <xsl:template match="/">
    <table border="1">
      <tr><th>ProductID</th><th>ProductName</th><th>UnitPrice</th><th>UnitsInStock</th><th>UnitsOnOrder</th></tr>
      <xsl:for-each select="ROOT/Products">
        <tr>
          <td><xsl:value-of select="@ProductID" /></td>
          <td><xsl:value-of select="@ProductName" /></td>
          <td><xsl:value-of select="@UnitPrice" /></td>
          <td><xsl:value-of select="@UnitsInStock" /></td>
          <td><xsl:value-of select="@UnitsOnOrder" /></td>
        </tr>
      </xsl:for-each>
    </table>
  </xsl:template>
</xsl:stylesheet>
