' Holds one row made of a HanyoCode and HanyoKey, three Char and three Number sub-keys, and five
' slots each of Naiyo Char, Number, Float and Kbn values, plus text timestamps. Every numeric
' value has a paired ...ToString property. Setting that text parses it with Decimal.TryParse into
' the numeric field, while setting the number directly leaves the text untouched, so the two can
' disagree. Empty or unparsable text sets the non-nullable keys to 0 and the nullable Naiyo values
' to no value. Clone copies every field via MemberwiseClone. CloneDbEntityBase copies the values
' but none of the ...ToString texts.
Namespace Entity.DatabaseEntityBase
Public Class MHanyoMDbEntityBase
    Inherits DbEntityBase
    Implements ICloneable

#Region "クラス変数の定義"
    Private _hanyoCode As String
    ''' <summary>
    ''' Plain Decimal, so it can't be empty: assigning Nothing to it, as the text setter does on bad
    ''' input, stores 0.
    ''' </summary>
    Private _hanyoKey As Decimal
    ''' <summary>
    ''' Last text handed to HanyoKeyToString, kept verbatim even when parsing failed; HanyoKey's own
    ''' setter never refreshes it.
    ''' </summary>
    Private _hanyoKeyToString As String
    Private _addDateTime As String
    Private _updDateTime As String
    ''' <summary>
    ''' Key1Char to Key3Char are free-text sub-keys with no checks; the numeric sub-keys below
    ''' follow the same parse rules as HanyoKey.
    ''' </summary>
    Private _key1Char As String
    Private _key2Char As String
    Private _key3Char As String
    ''' <summary>
    ''' Like _hanyoKey, the three numeric sub-keys are non-nullable, so a missing key reads back as
    ''' 0 and can't be told apart from a real zero.
    ''' </summary>
    Private _key1Number As Decimal
    Private _key1NumberToString As String
    Private _key2Number As Decimal
    Private _key2NumberToString As String
    Private _key3Number As Decimal
    Private _key3NumberToString As String
    Private _naiyo1Char As String
    Private _naiyo2Char As String
    Private _naiyo3Char As String
    Private _naiyo4Char As String
    Private _naiyo5Char As String
    ''' <summary>
    ''' The five Naiyo Number slots are Nullable(Of Decimal), so unlike the keys, an empty or bad
    ''' text leaves them with no value instead of 0.
    ''' </summary>
    Private _naiyo1Number As Nullable(Of Decimal)
    Private _naiyo1NumberToString As String
    Private _naiyo2Number As Nullable(Of Decimal)
    Private _naiyo2NumberToString As String
    Private _naiyo3Number As Nullable(Of Decimal)
    Private _naiyo3NumberToString As String
    Private _naiyo4Number As Nullable(Of Decimal)
    Private _naiyo4NumberToString As String
    Private _naiyo5Number As Nullable(Of Decimal)
    Private _naiyo5NumberToString As String
    ''' <summary>
    ''' The Float slots are Decimal despite the name, with the same parse rules as the Number slots,
    ''' so a value such as 0.1 is held exactly.
    ''' </summary>
    Private _naiyo1Float As Nullable(Of Decimal)
    Private _naiyo1FloatToString As String
    Private _naiyo2Float As Nullable(Of Decimal)
    Private _naiyo2FloatToString As String
    Private _naiyo3Float As Nullable(Of Decimal)
    Private _naiyo3FloatToString As String
    Private _naiyo4Float As Nullable(Of Decimal)
    Private _naiyo4FloatToString As String
    Private _naiyo5Float As Nullable(Of Decimal)
    Private _naiyo5FloatToString As String
    ''' <summary>
    ''' Kbn slots are plain strings with no parsing or validation.
    ''' </summary>
    Private _naiyo1Kbn As String
    Private _naiyo2Kbn As String
    Private _naiyo3Kbn As String
    Private _naiyo4Kbn As String
    Private _naiyo5Kbn As String

#End Region

#Region "プロパティの定義"
    Public Overridable Property HanyoCode() As String
        Get
            Return _hanyoCode
        End Get
        Set(ByVal value As String)
            _hanyoCode = value
        End Set
    End Property

    Public Overridable Property HanyoKey() As Decimal
        Get
            Return _hanyoKey
        End Get
        Set(ByVal value As Decimal)
            ' Writes only the number; HanyoKeyToString still returns whatever text was set before.
            _hanyoKey = value
        End Set
    End Property

    Public Overridable Property HanyoKeyToString() As String
        Get
            Return _hanyoKeyToString
        End Get
        Set(ByVal value As String)
            ' The text is stored first and as given, so the getter returns exactly what was set,
            ' even "abc" or " 12 ".
            _hanyoKeyToString = value
            ' Null and "" both take this branch; Nothing assigned to a Decimal field is 0, so
            ' HanyoKey reads 0 afterwards.
            If String.IsNullOrEmpty(value) Then
                _hanyoKey = Nothing
            Else
                Dim num As Decimal
                ' TryParse follows the current culture: "1,234.5" gives 1234.5 under a culture
                ' with comma grouping and a dot decimal, while "12abc" fails.
                If Decimal.TryParse(value, num) Then
                    _hanyoKey = num
                Else
                    ' A failed parse also stores 0 rather than keeping the old key, so setting
                    ' "abc" after "5" leaves HanyoKey at 0 while the text stays "abc".
                    _hanyoKey = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property AddDateTime() As String
        Get
            Return _addDateTime
        End Get
        Set(ByVal value As String)
            ' Timestamps are free text; no date parsing or format check happens here.
            _addDateTime = value
        End Set
    End Property

    Public Overridable Property UpdDateTime() As String
        Get
            Return _updDateTime
        End Get
        Set(ByVal value As String)
            _updDateTime = value
        End Set
    End Property

    Public Overridable Property Key1Char() As String
        Get
            Return _key1Char
        End Get
        Set(ByVal value As String)
            _key1Char = value
        End Set
    End Property

    Public Overridable Property Key2Char() As String
        Get
            Return _key2Char
        End Get
        Set(ByVal value As String)
            _key2Char = value
        End Set
    End Property

    Public Overridable Property Key3Char() As String
        Get
            Return _key3Char
        End Get
        Set(ByVal value As String)
            _key3Char = value
        End Set
    End Property

    Public Overridable Property Key1Number() As Decimal
        Get
            Return _key1Number
        End Get
        Set(ByVal value As Decimal)
            ' Direct write; Key1NumberToString keeps its earlier text.
            _key1Number = value
        End Set
    End Property

    Public Overridable Property Key1NumberToString() As String
        Get
            Return _key1NumberToString
        End Get
        Set(ByVal value As String)
            ' Same parse path as HanyoKeyToString: "7" sets Key1Number to 7, "" or "x" sets it to
            ' 0, and the text is kept either way.
            _key1NumberToString = value
            If String.IsNullOrEmpty(value) Then
                _key1Number = Nothing
            Else
                Dim num As Decimal
                If Decimal.TryParse(value, num) Then
                    _key1Number = num
                Else
                    _key1Number = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Key2Number() As Decimal
        Get
            Return _key2Number
        End Get
        Set(ByVal value As Decimal)
            ' Direct write; Key2NumberToString is not updated.
            _key2Number = value
        End Set
    End Property

    Public Overridable Property Key2NumberToString() As String
        Get
            Return _key2NumberToString
        End Get
        Set(ByVal value As String)
            ' Example: "-3.25" parses to -3.25, while "3.2.1" fails and Key2Number becomes 0.
            _key2NumberToString = value
            If String.IsNullOrEmpty(value) Then
                _key2Number = Nothing
            Else
                Dim num As Decimal
                If Decimal.TryParse(value, num) Then
                    _key2Number = num
                Else
                    _key2Number = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Key3Number() As Decimal
        Get
            Return _key3Number
        End Get
        Set(ByVal value As Decimal)
            ' Direct write; Key3NumberToString is not updated.
            _key3Number = value
        End Set
    End Property

    Public Overridable Property Key3NumberToString() As String
        Get
            Return _key3NumberToString
        End Get
        Set(ByVal value As String)
            ' Decimal's range applies: a string beyond about 7.9E28 fails to parse, so Key3Number
            ' falls back to 0 rather than the setter throwing.
            _key3NumberToString = value
            If String.IsNullOrEmpty(value) Then
                _key3Number = Nothing
            Else
                Dim num As Decimal
                If Decimal.TryParse(value, num) Then
                    _key3Number = num
                Else
                    _key3Number = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The five Naiyo Char slots store whatever string is set, Nothing included, with no trimming
    ''' or length check.
    ''' </summary>
    Public Overridable Property Naiyo1Char() As String
        Get
            Return _naiyo1Char
        End Get
        Set(ByVal value As String)
            _naiyo1Char = value
        End Set
    End Property

    Public Overridable Property Naiyo2Char() As String
        Get
            Return _naiyo2Char
        End Get
        Set(ByVal value As String)
            _naiyo2Char = value
        End Set
    End Property

    Public Overridable Property Naiyo3Char() As String
        Get
            Return _naiyo3Char
        End Get
        Set(ByVal value As String)
            _naiyo3Char = value
        End Set
    End Property

    Public Overridable Property Naiyo4Char() As String
        Get
            Return _naiyo4Char
        End Get
        Set(ByVal value As String)
            _naiyo4Char = value
        End Set
    End Property

    Public Overridable Property Naiyo5Char() As String
        Get
            Return _naiyo5Char
        End Get
        Set(ByVal value As String)
            _naiyo5Char = value
        End Set
    End Property

    Public Overridable Property Naiyo1Number() As Nullable(Of Decimal)
        Get
            Return _naiyo1Number
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            ' Setting the number directly, null included, doesn't touch Naiyo1NumberToString.
            _naiyo1Number = value
        End Set
    End Property

    Public Overridable Property Naiyo1NumberToString() As String
        Get
            Return _naiyo1NumberToString
        End Get
        Set(ByVal value As String)
            ' Text is stored before parsing, so the pair can hold "abc" beside a number with no
            ' value.
            _naiyo1NumberToString = value
            If String.IsNullOrEmpty(value) Then
                ' Nothing here clears the Nullable, so HasValue becomes False; in the key setters
                ' the same assignment gives 0 instead.
                _naiyo1Number = Nothing
            Else
                Dim num As Decimal
                ' The explicit = True comparison behaves the same as the bare TryParse result used
                ' in the key setters.
                If Decimal.TryParse(value, num) = True Then
                    _naiyo1Number = num
                Else
                    _naiyo1Number = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo2Number() As Nullable(Of Decimal)
        Get
            Return _naiyo2Number
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            ' Direct write; the text property is left as it was.
            _naiyo2Number = value
        End Set
    End Property

    Public Overridable Property Naiyo2NumberToString() As String
        Get
            Return _naiyo2NumberToString
        End Get
        Set(ByVal value As String)
            ' Example: "100" gives Naiyo2Number = 100, while "" and "1e3" give no value, since
            ' TryParse's default style does not accept exponents.
            _naiyo2NumberToString = value
            If String.IsNullOrEmpty(value) Then
                _naiyo2Number = Nothing
            Else
                Dim num As Decimal
                If Decimal.TryParse(value, num) = True Then
                    _naiyo2Number = num
                Else
                    _naiyo2Number = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo3Number() As Nullable(Of Decimal)
        Get
            Return _naiyo3Number
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            ' Direct write; Naiyo3NumberToString is left as it was.
            _naiyo3Number = value
        End Set
    End Property

    Public Overridable Property Naiyo3NumberToString() As String
        Get
            Return _naiyo3NumberToString
        End Get
        Set(ByVal value As String)
            ' TryParse allows whitespace around the digits, so " 42 " yields 42 while the stored
            ' text keeps the spaces.
            _naiyo3NumberToString = value
            If String.IsNullOrEmpty(value) Then
                _naiyo3Number = Nothing
            Else
                Dim num As Decimal
                If Decimal.TryParse(value, num) = True Then
                    _naiyo3Number = num
                Else
                    _naiyo3Number = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo4Number() As Nullable(Of Decimal)
        Get
            Return _naiyo4Number
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            ' Direct write; Naiyo4NumberToString is left as it was.
            _naiyo4Number = value
        End Set
    End Property

    Public Overridable Property Naiyo4NumberToString() As String
        Get
            Return _naiyo4NumberToString
        End Get
        Set(ByVal value As String)
            ' After a text set, the number reflects that text alone: a later invalid text clears
            ' it rather than keeping the last good value.
            _naiyo4NumberToString = value
            If String.IsNullOrEmpty(value) Then
                _naiyo4Number = Nothing
            Else
                Dim num As Decimal
                If Decimal.TryParse(value, num) = True Then
                    _naiyo4Number = num
                Else
                    _naiyo4Number = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo5Number() As Nullable(Of Decimal)
        Get
            Return _naiyo5Number
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            ' Direct write; Naiyo5NumberToString is left as it was.
            _naiyo5Number = value
        End Set
    End Property

    Public Overridable Property Naiyo5NumberToString() As String
        Get
            Return _naiyo5NumberToString
        End Get
        Set(ByVal value As String)
            ' Same rules as the other Naiyo text setters: the parsed value on success, no value on
            ' empty or unparsable input.
            _naiyo5NumberToString = value
            If String.IsNullOrEmpty(value) Then
                _naiyo5Number = Nothing
            Else
                Dim num As Decimal
                If Decimal.TryParse(value, num) = True Then
                    _naiyo5Number = num
                Else
                    _naiyo5Number = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo1Float() As Nullable(Of Decimal)
        Get
            Return _naiyo1Float
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            ' Direct set of the Decimal value; Naiyo1FloatToString is left as it was.
            _naiyo1Float = value
        End Set
    End Property

    Public Overridable Property Naiyo1FloatToString() As String
        Get
            Return _naiyo1FloatToString
        End Get
        Set(ByVal value As String)
            ' Example: "0.125" gives Naiyo1Float = 0.125 exactly, since Decimal keeps base-10
            ' digits.
            _naiyo1FloatToString = value
            If String.IsNullOrEmpty(value) Then
                _naiyo1Float = Nothing
            Else
                Dim num As Decimal
                If Decimal.TryParse(value, num) = True Then
                    _naiyo1Float = num
                Else
                    _naiyo1Float = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo2Float() As Nullable(Of Decimal)
        Get
            Return _naiyo2Float
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            _naiyo2Float = value
        End Set
    End Property

    Public Overridable Property Naiyo2FloatToString() As String
        Get
            Return _naiyo2FloatToString
        End Get
        Set(ByVal value As String)
            _naiyo2FloatToString = value
            ' Empty text gives no value rather than 0, so callers can tell a blank Float slot from
            ' a zero one.
            If String.IsNullOrEmpty(value) Then
                _naiyo2Float = Nothing
            Else
                Dim num As Decimal
                If Decimal.TryParse(value, num) = True Then
                    _naiyo2Float = num
                Else
                    _naiyo2Float = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo3Float() As Nullable(Of Decimal)
        Get
            Return _naiyo3Float
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            _naiyo3Float = value
        End Set
    End Property

    Public Overridable Property Naiyo3FloatToString() As String
        Get
            Return _naiyo3FloatToString
        End Get
        Set(ByVal value As String)
            _naiyo3FloatToString = value
            If String.IsNullOrEmpty(value) Then
                _naiyo3Float = Nothing
            Else
                Dim num As Decimal
                ' A leading or trailing sign is accepted: "-1.5" or "1.5-" gives -1.5 under a
                ' dot-decimal culture.
                If Decimal.TryParse(value, num) = True Then
                    _naiyo3Float = num
                Else
                    _naiyo3Float = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo4Float() As Nullable(Of Decimal)
        Get
            Return _naiyo4Float
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            _naiyo4Float = value
        End Set
    End Property

    Public Overridable Property Naiyo4FloatToString() As String
        Get
            Return _naiyo4FloatToString
        End Get
        Set(ByVal value As String)
            _naiyo4FloatToString = value
            ' An unparsable value such as "N/A" clears Naiyo4Float, but the getter still returns
            ' the text "N/A".
            If String.IsNullOrEmpty(value) Then
                _naiyo4Float = Nothing
            Else
                Dim num As Decimal
                If Decimal.TryParse(value, num) = True Then
                    _naiyo4Float = num
                Else
                    _naiyo4Float = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo5Float() As Nullable(Of Decimal)
        Get
            Return _naiyo5Float
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            _naiyo5Float = value
        End Set
    End Property

    Public Overridable Property Naiyo5FloatToString() As String
        Get
            Return _naiyo5FloatToString
        End Get
        Set(ByVal value As String)
            _naiyo5FloatToString = value
            ' Same as the other Float text setters; the Float and Number groups share one parse
            ' rule.
            If String.IsNullOrEmpty(value) Then
                _naiyo5Float = Nothing
            Else
                Dim num As Decimal
                If Decimal.TryParse(value, num) = True Then
                    _naiyo5Float = num
                Else
                    _naiyo5Float = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo1Kbn() As String
        Get
            Return _naiyo1Kbn
        End Get
        Set(ByVal value As String)
            ' Kbn values are stored as given; nothing here limits them to a set of allowed values.
            _naiyo1Kbn = value
        End Set
    End Property

    Public Overridable Property Naiyo2Kbn() As String
        Get
            Return _naiyo2Kbn
        End Get
        Set(ByVal value As String)
            _naiyo2Kbn = value
        End Set
    End Property

    Public Overridable Property Naiyo3Kbn() As String
        Get
            Return _naiyo3Kbn
        End Get
        Set(ByVal value As String)
            _naiyo3Kbn = value
        End Set
    End Property

    Public Overridable Property Naiyo4Kbn() As String
        Get
            Return _naiyo4Kbn
        End Get
        Set(ByVal value As String)
            _naiyo4Kbn = value
        End Set
    End Property

    Public Overridable Property Naiyo5Kbn() As String
        Get
            Return _naiyo5Kbn
        End Get
        Set(ByVal value As String)
            _naiyo5Kbn = value
        End Set
    End Property

#End Region

#Region "IClonable実装"
    ''' <summary>
    ''' クローンを生成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone is shallow but copies every field, including each ...ToString text and
        ' the base-class fields, and the copy keeps the runtime type.
        Return Me.MemberwiseClone()
    End Function
#End Region

#Region "DbEntityBaseのCloneメソッド"
    ''' <summary>
    ''' DbEntityBaseのクローンを生成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CloneDbEntityBase() As MHanyoMDbEntityBase
        Dim entity As MHanyoMDbEntityBase

        ' Creates a plain MHanyoMDbEntityBase whatever the caller's runtime type is, and assigns
        ' every value through the property setters.
        entity = New MHanyoMDbEntityBase
        entity.HanyoCode = Me.HanyoCode
        ' Numbers are copied through the numeric setters, never through the ...ToString ones, so
        ' every text field on the copy stays Nothing: HanyoKey 12 with text "12" becomes HanyoKey
        ' 12 with text Nothing.
        entity.HanyoKey = Me.HanyoKey
        entity.AddDateTime = Me.AddDateTime
        entity.UpdDateTime = Me.UpdDateTime
        entity.Key1Char = Me.Key1Char
        entity.Key2Char = Me.Key2Char
        entity.Key3Char = Me.Key3Char
        entity.Key1Number = Me.Key1Number
        entity.Key2Number = Me.Key2Number
        entity.Key3Number = Me.Key3Number
        entity.Naiyo1Char = Me.Naiyo1Char
        entity.Naiyo2Char = Me.Naiyo2Char
        entity.Naiyo3Char = Me.Naiyo3Char
        entity.Naiyo4Char = Me.Naiyo4Char
        entity.Naiyo5Char = Me.Naiyo5Char
        ' Nullable values are copied as they are, so an empty slot stays empty on the copy instead
        ' of turning into 0.
        entity.Naiyo1Number = Me.Naiyo1Number
        entity.Naiyo2Number = Me.Naiyo2Number
        entity.Naiyo3Number = Me.Naiyo3Number
        entity.Naiyo4Number = Me.Naiyo4Number
        entity.Naiyo5Number = Me.Naiyo5Number
        entity.Naiyo1Float = Me.Naiyo1Float
        entity.Naiyo2Float = Me.Naiyo2Float
        entity.Naiyo3Float = Me.Naiyo3Float
        entity.Naiyo4Float = Me.Naiyo4Float
        entity.Naiyo5Float = Me.Naiyo5Float
        entity.Naiyo1Kbn = Me.Naiyo1Kbn
        entity.Naiyo2Kbn = Me.Naiyo2Kbn
        entity.Naiyo3Kbn = Me.Naiyo3Kbn
        entity.Naiyo4Kbn = Me.Naiyo4Kbn
        entity.Naiyo5Kbn = Me.Naiyo5Kbn

        Return entity
    End Function
#End Region

End Class
End Namespace
