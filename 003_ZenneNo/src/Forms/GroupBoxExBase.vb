' Extends the group box so that setting Enabled or Visible through this type also raises a
' notification, and holds a designer-editable list of linkage settings for other controls, as the
' ILinkControl interface requires. Each setter writes the base property first and then calls its
' On... method, which raises the event unless the control is in design mode. The properties are
' Overloads rather than Overrides, so an assignment made through a plain Control or GroupBox
' reference goes straight to the base and raises no event.
Imports ZenneNo.Const
Imports ZenneNo.Intfs
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing

Namespace Forms

    <ToolboxBitmap(GetType(GroupBox))> _
    Public Class GroupBoxExBase

        Inherits GroupBox
        Implements ILinkControl

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Created with the instance and exposed read-only, so the designer fills it item by item
        ''' through Content serialization and callers always work on this same list.
        ''' </summary>
        Private _linkControl As New List(Of LinkControlSetteing)
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        <Browsable(True)> _
        <Category("Extend - 動作")> _
        <Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。")> _
        Public ReadOnly Property LinkControl() As List(Of LinkControlSetteing) Implements ILinkControl.LinkControl
            Get
                Return _linkControl
            End Get
        End Property

        ''' <summary>
        ''' コントロールのEnabledが変更された場合に発生します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Event EnabledAnyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements ILinkControl.EnabledAnyChanged

        ''' <summary>
        ''' コントロールのVisibleが変更された場合に発生します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Event VisibleAnyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements ILinkControl.VisibleAnyChanged

        Public Overloads Property Enabled() As Boolean Implements ILinkControl.Enabled
            Get
                Return MyBase.Enabled
            End Get
            Set(ByVal value As Boolean)
                MyBase.Enabled = value
                ' Raised after the base value is set and without comparing it with the old value,
                ' so handlers see the new state and assigning the current value still fires the
                ' event.
                OnEnabledAnyChanged(New EventArgs)
            End Set
        End Property

        Public Overloads Property Visible() As Boolean Implements ILinkControl.Visible
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value
                OnVisibleAnyChanged(New EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' Enabled変更イベントを実行します。
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Friend Sub OnEnabledAnyChanged(ByVal e As System.EventArgs) Implements ILinkControl.OnEnabledAnyChanged
            ' Inside the designer the events are dropped, so linked behaviour does not run while
            ' the form is being edited.
            If Me.DesignMode Then Exit Sub
            RaiseEvent EnabledAnyChanged(Me, e)
        End Sub

        ''' <summary>
        ''' Visible変更イベントを実行します。
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Friend Sub OnVisibleAnyChanged(ByVal e As System.EventArgs) Implements ILinkControl.OnVisibleAnyChanged
            If Me.DesignMode Then Exit Sub
            RaiseEvent VisibleAnyChanged(Me, e)
        End Sub

    End Class

End Namespace
