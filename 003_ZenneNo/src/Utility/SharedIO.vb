' Saves objects to XML files with XmlSerializer and reads or writes the text of a single named
' element in a small XML document. The serializer pair needs the same Type on both sides, because
' the file carries only the element data. SimpleXmlDocumentWrite can first create a document
' holding only an empty root element, then loads it, updates the one element with the tag and
' saves the whole file again. SimpleXmlDocumentRead loads the file the same way and falls back to
' a default when the tag is absent. Each call opens and closes the file itself.
Imports System
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization

Namespace Utility

    ''' <summary>
    ''' 入出力処理を行うプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' インスタンスを生成する必要はありません。
    ''' このクラスのプロシージャはすべてClass名から直接呼ぶことが出来ます。
    ''' </remarks>
    Public Class SharedIO

#Region "Serialize"

        ''' <summary>
        ''' オブジェクトのインスタンスをXmlSerializeする。[Serialize]
        ''' </summary>
        ''' <param name="fname">書き込みファイル名</param>
        ''' <param name="stype">書き込みデータ型</param>
        ''' <param name="sobj">書き込みデータ</param>
        ''' <remarks>Shared関数</remarks>
        Public Shared Sub XmlSerialize(ByVal fname As String, ByVal stype As Type, ByVal sobj As Object)

            Dim src As New XmlSerializer(stype)

            ' FileMode.Create replaces an existing file or makes a new one, and Using closes the
            ' stream even when serialization throws.
            Using fs As New FileStream(fname, FileMode.Create)
                src.Serialize(fs, sobj)
            End Using

        End Sub

        ''' <summary>
        ''' XmlSerializeされたオブジェクトを指定した型にデシリアライズする。[Serialize]
        ''' </summary>
        ''' <param name="fname">書き込みファイル名</param>
        ''' <param name="stype">書き込みデータ型</param>
        ''' <remarks>Shared関数</remarks>
        Public Shared Function XmlDeSerialize(ByVal fname As String, ByVal stype As Type) As Object

            Dim src As New XmlSerializer(stype)

            ' Returning inside Using still disposes the stream after Deserialize finishes, and the
            ' caller casts the returned Object back to stype.
            Using fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
                Return src.Deserialize(fs)
            End Using

        End Function

#End Region

#Region "Xml"


        ''' <summary>
        ''' Xmlドキュメントからタグ値を取得する。
        ''' </summary>
        ''' <param name="xml">Xmlドキュメント名</param>
        ''' <param name="tag">取得するXmlノード名</param>
        ''' <param name="defValue">Xmlノードが存在しない場合にデフォルトとなる文字列</param>
        ''' <returns>Xmlノードに設定されている値</returns>
        ''' <remarks>Shared関数</remarks>
        Public Shared Function SimpleXmlDocumentRead(ByVal xml As String, ByVal tag As String, ByVal defValue As String) As String

            Dim xnd As XmlNodeList
            Dim xel As XmlElement

            Dim xdo As New XmlDocument
            ' Clearing XmlResolver keeps Load from fetching external resources, such as DTDs, that
            ' the file refers to.
            xdo.XmlResolver = Nothing
            xdo.Load(xml)

            xel = xdo.DocumentElement
            ' GetElementsByTagName matches at any depth, so the first match in document order is
            ' read when several elements share the tag.
            xnd = xel.GetElementsByTagName(tag)
            If xnd.Count = 0 Then
                Return defValue
            End If

            ' InnerText joins all the text under that element.
            Return xnd.Item(0).InnerText

        End Function

        ''' <summary>
        ''' Xmlドキュメントからタグ値を取得する。[defValue = NULL]
        ''' </summary>
        ''' <param name="xml">Xmlドキュメント名</param>
        ''' <param name="tag">取得するXmlノード名</param>
        ''' <returns>Xmlノードに設定されている値</returns>
        ''' <remarks>Shared関数</remarks>
        Public Shared Function SimpleXmlDocumentRead(ByVal xml As String, ByVal tag As String) As String
            ' Passing Nothing as the default means an absent tag yields Nothing.
            Return SimpleXmlDocumentRead(xml, tag, Nothing)
        End Function

        ''' <summary>
        ''' ドキュメントがなければ作成、XMLに値を書き込む
        ''' </summary>
        ''' <param name="xml">XMLドキュメント名</param>
        ''' <param name="tag">設定するタグ</param>
        ''' <param name="value">書き込む値</param>
        ''' <param name="isFileCreate">ドキュメントファイル生成可否</param>
        ''' <param name="isTagCreate">タグがない場合に新規に作成するか</param>
        Public Shared Sub SimpleXmlDocumentWrite(ByVal xml As String, ByVal tag As String, ByVal value As String, ByVal isFileCreate As Boolean, ByVal isTagCreate As Boolean)

            ' Only when creation is allowed and the file is missing is a UTF-8 document with an
            ' empty root written. An existing file is left as it is.
            If isFileCreate AndAlso Not File.Exists(xml) Then
                Dim sb As New StringBuilder
                sb.Append("<?xml version='1.0'?>").AppendLine()
                sb.Append("<root>").AppendLine()
                sb.Append("</root>")
                Dim x As New XmlDocument
                x.LoadXml(sb.ToString())
                Using xw As New XmlTextWriter(xml, System.Text.Encoding.GetEncoding("utf-8"))
                    x.Save(xw)
                End Using
            End If

            'XMLファイルを開く
            Dim xdo As New XmlDocument
            xdo.XmlResolver = Nothing
            xdo.Load(xml)

            'タグ値を取得し、書き込む
            Dim xel As XmlElement = xdo.DocumentElement
            Dim xnd As XmlNodeList = xel.GetElementsByTagName(tag)
            ' The tag must name exactly one element, and two or more raise BaseException instead
            ' of updating one of them.
            If xnd.Count >= 2 Then
                Dim sb As New StringBuilder
                sb.Append("SharedIO.SimpleXmlDocumentWriteでエラーが発生しました。").AppendLine()
                sb.Append("指定されたタグが複数存在します。")
                Throw New Exceptions.BaseException(sb.ToString, False)
            ElseIf xnd.Count = 0 Then
                If Not isTagCreate Then
                    Dim sb As New StringBuilder
                    sb.Append("SharedIO.SimpleXmlDocumentWriteでエラーが発生しました。").AppendLine()
                    sb.Append("指定されたタグが見つかりません。")
                    Throw New Exceptions.BaseException(sb.ToString, False)
                Else
                    ' The new element goes directly under the root, and the list is fetched again
                    ' so that Item(0) refers to it.
                    xel.AppendChild(xdo.CreateElement(tag))
                    xnd = xel.GetElementsByTagName(tag)
                End If
            End If

            ' Setting InnerText replaces all the element's children with a single text value.
            xnd.Item(0).InnerText = value


            'XMLファイルを保存する
            xdo.Save(xml)
        End Sub

        ''' <summary>
        ''' ドキュメントがなければ作成、XMLに値を書き込む
        ''' </summary>
        ''' <param name="xml">XMLドキュメント名</param>
        ''' <param name="tag">設定するタグ</param>
        ''' <param name="value">書き込む値</param>
        Public Shared Sub SimpleXmlDocumentWrite(ByVal xml As String, _
                                                 ByVal tag As String, _
                                                 ByVal value As String)
            ' With both flags False, the file and the tag must already exist. Load fails on a
            ' missing file, and a missing tag raises BaseException.
            SimpleXmlDocumentWrite(xml, tag, value, False, False)
        End Sub


#End Region

    End Class


End Namespace
