Namespace YamatoService.Entity

    ''' <summary>
    ''' ヤマト運輸の出荷予定データ(広域／大口)1件分のエンティティ
    ''' </summary>
    ''' <remarks>
    ''' スペース削除を指定して作成すると、住所・名称項目に設定した値から半角・全角スペースを取り除きます。
    ''' </remarks>
    Public Class ShipmentPlanEntity

        ''' <summary>
        ''' Set once in the constructor and read by DeleteSpace on every assignment to a name or
        ''' address property, so all of them follow one rule for the entity's whole life.
        ''' </summary>
        Private ReadOnly _isSpaceDelete As Boolean

        ''' <summary>エンティティを作成します。</summary>
        ''' <param name="isSpaceDelete">住所・名称項目のスペースを削除する場合True</param>
        Public Sub New(ByVal isSpaceDelete As Boolean)
            _isSpaceDelete = isSpaceDelete
        End Sub

        ' 出力項目(出力順と桁数はShipmentPlanEdiFixedWriter.WriteFieldsで決まります)
        Public Property ShipmentNumber As String
        ''' <summary>
        ''' These plain properties store values exactly as given, including spaces and Nothing; only
        ''' the name and address properties further down pass through DeleteSpace.
        ''' </summary>
        Public Property InvoiceNumber As String
        Public Property TdkTel As String
        Public Property TdkZip As String
        Public Property TdkCode As String
        Public Property IriTel As String
        Public Property FareRequestCode As String
        Public Property FareRequestSubCode As String
        Public Property Filler1 As String
        Public Property Filler2 As String
        Public Property AssortmentCode As String
        Public Property ItemCode As String
        ''' <summary>
        ''' ItemName is a plain property, so its spaces are kept even when space deletion is on.
        ''' </summary>
        Public Property ItemName As String
        Public Property SizeCode As String
        Public Property HandlingCondition As String
        Public Property CoolKbn As String
        Public Property ShipmentPlanDate As String
        Public Property DeliveryAppointmentDay As String
        Public Property DeliveryAppointmentTime As String
        Public Property ShipmentKbn As String

        ''' <summary>品代金</summary>
        Public Property ItemPrice As Decimal?

        ' 住所・名称項目(スペース削除の対象)
        Private _tdkName As String
        Public Property TdkName As String
            Get
                Return _tdkName
            End Get
            Set(ByVal value As String)
                ' Spaces are removed at assignment, so the getter is a plain read and the original
                ' spacing cannot be recovered from the entity.
                _tdkName = DeleteSpace(value)
            End Set
        End Property

        Private _tdkAddr1 As String
        ''' <summary>
        ''' The four delivery address lines follow the same pattern as TdkName, and each line is
        ''' cleaned on its own, so a space that separated two lines is never an issue.
        ''' </summary>
        Public Property TdkAddr1 As String
            Get
                Return _tdkAddr1
            End Get
            Set(ByVal value As String)
                _tdkAddr1 = DeleteSpace(value)
            End Set
        End Property

        Private _tdkAddr2 As String
        Public Property TdkAddr2 As String
            Get
                Return _tdkAddr2
            End Get
            Set(ByVal value As String)
                _tdkAddr2 = DeleteSpace(value)
            End Set
        End Property

        Private _tdkAddr3 As String
        Public Property TdkAddr3 As String
            Get
                Return _tdkAddr3
            End Get
            Set(ByVal value As String)
                _tdkAddr3 = DeleteSpace(value)
            End Set
        End Property

        Private _tdkAddr4 As String
        Public Property TdkAddr4 As String
            Get
                Return _tdkAddr4
            End Get
            Set(ByVal value As String)
                _tdkAddr4 = DeleteSpace(value)
            End Set
        End Property

        Private _tdkSection1 As String
        ''' <summary>
        ''' Section names are cleaned like the addresses, so "営業 部" is stored as "営業部" when space
        ''' deletion is on.
        ''' </summary>
        Public Property TdkSection1 As String
            Get
                Return _tdkSection1
            End Get
            Set(ByVal value As String)
                _tdkSection1 = DeleteSpace(value)
            End Set
        End Property

        Private _tdkSection2 As String
        Public Property TdkSection2 As String
            Get
                Return _tdkSection2
            End Get
            Set(ByVal value As String)
                _tdkSection2 = DeleteSpace(value)
            End Set
        End Property

        Private _iriName As String
        ''' <summary>
        ''' The requester's name and address lines use the same setter rule as the delivery side, so
        ''' both parties are treated alike.
        ''' </summary>
        Public Property IriName As String
            Get
                Return _iriName
            End Get
            Set(ByVal value As String)
                _iriName = DeleteSpace(value)
            End Set
        End Property

        Private _iriAddr1 As String
        Public Property IriAddr1 As String
            Get
                Return _iriAddr1
            End Get
            Set(ByVal value As String)
                _iriAddr1 = DeleteSpace(value)
            End Set
        End Property

        Private _iriAddr2 As String
        Public Property IriAddr2 As String
            Get
                Return _iriAddr2
            End Get
            Set(ByVal value As String)
                _iriAddr2 = DeleteSpace(value)
            End Set
        End Property

        Private _iriAddr3 As String
        Public Property IriAddr3 As String
            Get
                Return _iriAddr3
            End Get
            Set(ByVal value As String)
                _iriAddr3 = DeleteSpace(value)
            End Set
        End Property

        Private _iriAddr4 As String
        Public Property IriAddr4 As String
            Get
                Return _iriAddr4
            End Get
            Set(ByVal value As String)
                _iriAddr4 = DeleteSpace(value)
            End Set
        End Property

        ''' <summary>スペース削除が指定されていれば半角・全角スペースを取り除きます。</summary>
        Private Function DeleteSpace(ByVal value As String) As String
            ' The fields are fixed-width in characters, so spaces in names and addresses would
            ' use up room that the text needs. Nothing stays Nothing.
            If Not _isSpaceDelete OrElse value Is Nothing Then Return value
            Return value.Replace(" ", "").Replace("　", "")
        End Function

    End Class

End Namespace
