Namespace Intfs
''' <summary>
''' PrinterName has no setter here, so this interface cannot change the printer; both functions
''' report their outcome as a Boolean.
''' </summary>
Public Interface IPrintOrderDialogMngArgs

    ''' <summary>印刷前に印刷指示ダイアログを表示するかどうか</summary>
    Property ShowPrintOrderDialog() As Boolean

    ''' <summary>印刷先のプリンタ名</summary>
    ReadOnly Property PrinterName() As String

    ''' <summary>ダイアログで指定された内容で印刷します。</summary>
    Function PrintForDialog(ByVal setting As Print.PrintOrderSetting) As Boolean

    ''' <summary>プリンタの選択ダイアログを表示し、OKならTrueを返します。</summary>
    Function ShowPrintDialog() As Boolean

End Interface
End Namespace
