' Loads an XML file into an in-memory XPath document when constructed, then looks up element
' content by element name and id attribute.
Imports System.Xml
Imports System.Xml.XPath

Namespace IO

    Public Class XmlReader
        Implements IDisposable

        Private _xmlNavi As XPathNavigator

        Public Sub New(ByVal fpath As String)
            ' DTDs are parsed, but with no XmlResolver no external resources are fetched.
            Dim settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Parse, .XmlResolver = Nothing}
            Using rd As System.Xml.XmlReader = System.Xml.XmlReader.Create(fpath, settings)
                Dim xmldoc As New XPathDocument(rd)
                Me._xmlNavi = xmldoc.CreateNavigator
            End Using
        End Sub

        Public Function GetNodeValue(ByVal node As String, ByVal id As String) As String
            ' Only the first match is used; if nothing matches, an empty string is returned.
            Dim xpathItr As XPathNodeIterator = CType(Me._xmlNavi.Evaluate("//" & node & "[@id='" & id & "']"), XPathNodeIterator)
            If xpathItr.MoveNext Then
                Return xpathItr.Current.InnerXml
            End If
            Return ""
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Me._xmlNavi = Nothing
        End Sub
    End Class

End Namespace
