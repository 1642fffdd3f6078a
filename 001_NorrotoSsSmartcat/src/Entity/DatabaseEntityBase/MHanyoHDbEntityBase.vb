' Holds four string columns: HanyoCode, HanyoName and the AddDateTime and UpdDateTime timestamps.
' There are two copy paths. Clone copies every field, including any declared in base classes,
' through MemberwiseClone. CloneDbEntityBase builds a fresh MHanyoHDbEntityBase and copies only
' the four properties.
Namespace Entity.DatabaseEntityBase
Public Class MHanyoHDbEntityBase
    Inherits DbEntityBase
    Implements ICloneable

    Private _hanyoCode As String
    ''' <summary>
    ''' Timestamps are held as strings with no parsing or format check, so whatever text the caller
    ''' sets is returned unchanged.
    ''' </summary>
    Private _addDateTime As String
    Private _updDateTime As String
    Private _hanyoName As String


#Region " プロパティの定義 "
    Public Overridable Property HanyoCode() As String
        Get
            Return _hanyoCode
        End Get
        Set(ByVal value As String)
            _hanyoCode = value
        End Set
    End Property

    Public Overridable Property AddDateTime() As String
        Get
            Return _addDateTime
        End Get
        Set(ByVal value As String)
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

    Public Overridable Property HanyoName() As String
        Get
            Return _hanyoName
        End Get
        Set(ByVal value As String)
            _hanyoName = value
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
        Return Me.MemberwiseClone()
    End Function
#End Region

#Region "DbEntityBaseのCloneメソッド"
    ''' <summary>
    ''' DbEntityBaseのクローンを生成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CloneDbEntityBase() As MHanyoHDbEntityBase
        Dim entity As MHanyoHDbEntityBase

        ' Uses New rather than the runtime type, so when called on a subclass it still returns a
        ' plain MHanyoHDbEntityBase, and the values are read through the overridable getters.
        entity = New MHanyoHDbEntityBase
        entity.HanyoCode = Me.HanyoCode
        entity.AddDateTime = Me.AddDateTime
        entity.UpdDateTime = Me.UpdDateTime
        entity.HanyoName = Me.HanyoName

        Return entity
    End Function
#End Region

End Class
End Namespace
