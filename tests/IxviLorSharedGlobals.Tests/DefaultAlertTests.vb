Imports System.Xml
Imports IxviLor.SharedGlobals
Imports Xunit

''' <summary>018 reads a built-in alert it finds in no user config from GetDefaultAlertXML.</summary>
Public Class DefaultAlertTests

    <Fact>
    Public Sub ABuiltInAlertGivesItsTableAndAFilterTheEngineBuilds()
        Dim doc As New XmlDocument()
        doc.LoadXml(MIQuery.GetDefaultAlertXML("DefaultAlert1", True))
        Assert.Equal("MIILOC", doc.SelectSingleNode("/DefaultAlert1/exportedQuery/tableName").InnerText)
        Assert.NotNull(doc.DocumentElement("chart"))
        Dim engine As New MIQuery.MIQueryEngine("MIILOC", Nothing)
        For Each part As XmlNode In doc.SelectNodes("//filterParts/filterPart")
            Dim c As New MIQuery.FilterCriteria
            c.FromXml(part)
            Assert.True(engine.SetQueryFilter(c))
            engine.GetCriteriaList().Add(c)
        Next
        Assert.Equal("[qStk] < [minLvl]", engine.ConstructFilter())
        Assert.Null(MIQuery.GetDefaultAlertXML("CustomAlert1", True))
        Assert.Equal("[MIILOC].[custFld3]", engine.ConvertFieldToSQL("custFld3", Nothing))
        Assert.Equal("[MIITEM].[custFld3]", engine.ConvertFieldToSQL("itemId@MIITEM>custFld3", Nothing))
    End Sub

End Class
