' Stores values under three keys as three nested Dictionary levels: the first two keys pick inner
' dictionaries, and the third picks the value. Add creates missing inner levels, and the indexers
' read or replace a branch or value only along paths that already exist. ContainsKey probes a key
' prefix without throwing, and the Count functions total the entries at each depth.
Namespace Collections
    Public Class DictionaryThreeKeys(Of TKeyOne, TKeyTwo, TKeyThree, TValue)
        ''' <summary>
        ''' Root level keyed by the first key; it is assigned only here, so all members share this
        ''' one tree.
        ''' </summary>
        Dim _myDictionary As New Dictionary(Of TKeyOne, Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, TValue)))

#Region "Indexer"

        ''' <summary>
        ''' Reading a missing key at any level throws KeyNotFoundException. Writing adds or
        ''' overwrites only the last key of the path and needs the keys before it to exist.
        ''' </summary>
        Default Public Property Item(ByVal keyOne As TKeyOne) As Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, TValue))
            Get
                Return _myDictionary(keyOne)
            End Get
            Set(ByVal value As Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, TValue)))
                _myDictionary(keyOne) = value
            End Set
        End Property
        Default Public Property Item(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo) As Dictionary(Of TKeyThree, TValue)
            Get
                Return _myDictionary(keyOne)(keyTwo)
            End Get
            Set(ByVal value As Dictionary(Of TKeyThree, TValue))
                _myDictionary(keyOne)(keyTwo) = value
            End Set
        End Property
        Default Public Property Item(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree) As TValue
            Get
                Return _myDictionary(keyOne)(keyTwo)(keyThree)
            End Get
            Set(ByVal value As TValue)
                _myDictionary(keyOne)(keyTwo)(keyThree) = value
            End Set
        End Property

#End Region

#Region "Add"

        ''' <summary>
        ''' Builds the level-two and level-three dictionaries when absent, then adds the value.
        ''' Example: with (a,b,c) stored, Add(a,x,c,v) creates a new level under x, while
        ''' Add(a,b,c,v) reaches the Else branch, where Dictionary.Add throws ArgumentException and
        ''' the old value stays.
        ''' </summary>
        Sub Add(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree, ByVal value As TValue)
            With _myDictionary
                If Not .ContainsKey(keyOne) Then
                    .Add(keyOne, New Dictionary(Of TKeyTwo, Dictionary(Of TKeyThree, TValue)))
                    .Item(keyOne).Add(keyTwo, New Dictionary(Of TKeyThree, TValue))
                    .Item(keyOne).Item(keyTwo).Add(keyThree, value)
                ElseIf Not .Item(keyOne).ContainsKey(keyTwo) Then
                    .Item(keyOne).Add(keyTwo, New Dictionary(Of TKeyThree, TValue))
                    .Item(keyOne).Item(keyTwo).Add(keyThree, value)
                ElseIf Not .Item(keyOne).Item(keyTwo).ContainsKey(keyThree) Then
                    .Item(keyOne).Item(keyTwo).Add(keyThree, value)
                Else
                    .Item(keyOne).Item(keyTwo).Add(keyThree, value)
                End If
            End With
        End Sub

#End Region

#Region "Contains"

        Function ContainsKey(ByVal keyOne As TKeyOne) As Boolean
            Return _myDictionary.ContainsKey(keyOne)
        End Function

        Function ContainsKey(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo) As Boolean
            If Not _myDictionary.ContainsKey(keyOne) Then Return False
            Return _myDictionary.Item(keyOne).ContainsKey(keyTwo)
        End Function

        ''' <summary>
        ''' Returns False at the first missing key instead of throwing, checking keys in the order
        ''' one, two, three.
        ''' </summary>
        Function ContainsKey(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal keyThree As TKeyThree) As Boolean
            If Not _myDictionary.ContainsKey(keyOne) Then Return False
            If Not _myDictionary.Item(keyOne).ContainsKey(keyTwo) Then Return False
            Return _myDictionary.Item(keyOne).Item(keyTwo).ContainsKey(keyThree)
        End Function

#End Region

#Region "Count"

        ''' <summary>
        ''' Counts every stored value by summing the innermost dictionary sizes. For (a,b,c),
        ''' (a,b,d) and (a,e,c) this gives 3, while CountOne gives 1 and CountTow gives 2.
        ''' </summary>
        Function CountAll() As Integer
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

        Function CountOne() As Integer
            Return _myDictionary.Count
        End Function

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

#End Region

    End Class
End Namespace
