' Stores values under a pair of keys as a Dictionary of Dictionaries. Add creates the inner
' dictionary for a new first key, the indexers read or write along existing paths, and the Count
' functions report totals per level.
Namespace Collections
    Public Class DictionaryTwoKeys(Of TKeyOne, TKeyTwo, TValue)
        Dim _myDictionary As New Dictionary(Of TKeyOne, Dictionary(Of TKeyTwo, TValue))

#Region "Indexer"

        Default Public Property Item(ByVal keyOne As TKeyOne) As Dictionary(Of TKeyTwo, TValue)
            Get
                Return _myDictionary.Item(keyOne)
            End Get
            Set(ByVal value As Dictionary(Of TKeyTwo, TValue))
                _myDictionary.Item(keyOne) = value
            End Set
        End Property
        ''' <summary>
        ''' Reading an absent key throws KeyNotFoundException. The setter overwrites or adds a value
        ''' under keyTwo but needs keyOne to be present.
        ''' </summary>
        Default Public Property Item(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo) As TValue
            Get
                Return _myDictionary.Item(keyOne).Item(keyTwo)
            End Get
            Set(ByVal value As TValue)
                _myDictionary.Item(keyOne).Item(keyTwo) = value
            End Set
        End Property

#End Region

#Region "Add"

        ''' <summary>
        ''' Only the first level may need creating. The inner Dictionary.Add then throws
        ''' ArgumentException if the pair already exists, keeping the old value.
        ''' </summary>
        Sub Add(ByVal keyOne As TKeyOne, ByVal keyTwo As TKeyTwo, ByVal value As TValue)
            If Not _myDictionary.ContainsKey(keyOne) Then
                _myDictionary.Add(keyOne, New Dictionary(Of TKeyTwo, TValue))
            End If
            _myDictionary.Item(keyOne).Add(keyTwo, value)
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

#End Region

#Region "Count"

        ''' <summary>
        ''' Number of stored values, that is, of key pairs; CountOne gives only the number of
        ''' distinct first keys.
        ''' </summary>
        Function CountAll() As Integer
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

        Function CountOne() As Integer
            Return _myDictionary.Count
        End Function
#End Region

    End Class
End Namespace
