' Holds the LHanyoM columns as settable properties, built on DbEntityBase. Each numeric column has
' a value property and a companion ...ToString text property. Writing the text stores it as given
' and parses it into the value, while writing the value leaves the text alone, so the two can
' disagree. The update sequence and key numbers are plain Decimal and fall back to 0; the Naiyo
' numbers and floats are nullable and fall back to Nothing. Clone copies every field shallowly,
' whereas CloneDbEntityBase copies only the value properties into a new base-type object.
Namespace Entity.DatabaseEntityBase
''' <summary>
''' LHanyoMDbEntity inherits from this class and adds only the search-window parameters, so every
''' column member it exposes comes from here.
''' </summary>
Public Class LHanyoMDbEntityBase
    Inherits DbEntityBase
    Implements System.ICloneable


#Region "LHanyoMメンバー定義"

    ''' <summary>LHanyoM更新シーケンスを取得または設定します。</summary>
    Public Overridable Property MHanyoMUpdSeq() As Decimal
        Get
            Return _mHanyoMUpdSeq
        End Get
        Set(ByVal value As Decimal)
            _mHanyoMUpdSeq = value
        End Set
    End Property

    ''' <summary>
    ''' Backing field for MHanyoMUpdSeq. Both that property and the MHanyoMUpdSeqToString setter
    ''' write it, so whichever was set last wins.
    ''' </summary>
    Private _mHanyoMUpdSeq As Decimal
    Private _mHanyoMUpdSeqToString As String

    ''' <summary>
    ''' Returns the exact text last assigned, not a formatting of MHanyoMUpdSeq. After setting "5"
    ''' and then MHanyoMUpdSeq = 7, this still returns "5" while the value is 7.
    ''' </summary>
    Public Overridable Property MHanyoMUpdSeqToString() As String
        Get
            Return _mHanyoMUpdSeqToString
        End Get
        Set(ByVal value As String)
            _mHanyoMUpdSeqToString = value

            ' Null and "" both clear the value. For a plain Decimal, Nothing means 0, so an empty
            ' text cannot be told apart from a real zero through MHanyoMUpdSeq.
            If (String.IsNullOrEmpty(value)) Then
                _mHanyoMUpdSeq = Nothing
            Else
                Dim buf As Decimal

                ' Decimal.TryParse uses the current culture and the Number style. Under a culture
                ' with ',' as the group separator, " 1,234.5 " parses to 1234.5, while "1e3" fails
                ' because exponents are not allowed.
                If Decimal.TryParse(value, buf) Then
                    _mHanyoMUpdSeq = DirectCast(buf, Decimal)
                Else
                    ' A failed parse also yields 0 here, but the text keeps the rejected input,
                    ' for example "abc".
                    _mHanyoMUpdSeq = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>マスタ更新区分を取得または設定します。</summary>
    Public Overridable Property MstUpdKbn() As String


    ''' <summary>マスターデータ使用状態区分を取得または設定します。</summary>
    Public Overridable Property MstDataStatKbn() As String


    ''' <summary>追加日付時間を取得または設定します。</summary>
    Public Overridable Property AddDateTime() As String


    ''' <summary>更新日付時間を取得または設定します。</summary>
    Public Overridable Property UpdDateTime() As String


    ''' <summary>汎用ｺｰﾄﾞをを取得または設定します。</summary>
    Public Overridable Property HanyoCode() As String


    ''' <summary>汎用キーをされた汎用キーを取得または設定します。</summary>
    Public Overridable Property HanyoKey() As Decimal
        Get
            Return _hanyoKey
        End Get
        Set(ByVal value As Decimal)
            _hanyoKey = value
        End Set
    End Property

    ''' <summary>
    ''' Same text/value pairing as the update sequence: HanyoKeyToString drives _hanyoKey, and empty
    ''' or unparsable text gives 0.
    ''' </summary>
    Private _hanyoKey As Decimal
    Private _hanyoKeyToString As String

    ''' <summary>
    ''' Assigning "12" sets HanyoKey to 12. Assigning "12x" keeps "12x" as the text and sets
    ''' HanyoKey to 0.
    ''' </summary>
    Public Overridable Property HanyoKeyToString() As String
        Get
            Return _hanyoKeyToString
        End Get
        Set(ByVal value As String)
            _hanyoKeyToString = value

            If (String.IsNullOrEmpty(value)) Then
                _hanyoKey = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _hanyoKey = DirectCast(buf, Decimal)
                Else
                    _hanyoKey = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The three Key*Char properties are auto-implemented strings with no conversion or validation.
    ''' </summary>
    Public Overridable Property Key1Char As String

    Public Overridable Property Key2Char As String

    Public Overridable Property Key3Char As String

    ''' <summary>汎用数値キー１を取得または設定します。</summary>
    Public Overridable Property Key1Number() As Decimal
        Get
            Return _key1Number
        End Get
        Set(ByVal value As Decimal)
            _key1Number = value
        End Set
    End Property

    ''' <summary>
    ''' Key1Number pairs with Key1NumberToString in the same way as HanyoKey, and its Decimal falls
    ''' back to 0.
    ''' </summary>
    Private _key1Number As Decimal
    Private _key1NumberToString As String

    ''' <summary>
    ''' Writing "-3.50" stores that text and sets Key1Number to -3.50, because the default number
    ''' style accepts a leading sign.
    ''' </summary>
    Public Overridable Property Key1NumberToString() As String
        Get
            Return _key1NumberToString
        End Get
        Set(ByVal value As String)
            _key1NumberToString = value

            If (String.IsNullOrEmpty(value)) Then
                _key1Number = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _key1Number = DirectCast(buf, Decimal)
                Else
                    _key1Number = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>汎用数値キー２を取得または設定します。</summary>
    Public Overridable Property Key2Number() As Decimal
        Get
            Return _key2Number
        End Get
        Set(ByVal value As Decimal)
            _key2Number = value
        End Set
    End Property

    ''' <summary>
    ''' Key2Number follows the same pairing; its text setter is the only member that writes both
    ''' fields.
    ''' </summary>
    Private _key2Number As Decimal
    Private _key2NumberToString As String

    ''' <summary>
    ''' Writing Nothing clears the text and sets Key2Number to 0.
    ''' </summary>
    Public Overridable Property Key2NumberToString() As String
        Get
            Return _key2NumberToString
        End Get
        Set(ByVal value As String)
            _key2NumberToString = value

            If (String.IsNullOrEmpty(value)) Then
                _key2Number = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _key2Number = DirectCast(buf, Decimal)
                Else
                    _key2Number = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>汎用数値キー３を取得または設定します。</summary>
    Public Overridable Property Key3Number() As Decimal
        Get
            Return _key3Number
        End Get
        Set(ByVal value As Decimal)
            _key3Number = value
        End Set
    End Property

    ''' <summary>
    ''' Key3Number is the last non-nullable key; unlike the Naiyo numbers below, it cannot hold
    ''' Nothing.
    ''' </summary>
    Private _key3Number As Decimal
    Private _key3NumberToString As String

    ''' <summary>
    ''' For example, "7" gives Key3Number 7, and "" gives 0 with the text stored as "".
    ''' </summary>
    Public Overridable Property Key3NumberToString() As String
        Get
            Return _key3NumberToString
        End Get
        Set(ByVal value As String)
            _key3NumberToString = value

            If (String.IsNullOrEmpty(value)) Then
                _key3Number = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _key3Number = DirectCast(buf, Decimal)
                Else
                    _key3Number = Nothing
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' The five Naiyo*Char properties are plain auto-implemented strings.
    ''' </summary>
    Public Overridable Property Naiyo1Char As String

    Public Overridable Property Naiyo2Char As String

    Public Overridable Property Naiyo3Char As String

    Public Overridable Property Naiyo4Char As String

    Public Overridable Property Naiyo5Char As String


    ''' <summary>
    ''' Nullable, unlike the key numbers: Nothing here means no value, so HasValue separates a
    ''' missing number from zero.
    ''' </summary>
    Public Overridable Property Naiyo1Number() As System.Nullable(Of Decimal)
        Get
            Return _naiyo1Number
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _naiyo1Number = value
        End Set
    End Property

    ''' <summary>
    ''' Backing field shared by Naiyo1Number and the Naiyo1NumberToString setter.
    ''' </summary>
    Private _naiyo1Number As System.Nullable(Of Decimal)
    Private _naiyo1NumberToString As String

    ''' <summary>
    ''' Empty, null or unparsable text leaves Naiyo1Number without a value rather than 0, while "0"
    ''' gives HasValue True with 0.
    ''' </summary>
    Public Overridable Property Naiyo1NumberToString() As String
        Get
            Return _naiyo1NumberToString
        End Get
        Set(ByVal value As String)
            _naiyo1NumberToString = value

            If (String.IsNullOrEmpty(value)) Then
                _naiyo1Number = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    ' The parsed Decimal widens to Nullable(Of Decimal) on assignment, so a
                    ' successful parse always leaves HasValue True.
                    _naiyo1Number = DirectCast(buf, Decimal)
                Else
                    ' For example, "1.2.3" fails to parse, so Naiyo1Number becomes Nothing while
                    ' the text keeps "1.2.3".
                    _naiyo1Number = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Naiyo2Number repeats the nullable pattern of Naiyo1Number.
    ''' </summary>
    Public Overridable Property Naiyo2Number() As System.Nullable(Of Decimal)
        Get
            Return _naiyo2Number
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _naiyo2Number = value
        End Set
    End Property

    Private _naiyo2Number As System.Nullable(Of Decimal)
    Private _naiyo2NumberToString As String

    ''' <summary>
    ''' Setting the text to "  8 " gives Naiyo2Number 8, since white space around the number is
    ''' allowed.
    ''' </summary>
    Public Overridable Property Naiyo2NumberToString() As String
        Get
            Return _naiyo2NumberToString
        End Get
        Set(ByVal value As String)
            _naiyo2NumberToString = value

            If (String.IsNullOrEmpty(value)) Then
                _naiyo2Number = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _naiyo2Number = DirectCast(buf, Decimal)
                Else
                    _naiyo2Number = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Naiyo3Number uses the same nullable pattern; writing the value directly does not touch
    ''' Naiyo3NumberToString.
    ''' </summary>
    Public Overridable Property Naiyo3Number() As System.Nullable(Of Decimal)
        Get
            Return _naiyo3Number
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _naiyo3Number = value
        End Set
    End Property

    Private _naiyo3Number As System.Nullable(Of Decimal)
    Private _naiyo3NumberToString As String

    Public Overridable Property Naiyo3NumberToString() As String
        Get
            Return _naiyo3NumberToString
        End Get
        Set(ByVal value As String)
            _naiyo3NumberToString = value

            If (String.IsNullOrEmpty(value)) Then
                _naiyo3Number = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _naiyo3Number = DirectCast(buf, Decimal)
                Else
                    _naiyo3Number = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Naiyo4Number is nullable and fed by Naiyo4NumberToString.
    ''' </summary>
    Public Overridable Property Naiyo4Number() As System.Nullable(Of Decimal)
        Get
            Return _naiyo4Number
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _naiyo4Number = value
        End Set
    End Property

    Private _naiyo4Number As System.Nullable(Of Decimal)
    Private _naiyo4NumberToString As String

    Public Overridable Property Naiyo4NumberToString() As String
        Get
            Return _naiyo4NumberToString
        End Get
        Set(ByVal value As String)
            _naiyo4NumberToString = value

            If (String.IsNullOrEmpty(value)) Then
                _naiyo4Number = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _naiyo4Number = DirectCast(buf, Decimal)
                Else
                    _naiyo4Number = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Naiyo5Number is nullable and fed by Naiyo5NumberToString; it closes the Number group.
    ''' </summary>
    Public Overridable Property Naiyo5Number() As System.Nullable(Of Decimal)
        Get
            Return _naiyo5Number
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _naiyo5Number = value
        End Set
    End Property

    Private _naiyo5Number As System.Nullable(Of Decimal)
    Private _naiyo5NumberToString As String

    Public Overridable Property Naiyo5NumberToString() As String
        Get
            Return _naiyo5NumberToString
        End Get
        Set(ByVal value As String)
            _naiyo5NumberToString = value

            If (String.IsNullOrEmpty(value)) Then
                _naiyo5Number = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _naiyo5Number = DirectCast(buf, Decimal)
                Else
                    _naiyo5Number = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Float properties are typed Nullable(Of Decimal), not a binary floating type, so
    ''' fractional text keeps its decimal digits exactly: "0.1" stays 0.1.
    ''' </summary>
    Public Overridable Property Naiyo1Float() As System.Nullable(Of Decimal)
        Get
            Return _naiyo1Float
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _naiyo1Float = value
        End Set
    End Property

    Private _naiyo1Float As System.Nullable(Of Decimal)
    Private _naiyo1FloatToString As String

    ''' <summary>
    ''' Parses in the same way as the Number text setters: "3.14" gives 3.14, and "NaN" gives
    ''' Nothing because Decimal has no NaN.
    ''' </summary>
    Public Overridable Property Naiyo1FloatToString() As String
        Get
            Return _naiyo1FloatToString
        End Get
        Set(ByVal value As String)
            _naiyo1FloatToString = value

            If (String.IsNullOrEmpty(value)) Then
                _naiyo1Float = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _naiyo1Float = DirectCast(buf, Decimal)
                Else
                    _naiyo1Float = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Naiyo2Float is a nullable decimal that follows the Naiyo1Float pattern.
    ''' </summary>
    Public Overridable Property Naiyo2Float() As System.Nullable(Of Decimal)
        Get
            Return _naiyo2Float
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _naiyo2Float = value
        End Set
    End Property

    Private _naiyo2Float As System.Nullable(Of Decimal)
    Private _naiyo2FloatToString As String

    Public Overridable Property Naiyo2FloatToString() As String
        Get
            Return _naiyo2FloatToString
        End Get
        Set(ByVal value As String)
            _naiyo2FloatToString = value

            If (String.IsNullOrEmpty(value)) Then
                _naiyo2Float = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _naiyo2Float = DirectCast(buf, Decimal)
                Else
                    _naiyo2Float = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Naiyo3Float through Naiyo5Float repeat the same pattern, each with its own text field and no
    ''' link between them.
    ''' </summary>
    Public Overridable Property Naiyo3Float() As System.Nullable(Of Decimal)
        Get
            Return _naiyo3Float
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _naiyo3Float = value
        End Set
    End Property

    Private _naiyo3Float As System.Nullable(Of Decimal)
    Private _naiyo3FloatToString As String

    Public Overridable Property Naiyo3FloatToString() As String
        Get
            Return _naiyo3FloatToString
        End Get
        Set(ByVal value As String)
            _naiyo3FloatToString = value

            If (String.IsNullOrEmpty(value)) Then
                _naiyo3Float = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _naiyo3Float = DirectCast(buf, Decimal)
                Else
                    _naiyo3Float = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo4Float() As System.Nullable(Of Decimal)
        Get
            Return _naiyo4Float
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _naiyo4Float = value
        End Set
    End Property

    Private _naiyo4Float As System.Nullable(Of Decimal)
    Private _naiyo4FloatToString As String

    Public Overridable Property Naiyo4FloatToString() As String
        Get
            Return _naiyo4FloatToString
        End Get
        Set(ByVal value As String)
            _naiyo4FloatToString = value

            If (String.IsNullOrEmpty(value)) Then
                _naiyo4Float = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _naiyo4Float = DirectCast(buf, Decimal)
                Else
                    _naiyo4Float = Nothing
                End If
            End If
        End Set
    End Property

    Public Overridable Property Naiyo5Float() As System.Nullable(Of Decimal)
        Get
            Return _naiyo5Float
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _naiyo5Float = value
        End Set
    End Property

    Private _naiyo5Float As System.Nullable(Of Decimal)
    Private _naiyo5FloatToString As String

    Public Overridable Property Naiyo5FloatToString() As String
        Get
            Return _naiyo5FloatToString
        End Get
        Set(ByVal value As String)
            _naiyo5FloatToString = value

            If (String.IsNullOrEmpty(value)) Then
                _naiyo5Float = Nothing
            Else
                Dim buf As Decimal

                If Decimal.TryParse(value, buf) Then
                    _naiyo5Float = DirectCast(buf, Decimal)
                Else
                    _naiyo5Float = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The five Naiyo*Kbn properties are plain strings with no text/value pairing.
    ''' </summary>
    Public Overridable Property Naiyo1Kbn() As String

    Public Overridable Property Naiyo2Kbn() As String

    Public Overridable Property Naiyo3Kbn() As String

    Public Overridable Property Naiyo4Kbn() As String

    Public Overridable Property Naiyo5Kbn() As String

#End Region '/LHanyoMメンバー定義

#Region "ICloneable実装"

    ''' <summary>
    ''' プロパティの値をコピーした新しいオブジェクトを生成します。
    ''' </summary>
    ''' <returns>オブジェクト。</returns>
    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone makes a shallow copy of the actual runtime type. The copy therefore
        ' keeps the ...ToString texts and any fields a derived class adds, and it refers to the
        ' same immutable string instances.
        Return Me.MemberwiseClone()
    End Function

#End Region 'ICloneable実装

#Region "型付きのClone定義"

    ''' <summary>
    ''' プロパティの値をコピーした新しいオブジェクトを生成します。
    ''' </summary>
    ''' <returns>オブジェクト。</returns>
    Public Function CloneDbEntityBase() As LHanyoMDbEntityBase
        ' Always creates the base type, even when called on a derived instance such as
        ' LHanyoMDbEntity. It copies only the value properties listed below, so every ...ToString
        ' text in the copy stays Nothing, and members declared in DbEntityBase are not assigned
        ' here.
        Dim domain As New LHanyoMDbEntityBase()

        ' Reads go through Me, so overrides in a derived instance supply the values, while the
        ' writes run the base type's own setters.
        domain.MHanyoMUpdSeq = Me.MHanyoMUpdSeq
        domain.MstUpdKbn = Me.MstUpdKbn
        domain.MstDataStatKbn = Me.MstDataStatKbn
        domain.AddDateTime = Me.AddDateTime
        domain.UpdDateTime = Me.UpdDateTime
        domain.HanyoCode = Me.HanyoCode
        ' HanyoKey is copied as its Decimal, so a 0 that came from unparsable text arrives as a
        ' real 0.
        domain.HanyoKey = Me.HanyoKey
        domain.Key1Char = Me.Key1Char
        domain.Key2Char = Me.Key2Char
        domain.Key3Char = Me.Key3Char
        domain.Key1Number = Me.Key1Number
        domain.Key2Number = Me.Key2Number
        domain.Key3Number = Me.Key3Number
        domain.Naiyo1Char = Me.Naiyo1Char
        domain.Naiyo2Char = Me.Naiyo2Char
        domain.Naiyo3Char = Me.Naiyo3Char
        domain.Naiyo4Char = Me.Naiyo4Char
        domain.Naiyo5Char = Me.Naiyo5Char
        ' Nullable values copy with their HasValue state, so a missing Naiyo number stays missing
        ' in the copy.
        domain.Naiyo1Number = Me.Naiyo1Number
        domain.Naiyo2Number = Me.Naiyo2Number
        domain.Naiyo3Number = Me.Naiyo3Number
        domain.Naiyo4Number = Me.Naiyo4Number
        domain.Naiyo5Number = Me.Naiyo5Number
        domain.Naiyo1Float = Me.Naiyo1Float
        domain.Naiyo2Float = Me.Naiyo2Float
        domain.Naiyo3Float = Me.Naiyo3Float
        domain.Naiyo4Float = Me.Naiyo4Float
        domain.Naiyo5Float = Me.Naiyo5Float
        domain.Naiyo1Kbn = Me.Naiyo1Kbn
        domain.Naiyo2Kbn = Me.Naiyo2Kbn
        domain.Naiyo3Kbn = Me.Naiyo3Kbn
        domain.Naiyo4Kbn = Me.Naiyo4Kbn
        domain.Naiyo5Kbn = Me.Naiyo5Kbn

        Return domain
    End Function

#End Region '/Clone

End Class
End Namespace
