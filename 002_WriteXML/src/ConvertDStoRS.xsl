<?xml version="1.0"?>
<!-- Turns a DataSet's XML, written with its schema, into an ADO persisted recordset. Each table of
     the DataSet becomes an s:ElementType of its name, and each row a z: element of that name with its
     columns as attributes. The parameter catalog is the database the rows came from. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
    xmlns:xs="http://www.w3.org/2001/XMLSchema" xmlns:msdata="urn:schemas-microsoft-com:xml-msdata"
    xmlns:s="uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882" xmlns:dt="uuid:C2F41010-65B3-11d1-A29F-00AA00C14882"
    xmlns:rs="urn:schemas-microsoft-com:rowset" xmlns:z="#RowsetSchema" exclude-result-prefixes="xs msdata">
  <xsl:output method="xml" indent="yes"/>
  <xsl:param name="catalog"/>
  <xsl:variable name="schema" select="/*/xs:schema"/>

  <xsl:template match="/">
    <xml>
      <s:Schema id="RowsetSchema">
        <xsl:for-each select="$schema/xs:element[@msdata:IsDataSet='true']/xs:complexType/xs:choice/xs:element">
          <xsl:variable name="table" select="@name"/>
          <xsl:variable name="key" select="$schema//xs:unique[@msdata:PrimaryKey='true'][xs:selector/@xpath=concat('.//', $table)]/xs:field/@xpath"/>
          <s:ElementType name="{$table}" content="eltOnly">
            <xsl:for-each select="xs:complexType/xs:sequence/xs:element">
              <s:AttributeType name="{@name}" rs:number="{position()}" rs:basecatalog="{$catalog}" rs:basetable="{$table}" rs:basecolumn="{@name}">
                <xsl:if test="$key = @name">
                  <xsl:attribute name="rs:keycolumn">true</xsl:attribute>
                </xsl:if>
                <s:datatype dt:type="{substring-after(@type | .//xs:restriction/@base, ':')}" rs:maybenull="{@minOccurs = '0'}">
                  <xsl:if test=".//xs:maxLength">
                    <xsl:attribute name="dt:maxLength"><xsl:value-of select=".//xs:maxLength/@value"/></xsl:attribute>
                  </xsl:if>
                </s:datatype>
              </s:AttributeType>
            </xsl:for-each>
            <s:extends type="rs:rowbase"/>
          </s:ElementType>
        </xsl:for-each>
      </s:Schema>
      <rs:data>
        <xsl:for-each select="/*/*[not(self::xs:schema)]">
          <xsl:element name="z:{local-name()}">
            <xsl:for-each select="*">
              <xsl:attribute name="{local-name()}"><xsl:value-of select="."/></xsl:attribute>
            </xsl:for-each>
          </xsl:element>
        </xsl:for-each>
      </rs:data>
    </xml>
  </xsl:template>
</xsl:stylesheet>
