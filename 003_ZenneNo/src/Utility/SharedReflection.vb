Imports System
Imports System.Data
Imports System.Reflection
Imports System.Collections
Imports ZenneNo.Interfaces


Namespace Utility

    ''' <summary>
    ''' リフレクション処理を行うプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' インスタンスを生成する必要はありません。
    ''' このクラスのプロシージャはすべてClass名から直接呼ぶことが出来ます。
    ''' </remarks>
    Public Class SharedReflection

        ''' <summary>指定されたオブジェクトより、指定されたプロパティ情報を返却します。</summary>
        ''' <param name="src">取得を行うオブジェクト</param>
        ''' <param name="proName">取得するプロパティ名</param>
        ''' <returns>プロパティ情報格納オブジェクト</returns>
        Public Shared Function GetProperty(ByVal src As Object, ByVal proName As String) As Object
            Return SharedReflection.GetProperty(src, proName, Nothing)
        End Function

        ''' <summary>指定されたオブジェクトより、指定されたプロパティ情報を返却します。</summary>
        ''' <param name="src">取得を行うオブジェクト</param>
        ''' <param name="proName">取得するプロパティ名</param>
        ''' <param name="index">インデクサのパラメータ</param>
        Public Shared Function GetProperty(ByVal src As Object, ByVal proName As String, ByVal index() As Object) As Object
            ' The lookup is by exact, case-sensitive public property name. An unknown name leaves
            ' pro as Nothing and the next line throws.
            Dim pro As PropertyInfo = src.GetType.GetProperty(proName)
            ' Pass Nothing as index for an ordinary property; an indexer needs its parameters.
            Return pro.GetValue(src, index)
        End Function

        ''' <summary>指定されたオブジェクトより、指定されたプロパティ情報を設定します。</summary>
        ''' <param name="src">設定を行うオブジェクト</param>
        ''' <param name="proName">設定するプロパティ名</param>
        ''' <param name="value">設定する値</param>
        ''' <remarks>
        ''' インデクサにパラメータを設定する場合、NULLで設定します
        ''' </remarks>
        Public Shared Sub SetProperty(ByVal src As Object, ByVal proName As String, ByVal value As Object)
            SharedReflection.SetProperty(src, proName, value, Nothing)
        End Sub

        ''' <summary>指定されたオブジェクトより、指定されたプロパティ情報を設定します。</summary>
        ''' <param name="src">設定を行うオブジェクト</param>
        ''' <param name="proName">設定するプロパティ名</param>
        ''' <param name="value">設定する値</param>
        ''' <param name="index">インデクサのパラメータ</param>
        Public Shared Sub SetProperty(ByVal src As Object, ByVal proName As String, ByVal value As Object, ByVal index() As Object)
            Dim pro As PropertyInfo = src.GetType.GetProperty(proName)
            pro.SetValue(src, value, index)
        End Sub

        ''' <summary>指定されたリストに、指定されたプロパティを検索し、同値があれば取得します。</summary>
        ''' <param name="list">検索を行うオブジェクト内のリスト</param>
        ''' <param name="name">比較プロパティ名</param>
        ''' <param name="find">見つけるオブジェクト</param>
        ''' <returns>同値が存在する場合True</returns>
        ''' <remarks>指定されたリストのオブジェクトのプロパティ生成は可能な限り同一性クラスを対象とすること。</remarks>
        Public Shared Function IsListKey(ByVal list As System.Collections.IEnumerable, ByVal name As String, ByVal find As Object) As Boolean

            Dim obj As Object
            Dim pro As PropertyInfo = Nothing

            For Each obj In list
                ' The PropertyInfo is taken from the first element and reused for every element.
                ' All elements must therefore share the type that declares the property, or
                ' GetValue throws.
                If pro Is Nothing Then pro = obj.GetType.GetProperty(name)
                ' Values are compared with the shared Object.Equals, so a Nothing value matches only
                ' a Nothing find. Boxed values of different types, such as Integer 1 and Long 1, are
                ' not equal.
                If Object.Equals(pro.GetValue(obj, Nothing), find) Then
                    Return True
                End If
            Next

            ' An empty list, or one with no matching value, returns False.
            Return False

        End Function

    End Class


End Namespace
