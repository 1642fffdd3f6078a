' Extends a WinForms Panel so that its Enabled and Visible changes raise events, and so that it
' can draw an optional etched 3D border. The shadowing Enabled and Visible setters update the base
' control and then raise EnabledAnyChanged or VisibleAnyChanged, except in design mode. The
' linked-control settings list is exposed for designer serialization. The border is painted in
' OnPaint. The whole panel is refreshed on scroll, on resize, and when a child moves while
' AutoScroll is on. Each child gets a LocationChanged handler when it is added and loses it when
' it is removed.
Imports ZenneNo.Intfs
Namespace Forms
    <System.Drawing.ToolboxBitmap(GetType(Panel))> _
    Public Class PanelExBase
        Inherits Panel
        Implements ILinkControl

        ''' <summary>ボーダースタイル独自設定</summary>
        Public Enum BorderStyleList
            ''' <summary>無し</summary>
            None = 0
            ''' <summary>Draw3Dで枠を描画</summary>
            Draw3D = 1
        End Enum
        ''' <summary>
        ''' Control Enabled変更イベント
        ''' </summary>
        Public Event EnabledAnyChanged As ILinkControl.EnabledAnyChangedEventHandler Implements ILinkControl.EnabledAnyChanged
        ''' <summary>
        ''' Control Visible変更イベント
        ''' </summary>
        Public Event VisibleAnyChanged As ILinkControl.VisibleAnyChangedEventHandler Implements ILinkControl.VisibleAnyChanged
        ''' <summary>ボーダースタイル設定</summary>
        Private _borderStyleEx As BorderStyleList = BorderStyleList.None
        ''' <summary>連動制御情報</summary>
        Private _linkControl As New List(Of LinkControlSetteing)
        ''' <summary>Panelにコントロールが追加されたとき追加のコントロールにLocationChangedの追加を行ったか</summary>
        Private _isAddLocationChangedEvent As Boolean = False

        ''' <summary>
        ''' リモート制御情報
        ''' </summary>
        <ComponentModel.Browsable(True), _
         ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content), _
         ComponentModel.Category("Extend - 動作"), _
         ComponentModel.Description("他のコントロールのEnabledやVisibleなどの連動情報を設定します。")> _
        Public ReadOnly Property LinkControl() As List(Of LinkControlSetteing) Implements ILinkControl.LinkControl
            Get
                ' Returns the field itself, so callers and the designer (Content serialization)
                ' fill the same list in place; that is why there is no setter.
                Return _linkControl
            End Get
        End Property

        ''' <summary>
        ''' Enabled設定（変更を通知する）
        ''' </summary>
        Public Shadows Property Enabled() As Boolean Implements ILinkControl.Enabled
            Get
                Return MyBase.Enabled
            End Get
            Set(ByVal value As Boolean)
                MyBase.Enabled = value
                ' Raised on every set, even when the value is unchanged. Because Shadows only
                ' hides the member, setting Enabled through a Panel or Control reference skips
                ' this and raises nothing.
                OnEnabledAnyChanged(New EventArgs())
            End Set
        End Property

        ''' <summary>
        ''' Visible設定（変更を通知する）
        ''' </summary>
        Public Shadows Property Visible() As Boolean Implements ILinkControl.Visible
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal value As Boolean)
                MyBase.Visible = value
                OnVisibleAnyChanged(New EventArgs())
            End Set
        End Property

        ''' <summary>
        ''' 変更を通知するコンポーネント用
        ''' </summary>
        ''' <param name="e">イベント情報</param>
        Protected Friend Sub OnEnabledAnyChanged(ByVal e As EventArgs) Implements ILinkControl.OnEnabledAnyChanged
            ' Listeners are not notified while the control is hosted in the designer.
            If Me.DesignMode Then
                Exit Sub
            End If
            RaiseEvent EnabledAnyChanged(Me, e)
        End Sub
        ''' <summary>
        ''' 変更を通知するコンポーネント用
        ''' </summary>
        ''' <param name="e">イベント情報</param>
        Protected Friend Sub OnVisibleAnyChanged(ByVal e As EventArgs) Implements ILinkControl.OnVisibleAnyChanged
            If Me.DesignMode Then
                Exit Sub
            End If
            RaiseEvent VisibleAnyChanged(Me, e)
        End Sub

        ''' <summary>
        ''' ボーダースタイル設定
        ''' </summary>
        <ComponentModel.Category("Extend - 表示"), _
         ComponentModel.DefaultValue(GetType(BorderStyleList), "None"), _
         ComponentModel.Description("拡張ボーダースタイルの設定を行います。"), _
         ComponentModel.Browsable(True)> _
        Public Property BorderStyleEx() As BorderStyleList
            Get
                Return _borderStyleEx
            End Get
            Set(ByVal value As BorderStyleList)
                _borderStyleEx = value
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' パネル描画処理
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Select Case _borderStyleEx
                Case BorderStyleList.None
                    'none
                Case BorderStyleList.Draw3D
                    ' The rectangle is one pixel larger than the control. For a 100x50 panel it is
                    ' 101x51, so its right and bottom outer lines fall past the control's edge.
                    ControlPaint.DrawBorder3D(e.Graphics, 0, 0, Me.Width + 1, Me.Height + 1, Border3DStyle.Etched, Border3DSide.All)
            End Select
            ' The border is drawn before the base painting, so Paint event handlers draw on top of
            ' it.
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>
        ''' スクロール時拡張境界線を書き直す
        ''' </summary>
        Protected Overrides Sub OnScroll(ByVal se As System.Windows.Forms.ScrollEventArgs)
            If _borderStyleEx <> BorderStyleList.None Then
                ' Refresh repaints the whole panel, so the border, which is drawn at client origin
                ' 0,0, is redrawn after the content scrolls.
                MyBase.Refresh()
            End If
            MyBase.OnScroll(se)
        End Sub

        ''' <summary>
        ''' サイズ変更時拡張境界線を書き直す
        ''' </summary>
        Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
            If _borderStyleEx <> BorderStyleList.None Then
                MyBase.Refresh()
            End If
            ' Same rule as scrolling: with no border the resize needs no extra repaint.
            MyBase.OnSizeChanged(e)
        End Sub
        Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
            ' _isAddLocationChangedEvent stays False everywhere in this class, so every added
            ' child gets the handler.
            If Not _isAddLocationChangedEvent Then
                AddHandler e.Control.LocationChanged, AddressOf AddControlLocationChanged
            End If
            MyBase.OnControlAdded(e)
        End Sub

        Protected Overrides Sub OnControlRemoved(ByVal e As System.Windows.Forms.ControlEventArgs)
            ' Detaches the handler that OnControlAdded attached, so a removed child's moves no
            ' longer refresh this panel.
            RemoveHandler e.Control.LocationChanged, AddressOf AddControlLocationChanged
            MyBase.OnControlRemoved(e)
        End Sub

        Private Sub AddControlLocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Without a border there is nothing extra to redraw. Without AutoScroll, a child's
            ' move triggers no repaint here.
            If BorderStyleEx = BorderStyleList.None Then Exit Sub
            If Not Me.AutoScroll Then Exit Sub
            Me.Refresh()
        End Sub
    End Class

End Namespace
