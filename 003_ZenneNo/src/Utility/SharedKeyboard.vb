' Each function reports whether its modifier key is the only one of Ctrl, Alt and Shift held down,
' read from My.Computer.Keyboard at the moment of the call.
Namespace Utility

    ''' <summary>
    ''' 入力装置状態取得を行うプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' インスタンスを生成する必要はありません。
    ''' このクラスのプロシージャはすべてClass名から直接呼ぶことが出来ます。
    ''' </remarks>
    Public Class SharedKeyboard

        ''' <summary>
        ''' キーボードよりCTRLキーは押されているか返却する。
        ''' </summary>
        Public Shared Function CtrlKeyDown() As Boolean

            With My.Computer.Keyboard
                ' Not binds tighter than And, so this is True only for Ctrl alone. With Ctrl+Shift
                ' held, all three functions return False.
                If .CtrlKeyDown And Not .AltKeyDown And Not .ShiftKeyDown Then
                    Return True
                End If
            End With

            Return False

        End Function

        ''' <summary>
        ''' キーボードよりALTキーは押されているか返却する。
        ''' </summary>
        Public Shared Function AltKeyDown() As Boolean

            With My.Computer.Keyboard
                If Not .CtrlKeyDown And .AltKeyDown And Not .ShiftKeyDown Then
                    Return True
                End If
            End With

            Return False

        End Function

        ''' <summary>
        ''' キーボードよりSHIFTキーは押されているか返却する。
        ''' </summary>
        Public Shared Function ShiftKeyDown() As Boolean

            With My.Computer.Keyboard
                ' Shift held together with Ctrl or Alt returns False here as well.
                If Not .CtrlKeyDown And Not .AltKeyDown And .ShiftKeyDown Then
                    Return True
                End If
            End With

            Return False

        End Function

    End Class


End Namespace
