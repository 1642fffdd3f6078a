' A FlowLayoutPanel that exposes a designer-editable list of LinkControlSetteing entries and
' reports every change of Enabled or Visible through its own events. The Enabled and Visible
' setters are shadowed: each one first updates the base control and then calls the matching On...
' method, which raises the event except at design time.
Namespace Forms
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.FlowLayoutPanel))> _
Public Class FlowLayoutPanelExBase
  Inherits System.Windows.Forms.FlowLayoutPanel
  Implements ZenneNo.Intfs.ILinkControl

  'ILinkControlのメンバー
  Public Event EnabledAnyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements ZenneNo.Intfs.ILinkControl.EnabledAnyChanged
  Public Event VisibleAnyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements ZenneNo.Intfs.ILinkControl.VisibleAnyChanged

  ''' <summary>
  ''' Created together with the field, so the property never returns Nothing; because the property
  ''' is read-only, the designer adds its serialized items to this same instance.
  ''' </summary>
  Private _linkControl As System.Collections.Generic.List(Of LinkControlSetteing) = New System.Collections.Generic.List(Of LinkControlSetteing)

#Region " 公開プロパティ "
  <System.ComponentModel.Category("Extend - 動作"), System.ComponentModel.Browsable(True)> _
  <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)> _
  <System.ComponentModel.Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。")> _
  Public ReadOnly Property LinkControl() As Generic.List(Of LinkControlSetteing) Implements ZenneNo.Intfs.ILinkControl.LinkControl
    Get
      Return _linkControl
    End Get
  End Property
#End Region

#Region " ILinkControl実装 "
  ''' <summary>
  ''' ILinkControl実装 - Enabledが変わったことを知らせます。
  ''' </summary>
  Public Shadows Property Enabled() As Boolean Implements ZenneNo.Intfs.ILinkControl.Enabled
    Get
      Return MyBase.Enabled
    End Get
    Set(ByVal value As Boolean)
      ' The base value is set before the event fires, so handlers read the new state. The event
      ' fires on every assignment, even one that leaves the value unchanged. It fires only when
      ' the property is set through this type or the interface, because Shadows does not hook
      ' callers that use a base-class reference.
      MyBase.Enabled = value
      OnEnabledAnyChanged(New EventArgs)
    End Set
  End Property

  ''' <summary>
  ''' ILinkControl実装 - Visibleが変わったことを知らせます。
  ''' </summary>
  Public Shadows Property Visible() As Boolean Implements ZenneNo.Intfs.ILinkControl.Visible
    Get
      Return MyBase.Visible
    End Get
    Set(ByVal value As Boolean)
      MyBase.Visible = value
      OnVisibleAnyChanged(New EventArgs)
    End Set
  End Property

  ''' <summary>
  ''' ILinkControl実装 - EnabledAnyChangedイベントを発生させます。
  ''' </summary>
  Protected Friend Sub OnEnabledAnyChanged(ByVal e As System.EventArgs) Implements ZenneNo.Intfs.ILinkControl.OnEnabledAnyChanged
    If DesignMode = True Then
      Exit Sub
    End If
    RaiseEvent EnabledAnyChanged(Me, e)
  End Sub

  ''' <summary>
  ''' ILinkControl実装 - VisibleAnyChangedイベントを発生させます。
  ''' </summary>
  Protected Friend Sub OnVisibleAnyChanged(ByVal e As System.EventArgs) Implements ZenneNo.Intfs.ILinkControl.OnVisibleAnyChanged
    If DesignMode = True Then
      Exit Sub
    End If
    RaiseEvent VisibleAnyChanged(Me, e)
  End Sub
#End Region

End Class
End Namespace
