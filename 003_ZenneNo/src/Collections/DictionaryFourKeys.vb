' Stores values under a path of four keys by nesting four Dictionary levels, one per key, inside a
' single outer dictionary. Add walks down the levels and creates each missing inner dictionary
' before it inserts the value at the fourth level. The indexers and ContainsKey overloads follow
' the same path one level at a time, for one to four keys. The indexers hand back the inner
' dictionaries themselves, so callers can change everything below a given prefix directly. The
' count methods walk the levels and sum Count at the depth each one asks for.
Namespace Collections
    ''' <summary>
    ''' 四主键 的 泛型 Dictionary.
    ''' </summary>
    ''' <typeparam name="TKeyOne">第一主键类型</typeparam>
    ''' <typeparam name="TKeyTwo">第二主键类型</typeparam>
    ''' <typeparam name="TKeyThree">第三主键类型</typeparam>
    ''' <typeparam name="TKeyFour">第四主键类型</typeparam>
    ''' <typeparam name="TValue">值的类型</typeparam>
    Public Class DictionaryFourKeys(Of TKeyOne, TKeyTwo, TKeyThree, TKeyFour, TValue)

        ''' <summary>
        ''' Owns every level of the structure, and a value's full key is the path keyOne, keyTwo,
        ''' keyThree, keyFour. Add only creates an inner dictionary together with an entry below it.
        ''' The indexer setters, however, can store empty dictionaries or Nothing at any level, and
        ''' the count methods then read those as they are.
        ''' </summary>
        Private _myDictionary As New Dictionary(Of TKeyOne, Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue))))

        ''' <summary>
        ''' 第一主键的索引器。
        ''' </summary>
        ''' <value>第一主键</value>
        ''' <returns>具有三个主键的字典</returns>
        Default Public Property Item(ByVal keyOne As TKeyOne) As Dictionary( _
            Of TKeyTwo, Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue)))
            Get
                ' A missing keyOne throws KeyNotFoundException. The returned dictionary is the
                ' stored instance, so adding to it changes this collection.
                Return _myDictionary(keyOne)
            End Get
            Set(ByVal value As Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue))))
                ' Adds keyOne if it is absent, or replaces its whole subtree and drops every value
                ' stored below it.
                _myDictionary(keyOne) = value
            End Set
        End Property

        ''' <summary>
        ''' 前两个主键索引器。
        ''' </summary>
        ''' <value>第一主键，第二主键</value>
        ''' <returns>具有两个主键的字典</returns>
        Public Default Property Item( _
            ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo) As Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue))
            Get
                ' Each level is looked up in turn, so a missing keyOne or keyTwo throws
                ' KeyNotFoundException.
                Return _myDictionary(keyOne)(keyTwo)
            End Get
            Set(ByVal value As Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue)))
                ' keyOne must already exist because its level is read first; only the keyTwo entry
                ' is added or replaced.
                _myDictionary(keyOne)(keyTwo) = value
            End Set
        End Property

        ''' <summary>
        ''' 前三个主键索引器。
        ''' </summary>
        ''' <value>第一主键，第二主键，第三主键</value>
        ''' <returns>具有一个主键的字典</returns>
        Public Default Property Item(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree) As _
            Dictionary(Of TKeyFour, TValue)
            Get
                Return _myDictionary(keyOne)(keyTwo)(keyThree)
            End Get
            Set(ByVal value As Dictionary(Of TKeyFour, TValue))
                ' The first two keys must already exist; the keyThree entry is added or
                ' overwritten.
                _myDictionary(keyOne)(keyTwo)(keyThree) = value
            End Set
        End Property

        ''' <summary>
        ''' 四个主键索引器。
        ''' </summary>
        ''' <value>第一主键，第二主键，第三主键，第四主键</value>
        ''' <returns>TValue</returns>
        Public Default Property Item( _
            ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree, ByVal keyFour As TKeyFour) As _
            TValue
            Get
                ' Throws KeyNotFoundException if any of the four keys is missing on the path, so
                ' the four-key ContainsKey can be used to test first.
                Return _myDictionary(keyOne)(keyTwo)(keyThree)(keyFour)
            End Get
            Set(ByVal value As TValue)
                ' Unlike Add, this overwrites an existing value, but it does not create levels:
                ' keyOne, keyTwo and keyThree must already exist.
                _myDictionary(keyOne)(keyTwo)(keyThree)(keyFour) = value
            End Set
        End Property

        ''' <summary>
        ''' 添加键值。
        ''' </summary>
        ''' <param name="keyOne">第一个主键</param>
        ''' <param name="keyTwo">第二个主键</param>
        ''' <param name="keyThree">第三个主键</param>
        ''' <param name="keyFour">第四个主键</param>
        ''' <param name="value">键值，可以为空。</param>
        Public Sub Add(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree, _
            ByVal keyFour As TKeyFour, ByVal value As TValue)

            ' Each branch finds the deepest level that already exists and creates the missing ones
            ' below it, so afterwards the whole path to the value exists. When all four keys
            ' already exist, the final Add meets a duplicate key and Dictionary.Add throws
            ' ArgumentException, leaving the old value in place.
            With _myDictionary
                If Not .ContainsKey(keyOne) Then

                    ' 键一不存在
                    .Add(keyOne, New Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue))))
                    ' The level above was just created empty, so these chained Adds cannot collide
                    ' with an existing key.
                    .Item(keyOne).Add(keyTwo, New Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue)))
                    .Item(keyOne).Item(keyTwo).Add(keyThree, New Dictionary(Of TKeyFour, TValue))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Add(keyFour, value)

                Else
                    ' 键一存在
                    If Not .Item(keyOne).ContainsKey(keyTwo) Then

                        ' 键二不存在
                        .Item(keyOne).Add(keyTwo, New Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue)))
                        ' keyTwo was just found absent, so the levels created here start empty and
                        ' the Adds below cannot collide.
                        .Item(keyOne).Item(keyTwo).Add(keyThree, New Dictionary(Of TKeyFour, TValue))
                        .Item(keyOne).Item(keyTwo).Item(keyThree).Add(keyFour, value)

                    Else
                        ' 键二存在
                        If Not .Item(keyOne).Item(keyTwo).ContainsKey(keyThree) Then
                            ' 三不存在
                            .Item(keyOne).Item(keyTwo).Add(keyThree, New Dictionary(Of TKeyFour, TValue))
                            ' The keyThree dictionary was just created, so adding keyFour here
                            ' cannot throw for a duplicate.
                            .Item(keyOne).Item(keyTwo).Item(keyThree).Add(keyFour, value)

                        Else
                            ' 三存在
                            If Not .Item(keyOne).Item(keyTwo).Item(keyThree).ContainsKey(keyFour) Then
                                ' 四不存在
                                .Item(keyOne).Item(keyTwo).Item(keyThree).Add(keyFour, value)
                            Else
                                ' 四存在
                                .Item(keyOne).Item(keyTwo).Item(keyThree).Add(keyFour, value)
                            End If
                        End If
                    End If
                End If
            End With

        End Sub

        ''' <summary>
        ''' 是否包含主键。
        ''' </summary>
        ''' <param name="keyOne">第一主键</param>
        ''' <returns>存在返回True。反之，返回False。</returns>
        Public Function ContainsKey(ByVal keyOne As TKeyOne) As Boolean
            ' Checks only the first level, so a keyOne whose inner dictionary is empty still
            ' returns True.
            If _myDictionary.ContainsKey(keyOne) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' 是否包含主键。
        ''' </summary>
        ''' <param name="keyOne">第一主键</param>
        ''' <param name="keyTwo">第二主键</param>
        ''' <returns>存在返回True。反之，返回False。</returns>
        Public Function ContainsKey(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo) As Boolean
            ' Each level is tested before the next is read, so a missing outer key returns False
            ' instead of throwing as the indexer would.
            If _myDictionary.ContainsKey(keyOne) Then
                If _myDictionary.Item(keyOne).ContainsKey(keyTwo) Then
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' 是否包含主键。
        ''' </summary>
        ''' <param name="keyOne">第一主键</param>
        ''' <param name="keyTwo">第二主键</param>
        ''' <param name="keyThree">第三主键</param>
        ''' <returns>存在返回True。反之，返回False。</returns>
        Public Function ContainsKey(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, _
            ByVal keyThree As TKeyThree) As Boolean
            If _myDictionary.ContainsKey(keyOne) Then
                If _myDictionary.Item(keyOne).ContainsKey(keyTwo) Then
                    If _myDictionary.Item(keyOne).Item(keyTwo).ContainsKey(keyThree) Then
                        Return True
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' 是否包含主键。
        ''' </summary>
        ''' <param name="keyOne">第一主键</param>
        ''' <param name="keyTwo">第二主键</param>
        ''' <param name="keyThree">第三主键</param>
        ''' <param name="keyFour">第四主键</param>
        ''' <returns>存在返回True。反之，返回False。</returns>
        Public Function ContainsKey(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree, _
            ByVal keyFour As TKeyFour) As Boolean
            ' Returns True only when the full four-key path exists; this is the test to run before
            ' reading through the four-key indexer.
            If _myDictionary.ContainsKey(keyOne) Then
                If _myDictionary.Item(keyOne).ContainsKey(keyTwo) Then
                    If _myDictionary.Item(keyOne).Item(keyTwo).ContainsKey(keyThree) Then
                        If _myDictionary.Item(keyOne).Item(keyTwo).Item(keyThree).ContainsKey(keyFour) Then
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' 元素个数。
        ''' </summary>
        ''' <returns>返回键值的个数。</returns>
        ''' <remarks>每个主键包含的个数不同。</remarks>
        Public Function CountAll() As Integer
            ' Counts stored values, not keys, by summing the fourth-level Count under every
            ' keyOne, keyTwo, keyThree path. For example, path A/B/C holding 2 values and A/B/D
            ' holding 1 gives 3, and an empty structure gives 0.
            Dim count As Integer = 0
            Dim dic2 As Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue)))
            Dim dic3 As Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue))
            Dim dic4 As Dictionary(Of TKeyFour, TValue)

            For Each keyOne As TKeyOne In _myDictionary.Keys
                ' A level set to Nothing through an indexer setter makes these loops throw
                ' NullReferenceException.
                dic2 = _myDictionary.Item(keyOne)
                For Each keyTwo As TKeyTwo In dic2.Keys
                    dic3 = dic2.Item(keyTwo)
                    For Each keyThree As TKeyThree In dic3.Keys
                        dic4 = dic3.Item(keyThree)
                        count += dic4.Count
                    Next
                Next
            Next

            Return count
        End Function

        ''' <summary>
        ''' 第一主键元素个数。
        ''' </summary>
        ''' <returns>返回第一主键的个数。</returns>
        ''' <remarks>同样为第二主键的个数。第三主键要遍历。</remarks>
        Public Function CountOne() As Integer
            ' Counts first-level keys only, including keys whose inner dictionary is empty.
            Return _myDictionary.Count
        End Function

        ''' <summary>
        ''' 第二主键与第一主键之和。
        ''' </summary>
        ''' <returns>返回第二主键的个数。</returns>
        ''' <remarks>第三主键要遍历。</remarks>
        Public Function CountTow() As Integer
            Dim count As Integer = 0
            Dim dic2 As Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue)))

            ' Sums the keyTwo entries under each keyOne. With keyOne X holding 2 keyTwo entries
            ' and Y holding 3, the result is 5, and the first-level keys themselves are not added
            ' in.
            For Each keyOne As TKeyOne In _myDictionary.Keys
                dic2 = _myDictionary.Item(keyOne)
                count += dic2.Count
            Next
            Return count
        End Function

        ''' <summary>
        ''' 第三主键与前面主键之和。
        ''' </summary>
        ''' <returns>返回第三主键的个数。</returns>
        Public Function CountThree() As Integer
            Dim count As Integer = 0
            Dim dic2 As Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue)))
            Dim dic3 As Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, TValue))

            ' Counts distinct keyOne, keyTwo, keyThree paths. A path whose fourth-level dictionary
            ' is empty still counts as one here but adds 0 in CountAll.
            For Each keyOne As TKeyOne In _myDictionary.Keys
                dic2 = _myDictionary.Item(keyOne)
                For Each keyTwo As TKeyTwo In dic2.Keys
                    dic3 = dic2.Item(keyTwo)
                    count += dic3.Count
                Next
            Next

            Return count
        End Function
    End Class
End Namespace
