Imports System.Runtime.InteropServices

Namespace Utility

    ''' <summary>
    ''' COMオブジェクトをUsingで解放するためのラッパーです。
    ''' </summary>
    ''' <remarks>Dispose時にCOMオブジェクトであれば参照カウントが0になるまで解放します。</remarks>
    Public Class ReleaseCom
        Implements IDisposable

        ''' <summary>
        ''' Cleared by Dispose, so a second Dispose does nothing and Com then returns Nothing.
        ''' </summary>
        Private _com As Object

        ''' <summary>解放対象のCOMオブジェクトを指定して作成します。</summary>
        ''' <param name="comObject">COMオブジェクト</param>
        Public Sub New(ByVal comObject As Object)
            _com = comObject
        End Sub

        ''' <summary>保持しているCOMオブジェクト</summary>
        Public ReadOnly Property Com() As Object
            Get
                Return _com
            End Get
        End Property

        ''' <summary>COMオブジェクトを解放します。</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' A managed object is only dropped, as ImportExcelReader.DisposeComObject does.
            If _com IsNot Nothing AndAlso Marshal.IsComObject(_com) Then
                ' ReleaseComObject returns the wrapper's remaining count; looping down to 0 frees
                ' the wrapper completely, so any other variable still pointing at the same COM
                ' object can no longer call it.
                Do While Marshal.ReleaseComObject(_com) > 0
                Loop
            End If
            _com = Nothing
        End Sub

    End Class

End Namespace
