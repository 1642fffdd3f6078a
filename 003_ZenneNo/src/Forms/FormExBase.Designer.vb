Namespace Forms
Partial Class FormExBase

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If _myErrProvider IsNot Nothing Then
                    _myErrProvider.Dispose()
                End If
                If _errorToolTip IsNot Nothing Then
                    _errorToolTip.Dispose()
                End If
                _myErrFocusControl = Nothing
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
