Imports System.Globalization
Imports System.Threading

Public Class XmlElementTests
    <Fact>
    Public Sub ElementsAreCultureInvariantAndHoldOnlyCharactersXmlAllows()
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Using ms As New MemoryStream
                Using writer As Xml.XmlWriter = SharedCode.NewWriter(ms)
                    writer.WriteStartElement("Spectrum")
                    writer.WriteXMLElement("Frequency", 14025.5)
                    writer.WriteXMLElement("Time", #3/1/2024 12:30:00 PM#)
                    writer.WriteXMLElement("DLLName", "Ext" & ChrW(1) & "IO_Дуо" & ChrW(&HFFFE))
                    writer.WriteEndElement()
                End Using
                Dim doc As Xml.Linq.XDocument = Xml.Linq.XDocument.Parse(Text.Encoding.UTF8.GetString(ms.ToArray()))
                Assert.Equal("14025.5", doc.Root.Element("Frequency").Value)
                Assert.Equal("2024-03-01 12:30:00", doc.Root.Element("Time").Value)
                Assert.Equal("ExtIO_Дуо", doc.Root.Element("DLLName").Value)
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
