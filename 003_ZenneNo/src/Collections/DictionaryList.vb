Namespace Collections
    ''' <summary>
    ''' Keeps keys in insertion order so entries can be read by position. Only Add, Remove and Clear
    ''' here update the order lists.
    ''' </summary>
    Public Class DictionaryList(Of TKey, TValue)
        Inherits Dictionary(Of TKey, TValue)

        Private _indexToKey As New List(Of TKey)
        Private _keyToIndex As New Dictionary(Of TKey, Int32)

        Public Default Overloads Property Item(ByVal key As TKey) As TValue
            Get
                Return MyBase.Item(key)
            End Get
            Set(ByVal value As TValue)
                If MyBase.ContainsKey(key) Then
                    MyBase.Item(key) = value
                Else
                    Me.Add(key, value)
                End If
            End Set
        End Property

        Public Default Overloads Property Item(ByVal index As Int32) As TValue
            Get
                ' Throws ArgumentOutOfRangeException when index is not below the number of added
                ' keys.
                Return MyBase.Item(Me._indexToKey(index))
            End Get
            Set(ByVal value As TValue)
                MyBase.Item(Me._indexToKey(index)) = value
            End Set
        End Property

        ''' <summary>
        ''' The base Add runs first, so a duplicate key throws before either order list changes.
        ''' </summary>
        Public Overloads Sub Add(ByVal key As TKey, ByVal value As TValue)
            MyBase.Add(key, value)
            Me._indexToKey.Add(key)
            ' Both lists grow together, so the count before adding is the new position: the third
            ' key added gets index 2.
            Me._keyToIndex.Add(key, Me._keyToIndex.Count)
        End Sub

        ''' <summary>
        ''' Later keys move up one position, so a removed key can be added again at the end.
        ''' </summary>
        Public Overloads Function Remove(ByVal key As TKey) As Boolean
            If Not MyBase.Remove(key) Then Return False
            Me._indexToKey.RemoveAt(Me._keyToIndex(key))
            Me._keyToIndex.Clear()
            For i As Int32 = 0 To Me._indexToKey.Count - 1
                Me._keyToIndex.Add(Me._indexToKey(i), i)
            Next
            Return True
        End Function

        Public Overloads Sub Clear()
            Me._indexToKey.Clear()
            Me._keyToIndex.Clear()
            MyBase.Clear()
        End Sub

        Public Function GetKey(ByVal index As Int32) As TKey
            Return Me._indexToKey(index)
        End Function

        Public Function GetIndex(ByVal key As TKey) As Int32
            Return Me._keyToIndex.Item(key)
        End Function


    End Class

End Namespace
