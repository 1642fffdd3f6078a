Namespace Forms.Designer
    ''' <summary>
    ''' TextBoxExBase用のデザイナです。複数行でない場合は高さを変更できません
    ''' </summary>
    Public Class TextBoxExBaseDesigner
        Inherits System.Windows.Forms.Design.ControlDesigner

        ''' <summary>
        ''' Starts from the base rules and, for a single-line box, clears only the top and bottom
        ''' sizing bits, so width handles remain but height handles vanish; multiline boxes keep
        ''' every rule.
        ''' </summary>
        Public Overrides ReadOnly Property SelectionRules() As System.Windows.Forms.Design.SelectionRules
            Get
                Dim rules As System.Windows.Forms.Design.SelectionRules = MyBase.SelectionRules
                ' DirectCast assumes the designed control is a TextBox; any other control type
                ' throws InvalidCastException.
                If Not DirectCast(Me.Control, TextBox).Multiline Then
                    rules = rules And Not (System.Windows.Forms.Design.SelectionRules.TopSizeable Or System.Windows.Forms.Design.SelectionRules.BottomSizeable)
                End If
                Return rules
            End Get
        End Property
    End Class
End Namespace
