' IsybauSchaden.readFile, the work behind the licence check, reads the file named by pFileName.
Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class IsybauSchadenTests

    <Fact>
    Public Sub ReadFileDeserializesAnIsybauFileAndThrowsOnAnyOther()
        Dim dir As String = Path.Combine(Path.GetTempPath, "j13_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim m As New AcScriptObjects__Civil_IsybauSchaden
            ' pFileName is the author's fixed path, a Private field: point it at the test's file.
            Dim fileName As FieldInfo = m.GetType.GetField("pFileName", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim xml As String = Path.Combine(dir, "isybau.xml")
            File.WriteAllText(xml, IsybauXmlTests.Doc)
            fileName.SetValue(m, xml)
            m.readFile()
            ' The author's path names an .xsd: a schema is no Identifikation, and the deserializer refuses it.
            Dim xsd As String = Path.Combine(dir, "isybau2013.xsd")
            File.WriteAllText(xsd, "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" targetNamespace=""" & IsybauXmlTests.Ns & """/>")
            fileName.SetValue(m, xsd)
            Dim ex As InvalidOperationException = Assert.Throws(Of InvalidOperationException)(Sub() m.readFile())
            Assert.Contains("schema", ex.InnerException.Message)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
