Namespace Intfs
''' <summary>
''' Writing and reading are a pair keyed by ControlValueAccessKey, with ControlValueOriginalKey used
''' only for OriginalKey, and IsControlValueManagement switches the pair on or off.
''' </summary>
Public Interface IControlValueManagement

    ''' <summary>保存・読込に使うキーの種類</summary>
    Property ControlValueAccessKey() As EnumType.ControlValueAccessKeyList

    ''' <summary>ControlValueAccessKeyがOriginalKeyの時に使うキー</summary>
    Property ControlValueOriginalKey() As String

    ''' <summary>保存された値をコントロールに読み込みます。</summary>
    Sub ControlValueRead()

    ''' <summary>コントロールの値を保存します。</summary>
    Sub ControlValueWrite()

    ''' <summary>値の保存・読込を行うかどうか</summary>
    Property IsControlValueManagement() As Boolean

End Interface
End Namespace
