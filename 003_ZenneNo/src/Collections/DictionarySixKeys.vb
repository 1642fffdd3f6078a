' Stores values under a path of six keys as six nested generic Dictionary levels: each key picks
' the next inner dictionary, and the sixth key picks the value. Add builds any missing inner
' levels along the path before inserting. The indexers read or replace a whole branch or a single
' value, but they expect every level above the target to exist already. ContainsKey walks the same
' path one level at a time and stops at the first missing key. The Count functions walk all
' branches to count how many distinct key paths exist at each depth.
Namespace Collections
    Public Class DictionarySixKeys(Of TKeyOne, TKeyTwo, TKeyThree, TKeyFour, TKeyFive, TKeySix, TValue)
        ''' <summary>
        ''' Root of the nested levels: its keys are the first keys, and each level's value is the
        ''' dictionary for the next key, down to the level whose values are TValue. It is created
        ''' once with the instance and never reassigned here, so every member works on the same
        ''' tree.
        ''' </summary>
        Dim _myDictionary As New Dictionary(Of TKeyOne, Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue))))))

#Region "Indexer"

        ''' <summary>
        ''' Returns or replaces the entire branch under keyOne. Reading an absent key throws
        ''' KeyNotFoundException. Assigning adds or overwrites the branch and stores the given
        ''' dictionary object itself, so later edits made through the caller's reference show up
        ''' here too.
        ''' </summary>
        Default Public Property Item(ByVal keyOne As TKeyOne) As Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue)))))
            Get
                Return _myDictionary(keyOne)
            End Get
            Set(ByVal value As Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue))))))
                _myDictionary(keyOne) = value
            End Set
        End Property
        ''' <summary>
        ''' Each deeper overload indexes one more level per extra key. On read, any missing key
        ''' along the path throws KeyNotFoundException. On write, only the last key may be new (it
        ''' is added or overwritten); every key before it must already exist, or the lookup throws
        ''' first.
        ''' </summary>
        Default Public Property Item(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo) As Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue))))
            Get
                Return _myDictionary(keyOne)(keyTwo)
            End Get
            Set(ByVal value As Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue)))))
                _myDictionary(keyOne)(keyTwo) = value
            End Set
        End Property
        Default Public Property Item(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree) As Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue)))
            Get
                Return _myDictionary(keyOne)(keyTwo)(keyThree)
            End Get
            Set(ByVal value As Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue))))
                _myDictionary(keyOne)(keyTwo)(keyThree) = value
            End Set
        End Property
        Default Public Property Item(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree, ByVal keyFour As TKeyFour) As Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue))
            Get
                Return _myDictionary(keyOne)(keyTwo)(keyThree)(keyFour)
            End Get
            Set(ByVal value As Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue)))
                _myDictionary(keyOne)(keyTwo)(keyThree)(keyFour) = value
            End Set
        End Property
        Default Public Property Item(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree, ByVal keyFour As TKeyFour, ByVal keyFive As TKeyFive) As Dictionary(Of TKeySix, TValue)
            Get
                Return _myDictionary(keyOne)(keyTwo)(keyThree)(keyFour)(keyFive)
            End Get
            Set(ByVal value As Dictionary(Of TKeySix, TValue))
                _myDictionary(keyOne)(keyTwo)(keyThree)(keyFour)(keyFive) = value
            End Set
        End Property
        ''' <summary>
        ''' Reads or sets a single value by all six keys. Unlike Add, the setter overwrites an
        ''' existing value without error, but it cannot create levels. Example: with path
        ''' (a,b,c,d,e) present, Item(a,b,c,d,e,x) = v adds x, whereas Item(a,b,z,d,e,x) = v throws
        ''' KeyNotFoundException at the third level.
        ''' </summary>
        Default Public Property Item(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree, ByVal keyFour As TKeyFour, ByVal keyFive As TKeyFive, ByVal keySix As TKeySix) As TValue
            Get
                Return _myDictionary(keyOne)(keyTwo)(keyThree)(keyFour)(keyFive)(keySix)
            End Get
            Set(ByVal value As TValue)
                _myDictionary(keyOne)(keyTwo)(keyThree)(keyFour)(keyFive)(keySix) = value
            End Set
        End Property

#End Region

#Region "Add"
        ''' <summary>
        ''' Inserts value at the six-key path, creating inner dictionaries for every level from the
        ''' first missing key downwards. The If chain tests levels top-down, so each branch can rely
        ''' on all keys above the one it tests being present. Example: with (a,b,c,d,e,f) stored,
        ''' Add(a,b,X,d,e,f,v) fails the third-level test, so the keyThree branch creates X and the
        ''' levels below it before adding f.
        ''' </summary>
        Sub Add(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree, ByVal keyFour As TKeyFour, ByVal keyFive As TKeyFive, ByVal keySix As TKeySix, ByVal value As TValue)
            With _myDictionary
                ' A new first key means no level below it exists yet, so the whole chain is built
                ' from scratch.
                If Not .ContainsKey(keyOne) Then
                    .Add(keyOne, New Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue))))))
                    .Item(keyOne).Add(keyTwo, New Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue)))))
                    .Item(keyOne).Item(keyTwo).Add(keyThree, New Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue))))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Add(keyFour, New Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue)))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Add(keyFive, New Dictionary(Of TKeySix, TValue))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Item(keyFive).Add(keySix, value)
                ElseIf Not .Item(keyOne).ContainsKey(keyTwo) Then
                    .Item(keyOne).Add(keyTwo, New Dictionary(Of TKeyThree, Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue)))))
                    .Item(keyOne).Item(keyTwo).Add(keyThree, New Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue))))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Add(keyFour, New Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue)))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Add(keyFive, New Dictionary(Of TKeySix, TValue))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Item(keyFive).Add(keySix, value)
                ElseIf Not .Item(keyOne).Item(keyTwo).ContainsKey(keyThree) Then
                    .Item(keyOne).Item(keyTwo).Add(keyThree, New Dictionary(Of TKeyFour, Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue))))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Add(keyFour, New Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue)))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Add(keyFive, New Dictionary(Of TKeySix, TValue))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Item(keyFive).Add(keySix, value)
                ElseIf Not .Item(keyOne).Item(keyTwo).Item(keyThree).ContainsKey(keyFour) Then
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Add(keyFour, New Dictionary(Of TKeyFive, Dictionary(Of TKeySix, TValue)))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Add(keyFive, New Dictionary(Of TKeySix, TValue))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Item(keyFive).Add(keySix, value)
                ElseIf Not .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).ContainsKey(keyFive) Then
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Add(keyFive, New Dictionary(Of TKeySix, TValue))
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Item(keyFive).Add(keySix, value)
                Else
                    .Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Item(keyFive).Add(keySix, value)
                End If
            End With
        End Sub
#End Region

#Region "Contains"
        Function ContainsKey(ByVal keyOne As TKeyOne) As Boolean
            Return _myDictionary.ContainsKey(keyOne)
        End Function

        ''' <summary>
        ''' Each ContainsKey overload tests whether the given key prefix is a present path. It
        ''' checks one level at a time and returns False at the first absent key, so, unlike the
        ''' indexers, it does not throw KeyNotFoundException for a partial path.
        ''' </summary>
        Function ContainsKey(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo) As Boolean
            If Not _myDictionary.ContainsKey(keyOne) Then Return False
            Return _myDictionary.Item(keyOne).ContainsKey(keyTwo)
        End Function

        Function ContainsKey(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree) As Boolean
            If Not _myDictionary.ContainsKey(keyOne) Then Return False
            If Not _myDictionary.Item(keyOne).ContainsKey(keyTwo) Then Return False
            Return _myDictionary.Item(keyOne).Item(keyTwo).ContainsKey(keyThree)
        End Function

        Function ContainsKey(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree, ByVal keyFour As TKeyFour) As Boolean
            If Not _myDictionary.ContainsKey(keyOne) Then Return False
            If Not _myDictionary.Item(keyOne).ContainsKey(keyTwo) Then Return False
            If Not _myDictionary.Item(keyOne).Item(keyTwo).ContainsKey(keyThree) Then Return False
            Return _myDictionary.Item(keyOne).Item(keyTwo).Item(keyThree).ContainsKey(keyFour)
        End Function

        Function ContainsKey(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree, ByVal keyFour As TKeyFour, ByVal keyFive As TKeyFive) As Boolean
            If Not _myDictionary.ContainsKey(keyOne) Then Return False
            If Not _myDictionary.Item(keyOne).ContainsKey(keyTwo) Then Return False
            If Not _myDictionary.Item(keyOne).Item(keyTwo).ContainsKey(keyThree) Then Return False
            If Not _myDictionary.Item(keyOne).Item(keyTwo).Item(keyThree).ContainsKey(keyFour) Then Return False
            Return _myDictionary.Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).ContainsKey(keyFive)
        End Function

        ''' <summary>
        ''' A Nothing key of a reference type makes Dictionary.ContainsKey throw
        ''' ArgumentNullException rather than return False.
        ''' </summary>
        Function ContainsKey(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree, ByVal keyFour As TKeyFour, ByVal keyFive As TKeyFive, ByVal keySix As TKeySix) As Boolean
            If Not _myDictionary.ContainsKey(keyOne) Then Return False
            If Not _myDictionary.Item(keyOne).ContainsKey(keyTwo) Then Return False
            If Not _myDictionary.Item(keyOne).Item(keyTwo).ContainsKey(keyThree) Then Return False
            If Not _myDictionary.Item(keyOne).Item(keyTwo).Item(keyThree).ContainsKey(keyFour) Then Return False
            If Not _myDictionary.Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).ContainsKey(keyFive) Then Return False
            Return _myDictionary.Item(keyOne).Item(keyTwo).Item(keyThree).Item(keyFour).Item(keyFive).ContainsKey(keySix)
        End Function

#End Region

#Region "Count"
        ''' <summary>
        ''' Counts every stored value, that is, every complete six-key path, by walking all levels
        ''' and adding up the sizes of the innermost dictionaries. Branches left empty at any depth,
        ''' such as after assigning an empty dictionary through an indexer, add nothing. Example:
        ''' paths (a,b,c,d,e,f1), (a,b,c,d,e,f2) and (a,b,c,d,e2,f) give 3.
        ''' </summary>
        Function CountAll() As Integer
            Dim c As Integer = 0
            With _myDictionary
                For Each k1 As TKeyOne In .Keys
                    ' Each nested With rebinds the leading dot to the dictionary of the current
                    ' level, so .Keys and .Item below it refer to that level rather than to
                    ' _myDictionary.
                    With .Item(k1)
                        For Each k2 As TKeyTwo In .Keys
                            With .Item(k2)
                                For Each k3 As TKeyThree In .Keys
                                    With .Item(k3)
                                        For Each k4 As TKeyFour In .Keys
                                            With .Item(k4)
                                                For Each k5 As TKeyFive In .Keys
                                                    ' Only innermost dictionaries are counted here; the
                                                    ' outer levels are traversed just to reach them.
                                                    c += .Item(k5).Count
                                                Next
                                            End With
                                        Next
                                    End With
                                Next
                            End With
                        Next
                    End With
                Next
            End With
            Return c
        End Function

        ''' <summary>
        ''' Number of distinct first keys; for the three example paths above this is 1.
        ''' </summary>
        Function CountOne() As Integer
            Return _myDictionary.Count
        End Function

        ''' <summary>
        ''' Counts distinct (keyOne, keyTwo) pairs by summing the sizes of the level-two
        ''' dictionaries; the three example paths give 1.
        ''' </summary>
        Function CountTow() As Integer
            Dim c As Integer = 0
            With _myDictionary
                For Each k1 As TKeyOne In .Keys
                    With .Item(k1)
                        c += .Count
                    End With
                Next
            End With
            Return c
        End Function

        ''' <summary>
        ''' Counts distinct three-key prefixes by summing the sizes of the level-three dictionaries.
        ''' </summary>
        Function CountThree() As Integer
            Dim c As Integer = 0
            With _myDictionary
                For Each k1 As TKeyOne In .Keys
                    With .Item(k1)
                        For Each k2 As TKeyTwo In .Keys
                            With .Item(k2)
                                c += .Count
                            End With
                        Next
                    End With
                Next
            End With
            Return c
        End Function

        ''' <summary>
        ''' Counts distinct four-key prefixes; each deeper Count function adds one more loop before
        ''' summing.
        ''' </summary>
        Function CountFour() As Integer
            Dim c As Integer = 0
            With _myDictionary
                For Each k1 As TKeyOne In .Keys
                    With .Item(k1)
                        For Each k2 As TKeyTwo In .Keys
                            With .Item(k2)
                                For Each k3 As TKeyThree In .Keys
                                    With .Item(k3)
                                        c += .Count
                                    End With
                                Next
                            End With
                        Next
                    End With
                Next
            End With
            Return c
        End Function

        ''' <summary>
        ''' Counts distinct five-key prefixes. For the three example paths, e and e2 under (a,b,c,d)
        ''' give 2, one fewer than CountAll because f1 and f2 share a prefix.
        ''' </summary>
        Function CountFive() As Integer
            Dim c As Integer = 0
            With _myDictionary
                For Each k1 As TKeyOne In .Keys
                    With .Item(k1)
                        For Each k2 As TKeyTwo In .Keys
                            With .Item(k2)
                                For Each k3 As TKeyThree In .Keys
                                    With .Item(k3)
                                        For Each k4 As TKeyFour In .Keys
                                            With .Item(k4)
                                                c += .Count
                                            End With
                                        Next
                                    End With
                                Next
                            End With
                        Next
                    End With
                Next
            End With
            Return c
        End Function

#End Region

    End Class

End Namespace
