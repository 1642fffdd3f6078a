' Provides a Label whose painting can be replaced by one of several patterned shapes, with
' optional gradient fills, marker dots, a clickable search icon and a cancellable clear operation.
' Each pattern property setter stores its value and calls MyRefresh, which repaints only in design
' mode or after the label has received a parent. OnPaint picks a DoPaint method from LabelStyle.
' Each DoPaint method copies the pattern colours into a MyPaintWorks snapshot, asks GetFillMode
' which branch to take, fills and outlines paths built by SharedGraphics, and passes the text to
' MyDrawString. The search icon is drawn last and hit-tested in OnMouseClick with the same
' geometry, so the clickable area matches the drawn icon.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports ZenneNo.Utility

Namespace Forms

    ''' <summary>
    ''' The toolbox shows the stock Label bitmap for this control. The class implements the clear
    ''' contract through IsControlClear, ControlClear and the two clearing events.
    ''' </summary>
    <ToolboxBitmap(GetType(Label))> _
    Public Class LabelExBase
        Inherits Label
        Implements Intfs.IControlClear

#Region "定数・列挙体用構造体"
        ''' <summary>
        ''' Selects the painting routine in OnPaint. None leaves painting to the base Label. Some
        ''' members share a routine: PatternA paints like RoundRect and Style_Title paints like
        ''' CircleRect. The R, B and WithMark variants only move the marker dots and the text area.
        ''' </summary>
        Public Enum LabelStyleList
            None
            CircleRect
            CircleRectWithMark
            CircleRectR
            CircleRectRWithMark
            CircleRectB
            CircleRectBWithMarkL
            CircleRectBWithMarR
            CircleRectBWithMarkB
            BevelRect
            RoundRect
            ''' <summary>角丸四角のパターン(RoundRectと同じ描画)</summary>
            PatternA
            ''' <summary>タイトルラベル用(CircleRectと同じ描画)</summary>
            Style_Title
        End Enum

        ''' <summary>
        ''' Chooses how the DoPaint methods fill the shape. GetFillMode reduces these four values to
        ''' the two branches the painters contain, Normal and WebGradation.
        ''' </summary>
        Public Enum LabelFillModeList
            Normal
            WebGradation
            ''' <summary>BackColorA→Bの左右方向のグラデーションで塗り潰し、枠はNormalと同じ</summary>
            HorizonGradation
            ''' <summary>BackColorAの単色で塗り潰して枠を描画(Normalと同じ描画)</summary>
            BorderFill
        End Enum

        ''' <summary>
        ''' Read only by MyDrawString. Any value other than Normal turns on the trimming loop there.
        ''' </summary>
        Public Enum LabelStringDrawControlModeList
            Normal
            WordWrap
        End Enum

        ''' <summary>
        ''' Per-paint copy of the pattern colours. The disabled-state branches overwrite fields of
        ''' this copy with greys, so the public Pattern properties are never changed by painting.
        ''' </summary>
        Private Class MyPaintWorks
            Public BackColorA As Color
            Public BackColorB As Color
            Public BackColorC As Color
            Public BackColorD As Color
            Public BorderColorA As Color
            Public BorderColorB As Color
            Public BorderColorC As Color
            Public BorderColorD As Color
            Public ForeColorA As Color
            Public ForeColorB As Color
            Public ForeColorC As Color

            ''' <summary>
            ''' Reads all eleven pattern colour properties from the label at construction, so the
            ''' snapshot reflects the property values at the start of the current paint.
            ''' </summary>
            Public Sub New(ByVal lbl As LabelExBase)
                With lbl
                    BackColorA = .PatternBackColorA
                    BackColorB = .PatternBackColorB
                    BackColorC = .PatternBackColorC
                    BackColorD = .PatternBackColorD

                    BorderColorA = .PatternBorderColorA
                    BorderColorB = .PatternBorderColorB
                    BorderColorC = .PatternBorderColorC
                    BorderColorD = .PatternBorderColorD

                    ForeColorA = .PatternForeColorA
                    ForeColorB = .PatternForeColorB
                    ForeColorC = .PatternForeColorC
                End With
            End Sub
        End Class

#End Region

#Region "イベント"
        ''' <summary>
        ''' Raised first by ControlClear. A handler that sets Cancel stops the clear before Text
        ''' changes and before ControlCleared is raised.
        ''' </summary>
        Public Event ControlClearing(sender As Object, e As ControlClearingEventArgs) Implements Intfs.IControlClear.ControlClearing

        ''' <summary>
        ''' Raised at the end of ControlClear whether or not Text was replaced, but not raised when
        ''' ControlClearing was cancelled.
        ''' </summary>
        Public Event ControlCleared(sender As Object, e As ControlClearedEventArgs) Implements Intfs.IControlClear.ControlCleared

        ''' <summary>
        ''' Raised from OnMouseClick when a left click lands inside the search icon rectangle. The
        ''' event args are built from the SearchLinkControls list.
        ''' </summary>
        Public Event SearchIconClick(sender As Object, e As SearchIconClickEventArgs)

#End Region

        ''' <summary>
        ''' Nothing is set up here. All state comes from field initialisers and from the designer
        ''' assigning properties.
        ''' </summary>
        Public Sub New()
        End Sub

#Region "プロパティ"
        ''' <summary>
        ''' This class only stores and returns the value. Nothing in the shown code reads it.
        ''' </summary>
        Private _loadParent As Control = Nothing

        <Description("ロード時に親コンテナとするコントロールを設定します。設定は拡張フォームで実行されます。"), _
        DefaultValue(GetType(Control), "Nothing"), _
        Category("Extend - 初期化"), Browsable(True)> _
        Public Property LoadParent() As Control
            Get
                Return _loadParent
            End Get
            Set(value As Control)
                _loadParent = value
            End Set
        End Property

        ''' <summary>
        ''' Gates only the Text assignment in ControlClear. The clearing events are raised
        ''' regardless of this flag.
        ''' </summary>
        Private _isControlClear As Boolean = False

        <Description("自動でクリア処理を行う場合はTrueを設定します。"), _
        DefaultValue(False), _
        Category("Extend - 初期化"), Browsable(True)> _
        Public Property IsControlClear() As Boolean Implements Intfs.IControlClear.IsControlClear
            Get
                Return _isControlClear
            End Get
            Set(value As Boolean)
                _isControlClear = value
            End Set
        End Property

        ''' <summary>
        ''' Becomes Text when ControlClear runs with IsControlClear set. It defaults to an empty
        ''' string.
        ''' </summary>
        Private _clearText As String = ""

        <Description("自動でクリア処理が行われた場合に設定される文字です"), _
        DefaultValue(""), _
        Category("Extend - 初期化"), Browsable(True)> _
        Public Property ClearText() As String
            Get
                Return _clearText
            End Get
            Set(value As String)
                _clearText = value
            End Set
        End Property

        ''' <summary>
        ''' The setter repaints through MyRefresh, so switching style takes effect at once in the
        ''' designer and, at run time, once the label has a parent.
        ''' </summary>
        Private _labelStyle As LabelStyleList = LabelStyleList.None

        <Description("パターン化されたスタイルを使用する場合はNone以外を選択してください。"), _
        Category("Extend - デザインパターン"), Browsable(True), _
        DefaultValue(GetType(LabelStyleList), "None")> _
        Public Property LabelStyle() As LabelStyleList
            Get
                Return _labelStyle
            End Get
            Set(value As LabelStyleList)
                _labelStyle = value
                MyRefresh()
            End Set
        End Property

        ''' <summary>
        ''' Actual branch selection happens in GetFillMode. The stored value is also read by
        ''' CreateFillBrush to decide between a horizontal gradient and a solid brush.
        ''' </summary>
        Private _labelFillMode As LabelFillModeList = LabelFillModeList.Normal

        <Description("パターン化されたスタイルの塗り潰しモードを選択してください。"), _
        Category("Extend - デザインパターン"), Browsable(True), _
        DefaultValue(GetType(LabelFillModeList), "Normal")> _
        Public Property LabelFillMode() As LabelFillModeList
            Get
                Return _labelFillMode
            End Get
            Set(value As LabelFillModeList)
                _labelFillMode = value
                MyRefresh()
            End Set
        End Property

        ''' <summary>
        ''' Stored mode for MyDrawString. Changing it repaints immediately because the trimming
        ''' result depends on it.
        ''' </summary>
        Private _labelStringDrawControlMode As LabelStringDrawControlModeList = LabelStringDrawControlModeList.Normal

        <Description("文字描画制御モードを選択してください。Normal以外を選択する場合は、テキストの位置を左寄せにしてください"), _
       Category("Extend - デザインパターン"), Browsable(True), _
       DefaultValue(GetType(LabelStringDrawControlModeList), "Normal")> _
        Public Property LabelStringDrawControlMode() As LabelStringDrawControlModeList
            Get
                Return _labelStringDrawControlMode
            End Get
            Set(value As LabelStringDrawControlModeList)
                _labelStringDrawControlMode = value
                MyRefresh()
            End Set
        End Property

        '背景色１
        Private _patternBackColorA As Color = Color.White
        ''' <summary>
        ''' Fill colour for the Normal branch, and the start colour of the horizontal gradient. In
        ''' WebGradation it is the colour at the top of the upper half.
        ''' </summary>
        <Description("拡張背景色１を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(GetType(Color), "White")> _
        Public Property PatternBackColorA() As Color
            Get
                Return _patternBackColorA
            End Get
            Set(value As Color)
                _patternBackColorA = value
                MyRefresh()
            End Set
        End Property

        '背景色２
        Private _patternBackColorB As Color = Color.White
        ''' <summary>
        ''' In WebGradation this is the end colour of the upper half's vertical gradient. In every
        ''' style with a marker it is the colour of the marker dots. In HorizonGradation it is the
        ''' right-hand end of the gradient.
        ''' </summary>
        <Description("拡張背景色２を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(GetType(Color), "White")> _
        Public Property PatternBackColorB() As Color
            Get
                Return _patternBackColorB
            End Get
            Set(value As Color)
                _patternBackColorB = value
                MyRefresh()
            End Set
        End Property

        '背景色３
        Private _patternBackColorC As Color = Color.White
        ''' <summary>
        ''' Used only by the WebGradation branches, as the starting colour of the lower half's
        ''' vertical gradient.
        ''' </summary>
        <Description("拡張背景色３を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(GetType(Color), "White")> _
        Public Property PatternBackColorC() As Color
            Get
                Return _patternBackColorC
            End Get
            Set(value As Color)
                _patternBackColorC = value
                MyRefresh()
            End Set
        End Property

        '背景色４
        Private _patternBackColorD As Color = Color.White
        ''' <summary>
        ''' Used only by the WebGradation branches, as the ending colour of the lower half's
        ''' vertical gradient, at the bottom edge.
        ''' </summary>
        <Description("拡張背景色４を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(GetType(Color), "White")> _
        Public Property PatternBackColorD() As Color
            Get
                Return _patternBackColorD
            End Get
            Set(value As Color)
                _patternBackColorD = value
                MyRefresh()
            End Set
        End Property

        '線色１
        Private _patternBorderColorA As Color = Color.White
        ''' <summary>
        ''' Outline colour in the Normal branch. In WebGradation it is the top colour of the upper
        ''' outline's vertical gradient.
        ''' </summary>
        <Description("拡張線色１を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(GetType(Color), "White")> _
        Public Property PatternBorderColorA() As Color
            Get
                Return _patternBorderColorA
            End Get
            Set(value As Color)
                _patternBorderColorA = value
                MyRefresh()
            End Set
        End Property

        '線色２
        Private _patternBorderColorB As Color = Color.White
        ''' <summary>
        ''' Used by the WebGradation branches as the colour the upper outline gradient reaches at
        ''' the middle of the label.
        ''' </summary>
        <Description("拡張線色２を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(GetType(Color), "White")> _
        Public Property PatternBorderColorB() As Color
            Get
                Return _patternBorderColorB
            End Get
            Set(value As Color)
                _patternBorderColorB = value
                MyRefresh()
            End Set
        End Property

        '線色３
        Private _patternBorderColorC As Color = Color.White
        ''' <summary>
        ''' Used by the WebGradation branches as the starting colour of the lower outline gradient.
        ''' </summary>
        <Description("拡張線色３を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(GetType(Color), "White")> _
        Public Property PatternBorderColorC() As Color
            Get
                Return _patternBorderColorC
            End Get
            Set(value As Color)
                _patternBorderColorC = value
                MyRefresh()
            End Set
        End Property

        '線色４
        Private _patternBorderColorD As Color = Color.White
        ''' <summary>
        ''' Used by the WebGradation branches as the ending colour of the lower outline gradient.
        ''' </summary>
        <Description("拡張線色４を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(GetType(Color), "White")> _
        Public Property PatternBorderColorD() As Color
            Get
                Return _patternBorderColorD
            End Get
            Set(value As Color)
                _patternBorderColorD = value
                MyRefresh()
            End Set
        End Property

        '前景色１
        Private _patternForeColorA As Color = Color.Black
        ''' <summary>
        ''' The only foreground colour the DoPaint methods pass to MyDrawString. It is replaced by
        ''' grey in the snapshot when the label is disabled.
        ''' </summary>
        <Description("拡張前景色１を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(GetType(Color), "Black")> _
        Public Property PatternForeColorA() As Color
            Get
                Return _patternForeColorA
            End Get
            Set(value As Color)
                _patternForeColorA = value
                MyRefresh()
            End Set
        End Property

        '前景色２
        Private _patternForeColorB As Color = Color.Black
        <Description("拡張前景色２を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(GetType(Color), "Black")> _
        Public Property PatternForeColorB() As Color
            Get
                Return _patternForeColorB
            End Get
            Set(value As Color)
                _patternForeColorB = value
                MyRefresh()
            End Set
        End Property

        '前景色３
        Private _patternForeColorC As Color = Color.Black
        <Description("拡張前景色３を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(GetType(Color), "Black")> _
        Public Property PatternForeColorC() As Color
            Get
                Return _patternForeColorC
            End Get
            Set(value As Color)
                _patternForeColorC = value
                MyRefresh()
            End Set
        End Property

        '線の太さ１
        Private _patternBorderSizeA As Single = 1.0F
        ''' <summary>
        ''' Outline pen width, and also an inset for the marker and text positions. Any outline is
        ''' drawn only when this value is at least 1; for example, 0.5 gives a fill with no border.
        ''' Exactly 1 also makes the WebGradation lower half overlap the upper half by one pixel.
        ''' </summary>
        <Description("拡張線サイズ１を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(1.0F)> _
        Public Property PatternBorderSizeA() As Single
            Get
                Return _patternBorderSizeA
            End Get
            Set(value As Single)
                _patternBorderSizeA = value
                MyRefresh()
            End Set
        End Property

        '線の太さ２
        Private _patternBorderSizeB As Single = 1.0F
        ''' <summary>
        ''' Stored and repainted like the other pattern properties.
        ''' </summary>
        <Description("拡張線サイズ２を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(1.0F)> _
        Public Property PatternBorderSizeB() As Single
            Get
                Return _patternBorderSizeB
            End Get
            Set(value As Single)
                _patternBorderSizeB = value
                MyRefresh()
            End Set
        End Property

        '線の太さ３
        Private _patternBorderSizeC As Single = 1.0F
        ''' <summary>
        ''' Stored and repainted like the other pattern properties.
        ''' </summary>
        <Description("拡張線サイズ３を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(1.0F)> _
        Public Property PatternBorderSizeC() As Single
            Get
                Return _patternBorderSizeC
            End Get
            Set(value As Single)
                _patternBorderSizeC = value
                MyRefresh()
            End Set
        End Property

        '角丸１
        Private _patternCornerSizeA As Single = 4.0F
        ''' <summary>
        ''' Corner size for BevelRect and RoundRect. BevelRect passes it to SharedGraphics
        ''' unchanged. RoundRect passes twice the value, so the default 4 becomes 8.
        ''' </summary>
        <Description("拡張角のサイズ１を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(4.0F)> _
        Public Property PatternCornerSizeA() As Single
            Get
                Return _patternCornerSizeA
            End Get
            Set(value As Single)
                _patternCornerSizeA = value
                MyRefresh()
            End Set
        End Property

        '角丸２
        Private _patternCornerSizeB As Single = 4.0F
        ''' <summary>
        ''' Stored and repainted like the other pattern properties.
        ''' </summary>
        <Description("拡張角のサイズ２を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(4.0F)> _
        Public Property PatternCornerSizeB() As Single
            Get
                Return _patternCornerSizeB
            End Get
            Set(value As Single)
                _patternCornerSizeB = value
                MyRefresh()
            End Set
        End Property

        '角丸３
        Private _patternCornerSizeC As Single = 4.0F
        ''' <summary>
        ''' Stored and repainted like the other pattern properties.
        ''' </summary>
        <Description("拡張角のサイズ３を取得／設定します。"), _
         Category("Extend - デザインパターン"), Browsable(True), _
         DefaultValue(4.0F)> _
        Public Property PatternCornerSizeC() As Single
            Get
                Return _patternCornerSizeC
            End Get
            Set(value As Single)
                _patternCornerSizeC = value
                MyRefresh()
            End Set
        End Property

        ''' <summary>
        ''' Controls both drawing of the icon in OnPaint and hit-testing in OnMouseClick. While it
        ''' is False, clicks never raise SearchIconClick.
        ''' </summary>
        Private _showSearchIcon As Boolean = False

        <Description("検索アイコンの表示する場合はTrueを設定します。"), _
         Category("Extend - アイコン"), Browsable(True), DefaultValue(False)> _
        Public Property ShowSearchIcon() As Boolean
            Get
                Return _showSearchIcon
            End Get
            Set(value As Boolean)
                _showSearchIcon = value
                MyRefresh()
            End Set
        End Property

        ''' <summary>
        ''' Holds control names, not control references. SetSearchLinkControl adds each name at most
        ''' once. The list is created with the label and exists for its whole life.
        ''' </summary>
        Private _searchLinkControls As New List(Of String)

        ''' <summary>
        ''' Hidden from the property grid and has no setter. Callers can still change the returned
        ''' list directly, because the property exposes the same instance that the event args are
        ''' built from.
        ''' </summary>
        <Description("検索アイコンクリック時の検索連動するコントロール名を格納した配列を取得します。"), _
         Category("Extend - 検索"), Browsable(False)> _
        Public ReadOnly Property SearchLinkControls() As List(Of String)
            Get
                Return _searchLinkControls
            End Get
        End Property

#End Region

#Region "オーバーライド"
        ''' <summary>
        ''' The hit test includes both edges of the icon rectangle. For a 16×16 image on a label 100
        ''' wide and 24 high, the icon spans X 82..98 and Y 4..20 inclusive. The base handler runs
        ''' afterwards in every case, so MouseClick subscribers see icon clicks too.
        ''' </summary>
        Protected Overrides Sub OnMouseClick(e As System.Windows.Forms.MouseEventArgs)
            If _showSearchIcon AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                ' The rectangle is recomputed from the current size on each click, so it follows
                ' resizes the same way the drawing does.
                Dim img = GetDrawSearchIconRect()
                If (img.X <= e.X AndAlso img.X + img.Width >= e.X AndAlso _
                    img.Y <= e.Y AndAlso img.Y + img.Height >= e.Y) Then
                    Dim ex As New SearchIconClickEventArgs(_searchLinkControls)
                    RaiseEvent SearchIconClick(Me, ex)
                End If
            End If
            MyBase.OnMouseClick(e)
        End Sub

#End Region

#Region "変数"
        ''' <summary>
        ''' Set only by the ParentChanged handler and never reset. MyRefresh reads it to skip
        ''' run-time repaints until the label sits in a container.
        ''' </summary>
        Private _isInitComplete As Boolean = False
#End Region

#Region "イベント・デリゲート"
        ''' <summary>
        ''' The painters swap in grey colours when disabled, and GetFillMode and CreateFillBrush
        ''' change branch, so a repaint is needed when Enabled changes.
        ''' </summary>
        Private Sub LabelExBase_EnabledChanged(sender As Object, e As System.EventArgs) Handles MyBase.EnabledChanged
            MyRefresh()
        End Sub

        ''' <summary>
        ''' Any parent change marks initialisation complete, including one that sets the parent to
        ''' Nothing. From then on property setters repaint at run time.
        ''' </summary>
        Private Sub LabelExBase_ParentChanged(sender As Object, e As EventArgs) Handles MyBase.ParentChanged
            _isInitComplete = True
        End Sub

        ''' <summary>
        ''' Custom styles read TextAlign in MyDrawString, so a repaint is needed when it changes.
        ''' </summary>
        Private Sub LabelExBase_TextAlignChanged(sender As Object, e As EventArgs) Handles Me.TextAlignChanged
            MyRefresh()
        End Sub

#End Region

#Region "内部処理・共有関数"

        ''' <summary>
        ''' クリア処理
        ''' </summary>
        Public Sub ControlClear() Implements Intfs.IControlClear.ControlClear
            ' A fresh args object is created each time, so Cancel starts cleared and only a
            ' ControlClearing handler can set it.
            Dim cancel As New ControlClearingEventArgs
            RaiseEvent ControlClearing(Me, cancel)
            If cancel.Cancel Then
                Return
            End If
            If IsControlClear Then
                Text = _clearText
            End If
            Dim e As New ControlClearedEventArgs
            RaiseEvent ControlCleared(Me, e)
        End Sub

        ''' <summary>
        ''' 検索アイコンのクリックで検索を連動するコントロールをリストに格納します
        ''' </summary>
        ''' <param name="ctl">連動検索を行う対象コントロール</param>
        Protected Friend Sub SetSearchLinkControl(ByVal ctl As Control)
            ' Duplicates are detected by name with the default string comparison, so names that
            ' differ only in letter case are both kept.
            If _searchLinkControls.Contains(ctl.Name) Then
                Return
            End If
            _searchLinkControls.Add(ctl.Name)
        End Sub

        ''' <summary>
        ''' パターン化されたスタイルで描画します
        ''' </summary>
        ''' <param name="e">描画イベントオブジェクト.</param>
        Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
            ' With None, the base Label draws everything, including its own text. Every other enum
            ' member has a case below, and those routines draw the text themselves instead.
            If _labelStyle = LabelStyleList.None Then
                MyBase.OnPaint(e)
            Else
                Select Case _labelStyle
                    Case LabelStyleList.CircleRect, LabelStyleList.Style_Title
                        DoPaintCircleRect(e, False)
                    Case LabelStyleList.CircleRectWithMark
                        DoPaintCircleRect(e, True)
                    Case LabelStyleList.CircleRectR
                        DoPaintCircleRectR(e, False)
                    Case LabelStyleList.CircleRectRWithMark
                        DoPaintCircleRectR(e, True)
                    Case LabelStyleList.CircleRectB
                        DoPaintCircleRectB(e, False, False)
                    Case LabelStyleList.CircleRectBWithMarkL
                        DoPaintCircleRectB(e, True, False)
                    Case LabelStyleList.CircleRectBWithMarR
                        DoPaintCircleRectB(e, False, True)
                    Case LabelStyleList.CircleRectBWithMarkB
                        DoPaintCircleRectB(e, True, True)
                    Case LabelStyleList.BevelRect
                        DoPaintBevelRect(e)
                    Case LabelStyleList.RoundRect, LabelStyleList.PatternA
                        DoPaintRoundRect(e)
                End Select
            End If
            ' The icon is drawn after the style, so it sits on top of the shape and the text. The
            ' text area is not shortened to make room for it.
            If ShowSearchIcon Then
                ' The image returned by GetSearchIcon is disposed after each use, both here and in
                ' the two geometry helpers.
                Using img = GetSearchIcon()
                    Dim pnt = GetDrawSearchIconPoint(img)
                    If Me.Enabled Then
                        e.Graphics.DrawImage(img, pnt)
                    Else
                        ' When disabled, the icon is drawn greyed against the control's BackColor
                        ' rather than against the pattern colours.
                        ControlPaint.DrawImageDisabled(e.Graphics, img, pnt.X, pnt.Y, Me.BackColor)
                    End If
                End Using
            End If
        End Sub

        ''' <summary>
        ''' グラデーション描画
        ''' </summary>
        Private Sub MyFillPathGradient(ByVal g As Graphics, ByVal ps As GraphicsPath, _
                                       ByVal colorA As Color, ByVal colorB As Color)
            ' The gradient rectangle is the path's own bounds, so the colour runs from colorA at
            ' the path's top edge to colorB at its bottom edge, whatever the path's position.
            Using b As New System.Drawing.Drawing2D.LinearGradientBrush(ps.GetBounds, _
                                                                        colorA, _
                                                                        colorB, _
                                                                        LinearGradientMode.Vertical)
                g.FillPath(b, ps)
            End Using
        End Sub

        ''' <summary>
        ''' グラデーション描画
        ''' </summary>
        Private Sub MyDrawPathGradient(ByVal g As Graphics, ByVal rect As RectangleF, _
                                       ByVal ps As GraphicsPath, _
                                       ByVal colorA As Color, ByVal colorB As Color)
            ' The gradient is laid over the given rectangle, not the path bounds, so callers
            ' control where along the outline the colour changes. The pen width is always
            ' PatternBorderSizeA.
            Using b As New Drawing2D.LinearGradientBrush(rect, colorA, colorB, LinearGradientMode.Vertical)
                Using p As New Pen(b, PatternBorderSizeA)
                    g.DrawPath(p, ps)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' 文字描画
        ''' </summary>
        Private Sub MyDrawString(ByVal g As Graphics, ByVal dRect As RectangleF, ByVal dColor As Color)

            ' Copies the caller's rectangle so the padding adjustment below does not change the
            ' caller's value.
            Dim rect As New System.Drawing.RectangleF(dRect.X, dRect.Y, dRect.Width, dRect.Height)
            Dim drawText As String = Me.Text

            ' Shrinks the area by the control's Padding. For example, a width of 81 with Padding 3
            ' on the left and 3 on the right leaves 75 for the text, starting 3 further right.
            rect.X += Me.Padding.Left
            rect.Y += Me.Padding.Top
            rect.Width -= Me.Padding.Left + Me.Padding.Right
            rect.Height -= Me.Padding.Top + Me.Padding.Bottom

            Using brs As New SolidBrush(dColor)
                Using sf As New StringFormat()

                    ' Maps the horizontal part of TextAlign: every Left value becomes Near, every
                    ' Center value becomes Center, and the remaining Right values fall to Far.
                    Select Case TextAlign
                        Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                            sf.Alignment = StringAlignment.Near
                        Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
                            sf.Alignment = StringAlignment.Center
                        Case Else
                            sf.Alignment = StringAlignment.Far
                    End Select

                    Dim baseString = g.MeasureString(Me.Text, Me.Font)
                    ' Maps the vertical part the same way: Bottom becomes Far, Middle becomes
                    ' Center, and the Top values fall to Near.
                    Select Case TextAlign
                        Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                            sf.LineAlignment = StringAlignment.Far
                        Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                            sf.LineAlignment = StringAlignment.Center
                        Case Else
                            sf.LineAlignment = StringAlignment.Near
                    End Select

                    If _labelStringDrawControlMode <> LabelStringDrawControlModeList.Normal Then
                        Select Case _labelStringDrawControlMode
                            Case LabelStringDrawControlModeList.WordWrap
                                ' This mode does not wrap. It removes characters from the end one
                                ' at a time until the measured width is at most rect.Width.
                                ' That is why the property description asks for left
                                ' alignment: the start of the text is kept. Each removed character
                                ' costs one MeasureString call.
                                Do Until (g.MeasureString(drawText, Me.Font).Width <= rect.Width)
                                    ' Stops at an empty string. When padding leaves a zero or
                                    ' negative width, even nothing can fit, so without this check
                                    ' Remove would be called on an empty string and throw.
                                    If drawText.Length = 0 Then
                                        Exit Do
                                    End If
                                    drawText = drawText.Remove(drawText.Length - 1)
                                Loop
                        End Select
                    End If
                    ' Draws the possibly trimmed text inside the padded rectangle. In Normal mode
                    ' the untrimmed Text is drawn, and GDI+ clips or wraps it within the
                    ' rectangle.
                    g.DrawString(drawText, Me.Font, brs, rect, sf)
                End Using
            End Using

        End Sub

        ''' <summary>
        ''' 描画モードを取得
        ''' </summary>
        Private Function GetFillMode() As LabelFillModeList
            ' Starts from the stored mode. Only WebGradation and Normal can be returned.
            Dim res As LabelFillModeList
            res = _labelFillMode
            ' A disabled WebGradation label falls back to the solid Normal branch, where the grey
            ' disabled colours are applied. So each disabled paint goes through the Normal branch.
            If Not Me.Enabled AndAlso _labelFillMode = LabelFillModeList.WebGradation Then
                res = LabelFillModeList.Normal
            End If
            ' Both are drawn by the Normal branches: BorderFill is exactly the solid fill with its
            ' border, and HorizonGradation differs only in the brush from CreateFillBrush.
            If _labelFillMode = LabelFillModeList.HorizonGradation OrElse _labelFillMode = LabelFillModeList.BorderFill Then
                res = LabelFillModeList.Normal
            End If
            Return res
        End Function

        ''' <summary>
        ''' Normal描画の塗り潰しブラシ(HorizonGradationは左から右へBackColorA→Bのグラデーション)
        ''' </summary>
        Private Function CreateFillBrush(ByVal ps As GraphicsPath, ByVal mpw As MyPaintWorks) As Brush
            ' A disabled label keeps the solid grey of the Normal branches, as WebGradation does.
            If Me.Enabled AndAlso _labelFillMode = LabelFillModeList.HorizonGradation Then
                ' The returned brush belongs to the caller. Each caller disposes it with a Using
                ' block right after FillPath. The gradient spans the path's bounds from left to
                ' right.
                Return New LinearGradientBrush(ps.GetBounds, mpw.BackColorA, mpw.BackColorB, LinearGradientMode.Horizontal)
            End If
            Return New SolidBrush(mpw.BackColorA)
        End Function

        ''' <summary>
        ''' 検索アイコン
        ''' </summary>
        Private Function GetSearchIcon() As Image
            ' Takes the image from the project resources. Callers wrap the result in Using and
            ' dispose it once they have its size or have drawn it.
            Return My.Resources.search16
        End Function

        ''' <summary>
        ''' 検索アイコン描画場所
        ''' </summary>
        Private Function GetDrawSearchIconPoint() As Point
            ' Convenience overload that loads the icon only to measure it.
            Using img = GetSearchIcon()
                Return GetDrawSearchIconPoint(img)
            End Using
        End Function

        ''' <summary>
        ''' 検索アイコン描画場所
        ''' </summary>
        Private Function GetDrawSearchIconPoint(img As Image) As Point
            ' Places the icon 2 pixels from the right edge and centres it vertically with integer
            ' division. A label 100×25 with a 16×16 icon gives (82, 4), since (25 − 16) \ 2 = 4.
            Return New Point(Me.Width - img.Width - 2, (Me.Height - img.Height) \ 2)
        End Function

        ''' <summary>
        ''' 検索アイコン描画サイズ位置
        ''' </summary>
        Private Function GetDrawSearchIconRect() As Rectangle
            ' Convenience overload that loads the icon only to measure it. OnMouseClick uses it
            ' for hit-testing.
            Using img = GetSearchIcon()
                Return GetDrawSearchIconRect(img)
            End Using
        End Function

        ''' <summary>
        ''' 検索アイコン描画サイズ位置
        ''' </summary>
        Private Function GetDrawSearchIconRect(img As Image) As Rectangle
            ' Uses the same X and Y formulas as GetDrawSearchIconPoint, so the clickable rectangle
            ' covers exactly the drawn image.
            Return New Rectangle(Me.Width - img.Width - 2, (Me.Height - img.Height) \ 2, img.Width, img.Height)
        End Function


        ''' <summary>
        ''' 丸四角（マーカー可）で描画する
        ''' </summary>
        Private Sub DoPaintCircleRect(ByVal e As System.Windows.Forms.PaintEventArgs, _
                              ByVal isMark As Boolean)
            ' Labels of 10 pixels or less in either dimension paint nothing at all, neither the
            ' shape nor the text. Only the search icon, added afterwards by OnPaint, can still
            ' appear.
            If Me.Height <= 10 OrElse Me.Width <= 10 Then Return
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim dRect = SharedGraphics.CreateRectangleF(Me.Width, Me.Height, _
                                                        Me.PatternBorderSizeA)
            ' Takes a fresh colour snapshot so the grey overrides below stay local to this paint.
            Dim mpw As New MyPaintWorks(Me)
            Select Case GetFillMode()
                Case LabelFillModeList.Normal
                    ' Disabled colours: Silver fill, Gray marker, outline and text. The marker
                    ' colour changes because the marker is painted with BackColorB.
                    If Not Me.Enabled Then
                        mpw.BackColorA = Color.Silver
                        mpw.BackColorB = Color.Gray
                        mpw.BorderColorA = Color.Gray
                        mpw.ForeColorA = Color.Gray
                    End If
                    Dim ps = SharedGraphics.CreatePathCircleRectL(dRect)
                    Using b As Brush = CreateFillBrush(ps, mpw)
                        e.Graphics.FillPath(b, ps)
                    End Using
                    ' The outline is drawn only when the width is at least 1. Smaller widths leave
                    ' the fill without a border.
                    If PatternBorderSizeA - 1 >= 0 Then
                        Using p As New Pen(mpw.BorderColorA, PatternBorderSizeA)
                            e.Graphics.DrawPath(p, ps)
                        End Using
                    End If
                    ' The path is disposed by hand here, not with Using, so an exception between
                    ' creation and this line would skip the disposal.
                    ps.Dispose()
                Case LabelFillModeList.WebGradation
                    ' The upper half is the top half of the drawing rectangle. For a height of 20
                    ' it is 10 high, starting at dRect.Y.
                    Dim dRectTop As New RectangleF(dRect.X, dRect.Y, dRect.Width, dRect.Height / 2)
                    Dim ps = SharedGraphics.CreatePathCircleRectLForTop(dRectTop, True)
                    MyFillPathGradient(e.Graphics, ps, mpw.BackColorA, mpw.BackColorB)
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathCircleRectLForTop(dRectTop, False)
                    If PatternBorderSizeA - 1 >= 0 Then
                        ' The gradient rectangle starts at the control origin and ends at the far
                        ' corner of the upper half. The outline therefore runs from BorderColorA
                        ' at the top to BorderColorB at the middle.
                        Dim bufctl As New RectangleF(0, 0, dRectTop.Width + dRectTop.X, dRectTop.Height + dRectTop.Y)
                        MyDrawPathGradient(e.Graphics, bufctl, ps, mpw.BorderColorA, mpw.BorderColorB)
                    End If
                    ' The lower half starts at dRectTop.Height and takes the remaining height, so
                    ' an odd height gives the extra pixel to the bottom.
                    Dim dRectBottom As New RectangleF(dRect.X, dRectTop.Height, dRect.Width, dRect.Height - dRectTop.Height)
                    ' With a 1-pixel border, the lower half is moved up and made 1 taller, so the
                    ' two halves overlap by a pixel instead of only touching.
                    If PatternBorderSizeA = 1 Then
                        dRectBottom.Y -= 1
                        dRectBottom.Height += 1
                    End If
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathCircleRectLForBottom(dRectBottom, True)
                    MyFillPathGradient(e.Graphics, ps, mpw.BackColorC, mpw.BackColorD)
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathCircleRectLForBottom(dRectBottom, False)
                    If PatternBorderSizeA - 1 >= 0 Then
                        Dim bufctl As New RectangleF(dRectBottom.X, dRectBottom.Y, dRectBottom.Width + dRectBottom.X, dRectBottom.Height + dRectBottom.Y)
                        MyDrawPathGradient(e.Graphics, bufctl, ps, mpw.BorderColorC, mpw.BorderColorD)
                    End If
                    ps.Dispose()
            End Select
            ' The marker is a 10×10 dot centred on (Height − 1) / 2, inset border + 3 from the
            ' left. With Height 25 and border 1 it covers X 4..14 and Y 7..17.
            If isMark Then
                Using b As New SolidBrush(mpw.BackColorB)
                    Dim y As Single = (Me.Height - 1) / 2
                    e.Graphics.FillEllipse(b, PatternBorderSizeA + 3, y - 5, 10, 10)
                End Using
            End If
            ' Text area: with a marker, X = 10 + border + 5, so 16 for border 1; without one it
            ' starts at border + 5. Width = Width − border − X − 2, so a label 100 wide with a
            ' marker gets 81. MyDrawString then subtracts Padding.
            Dim rect As New RectangleF
            Dim buf As Single = 10
            If Not isMark Then buf = 0
            With rect
                .X = buf + PatternBorderSizeA + 5
                .Y = 1
                .Width = Me.Width - PatternBorderSizeA - .X - 2
                .Height = Me.Height
            End With
            MyDrawString(e.Graphics, rect, mpw.ForeColorA)
        End Sub

        ''' <summary>
        ''' 丸四角（マーカー可）で描画する
        ''' </summary>
        Private Sub DoPaintCircleRectR(ByVal e As System.Windows.Forms.PaintEventArgs, _
                              ByVal isMark As Boolean)
            ' Same size guard as DoPaintCircleRect. Small labels paint nothing in this style.
            If Me.Height <= 10 OrElse Me.Width <= 10 Then Return
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim dRect = SharedGraphics.CreateRectangleF(Me.Width, Me.Height, _
                                                        Me.PatternBorderSizeA)
            Dim mpw As New MyPaintWorks(Me)
            ' Same branch structure as DoPaintCircleRect, using the R path builders. Only the
            ' marker and text geometry below differ.
            Select Case GetFillMode()
                Case LabelFillModeList.Normal
                    ' Disabled colours: Silver fill, Gray marker, outline and text.
                    If Not Me.Enabled Then
                        mpw.BackColorA = Color.Silver
                        mpw.BackColorB = Color.Gray
                        mpw.BorderColorA = Color.Gray
                        mpw.ForeColorA = Color.Gray
                    End If
                    Dim ps = SharedGraphics.CreatePathCircleRectR(dRect)
                    Using b As Brush = CreateFillBrush(ps, mpw)
                        e.Graphics.FillPath(b, ps)
                    End Using
                    ' The outline is drawn only when the width is at least 1.
                    If PatternBorderSizeA - 1 >= 0 Then
                        Using p As New Pen(mpw.BorderColorA, PatternBorderSizeA)
                            e.Graphics.DrawPath(p, ps)
                        End Using
                    End If
                    ps.Dispose()
                Case LabelFillModeList.WebGradation
                    Dim dRectTop As New RectangleF(dRect.X, dRect.Y, dRect.Width, dRect.Height / 2)
                    Dim ps = SharedGraphics.CreatePathCircleRectRForTop(dRectTop, True)
                    MyFillPathGradient(e.Graphics, ps, mpw.BackColorA, mpw.BackColorB)
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathCircleRectRForTop(dRectTop, False)
                    If PatternBorderSizeA - 1 >= 0 Then
                        Dim bufctl As New RectangleF(0, 0, dRectTop.Width + dRectTop.X, dRectTop.Height + dRectTop.Y)
                        MyDrawPathGradient(e.Graphics, bufctl, ps, mpw.BorderColorA, mpw.BorderColorB)
                    End If
                    ' The lower half takes the remaining height. With a 1-pixel border it overlaps
                    ' the upper half by one pixel.
                    Dim dRectBottom As New RectangleF(dRect.X, dRectTop.Height, dRect.Width, dRect.Height - dRectTop.Height)
                    If PatternBorderSizeA = 1 Then
                        dRectBottom.Y -= 1
                        dRectBottom.Height += 1
                    End If
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathCircleRectRForBottom(dRectBottom, True)
                    MyFillPathGradient(e.Graphics, ps, mpw.BackColorC, mpw.BackColorD)
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathCircleRectRForBottom(dRectBottom, False)
                    If PatternBorderSizeA - 1 >= 0 Then
                        Dim bufctl As New RectangleF(dRectBottom.X, dRectBottom.Y, dRectBottom.Width + dRectBottom.X, dRectBottom.Height + dRectBottom.Y)
                        MyDrawPathGradient(e.Graphics, bufctl, ps, mpw.BorderColorC, mpw.BorderColorD)
                    End If
                    ps.Dispose()
            End Select
            ' The marker sits on the right, ending border + 3 from the edge. For Width 100 and
            ' border 1 it covers X 86..96.
            If isMark Then
                Using b As New SolidBrush(mpw.BackColorB)
                    Dim y As Single = (Me.Height - 1) / 2
                    e.Graphics.FillEllipse(b, Me.Width - 10 - PatternBorderSizeA - 3, y - 5, 10, 10)
                End Using
            End If
            ' Text starts at border + 2, and the marker width is taken off the right side instead.
            ' Width 100, border 1 and a marker give X 3 and width 100 − 1 − 10 − 2 − 3 = 84.
            Dim rect As New RectangleF
            Dim buf As Single = 10
            If Not isMark Then buf = 0
            With rect
                .X = PatternBorderSizeA + 2
                .Y = 1
                .Width = Me.Width - PatternBorderSizeA - buf - 2 - .X
                .Height = Me.Height
            End With
            MyDrawString(e.Graphics, rect, mpw.ForeColorA)
        End Sub

        ''' <summary>
        ''' 丸四角（マーカー可）で描画する
        ''' </summary>
        Private Sub DoPaintCircleRectB(ByVal e As System.Windows.Forms.PaintEventArgs, _
                              ByVal isMarkL As Boolean, ByVal isMarkR As Boolean)
            ' Same size guard as the other circle styles.
            If Me.Height <= 10 OrElse Me.Width <= 10 Then Return
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim dRect = SharedGraphics.CreateRectangleF(Me.Width, Me.Height, _
                                                        Me.PatternBorderSizeA)
            Dim mpw As New MyPaintWorks(Me)
            ' The LR path builders are used in both branches. The left and right flags only affect
            ' the markers and the text insets.
            Select Case GetFillMode()
                Case LabelFillModeList.Normal
                    ' Disabled colours: Silver fill, Gray markers, outline and text.
                    If Not Me.Enabled Then
                        mpw.BackColorA = Color.Silver
                        mpw.BackColorB = Color.Gray
                        mpw.BorderColorA = Color.Gray
                        mpw.ForeColorA = Color.Gray
                    End If
                    Dim ps = SharedGraphics.CreatePathCircleRectLR(dRect)
                    Using b As Brush = CreateFillBrush(ps, mpw)
                        e.Graphics.FillPath(b, ps)
                    End Using
                    ' The outline is drawn only when the width is at least 1.
                    If PatternBorderSizeA - 1 >= 0 Then
                        Using p As New Pen(mpw.BorderColorA, PatternBorderSizeA)
                            e.Graphics.DrawPath(p, ps)
                        End Using
                    End If
                    ps.Dispose()
                Case LabelFillModeList.WebGradation
                    Dim dRectTop As New RectangleF(dRect.X, dRect.Y, dRect.Width, dRect.Height / 2)
                    Dim ps = SharedGraphics.CreatePathCircleRectLRForTop(dRectTop, True)
                    MyFillPathGradient(e.Graphics, ps, mpw.BackColorA, mpw.BackColorB)
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathCircleRectLRForTop(dRectTop, False)
                    If PatternBorderSizeA - 1 >= 0 Then
                        Dim bufctl As New RectangleF(0, 0, dRectTop.Width + dRectTop.X, dRectTop.Height + dRectTop.Y)
                        MyDrawPathGradient(e.Graphics, bufctl, ps, mpw.BorderColorA, mpw.BorderColorB)
                    End If
                    ' The lower half takes the remaining height. With a 1-pixel border it overlaps
                    ' the upper half by one pixel.
                    Dim dRectBottom As New RectangleF(dRect.X, dRectTop.Height, dRect.Width, dRect.Height - dRectTop.Height)
                    If PatternBorderSizeA = 1 Then
                        dRectBottom.Y -= 1
                        dRectBottom.Height += 1
                    End If
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathCircleRectLRForBottom(dRectBottom, True)
                    MyFillPathGradient(e.Graphics, ps, mpw.BackColorC, mpw.BackColorD)
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathCircleRectLRForBottom(dRectBottom, False)
                    If PatternBorderSizeA - 1 >= 0 Then
                        Dim bufctl As New RectangleF(dRectBottom.X, dRectBottom.Y, dRectBottom.Width + dRectBottom.X, dRectBottom.Height + dRectBottom.Y)
                        MyDrawPathGradient(e.Graphics, bufctl, ps, mpw.BorderColorC, mpw.BorderColorD)
                    End If
                    ps.Dispose()
            End Select
            ' Left and right markers are independent. CircleRectBWithMarkB sets both, giving a dot
            ' near each end at the same height.
            If isMarkL Then
                Using b As New SolidBrush(mpw.BackColorB)
                    Dim y As Single = (Me.Height - 1) / 2
                    e.Graphics.FillEllipse(b, PatternBorderSizeA + 3, y - 5, 10, 10)
                End Using
            End If
            If isMarkR Then
                Using b As New SolidBrush(mpw.BackColorB)
                    Dim y As Single = (Me.Height - 1) / 2
                    e.Graphics.FillEllipse(b, Me.Width - 10 - PatternBorderSizeA - 3, y - 5, 10, 10)
                End Using
            End If
            ' Each marker reserves 10 pixels on its side. With both markers, border 1 and Width
            ' 100: X = 10 + 1 + 5 = 16, width = 100 − 1 − 10 − 2 − 16 = 71.
            Dim rect As New RectangleF
            Dim bufL As Single = 10
            Dim bufR As Single = 10
            If Not isMarkL Then bufL = 0
            If Not isMarkR Then bufR = 0
            With rect
                .X = bufL + PatternBorderSizeA + 5
                .Y = 1
                .Width = Me.Width - PatternBorderSizeA - bufR - 2 - .X
                .Height = Me.Height
            End With
            MyDrawString(e.Graphics, rect, mpw.ForeColorA)
        End Sub

        ''' <summary>
        ''' 両端が斜め四角で描画する
        ''' </summary>
        Private Sub DoPaintBevelRect(ByVal e As System.Windows.Forms.PaintEventArgs)
            ' Labels of 10 pixels or less in either dimension paint nothing. This routine does not
            ' set a smoothing mode, so it draws with whatever the Graphics object already uses.
            If Me.Height <= 10 OrElse Me.Width <= 10 Then Return
            Dim dRect = SharedGraphics.CreateRectangleF(Me.Width, Me.Height, _
                                                        Me.PatternBorderSizeA)
            Dim mpw As New MyPaintWorks(Me)
            Select Case GetFillMode()
                Case LabelFillModeList.Normal
                    ' There is no marker here, so only the fill, outline and text colours are
                    ' greyed.
                    If Not Me.Enabled Then
                        mpw.BackColorA = Color.Silver
                        mpw.BorderColorA = Color.Gray
                        mpw.ForeColorA = Color.Gray
                    End If
                    ' The bevel size comes from PatternCornerSizeA and is passed to the path
                    ' builder unchanged.
                    Dim ps = SharedGraphics.CreatePathBevelRect(dRect, _
                                                                Me.PatternCornerSizeA)
                    Using b As Brush = CreateFillBrush(ps, mpw)
                        e.Graphics.FillPath(b, ps)
                    End Using
                    ' The outline is drawn only when the width is at least 1.
                    If PatternBorderSizeA - 1 >= 0 Then
                        Using p As New Pen(mpw.BorderColorA, PatternBorderSizeA)
                            e.Graphics.DrawPath(p, ps)
                        End Using
                    End If
                    ps.Dispose()
                Case LabelFillModeList.WebGradation
                    ' WebGradation splits the bevelled shape into upper and lower halves exactly
                    ' as the circle styles do, with the same corner size passed to each builder.
                    Dim dRectTop As New RectangleF(dRect.X, dRect.Y, dRect.Width, dRect.Height / 2)
                    Dim ps = SharedGraphics.CreatePathBevelRectForTop(dRectTop, True, PatternCornerSizeA)
                    MyFillPathGradient(e.Graphics, ps, mpw.BackColorA, mpw.BackColorB)
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathBevelRectForTop(dRectTop, False, PatternCornerSizeA)
                    If PatternBorderSizeA - 1 >= 0 Then
                        Dim bufctl As New RectangleF(0, 0, dRectTop.Width + dRectTop.X, dRectTop.Height + dRectTop.Y)
                        MyDrawPathGradient(e.Graphics, bufctl, ps, mpw.BorderColorA, mpw.BorderColorB)
                    End If
                    ' The lower half takes the remaining height. With a 1-pixel border it overlaps
                    ' the upper half by one pixel.
                    Dim dRectBottom As New RectangleF(dRect.X, dRectTop.Height, dRect.Width, dRect.Height - dRectTop.Height)
                    If PatternBorderSizeA = 1 Then
                        dRectBottom.Y -= 1
                        dRectBottom.Height += 1
                    End If
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathBevelRectForBottom(dRectBottom, True, PatternCornerSizeA)
                    MyFillPathGradient(e.Graphics, ps, mpw.BackColorC, mpw.BackColorD)
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathBevelRectForBottom(dRectBottom, False, PatternCornerSizeA)
                    If PatternBorderSizeA - 1 >= 0 Then
                        Dim bufctl As New RectangleF(dRectBottom.X, dRectBottom.Y, dRectBottom.Width + dRectBottom.X, dRectBottom.Height + dRectBottom.Y)
                        MyDrawPathGradient(e.Graphics, bufctl, ps, mpw.BorderColorC, mpw.BorderColorD)
                    End If
                    ps.Dispose()
            End Select
            ' The text area is the drawing rectangle inset 2 on each side horizontally, and the
            ' full control height from Y 1. There are no marker offsets.
            Dim rect As New RectangleF(dRect.X + 2, 1, dRect.Width - 4, Me.Height)
            MyDrawString(e.Graphics, rect, mpw.ForeColorA)
        End Sub

        ''' <summary>
        ''' 全て丸みを持った四角で描画する
        ''' </summary>
        Private Sub DoPaintRoundRect(ByVal e As System.Windows.Forms.PaintEventArgs)
            ' Same size guard as the other styles. Anti-aliasing is switched on for the curved
            ' corners.
            If Me.Height <= 10 OrElse Me.Width <= 10 Then Return
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim dRect = SharedGraphics.CreateRectangleF(Me.Width, Me.Height, Me.PatternBorderSizeA)
            Dim mpw As New MyPaintWorks(Me)
            Select Case GetFillMode()
                Case LabelFillModeList.Normal
                    ' There is no marker here, so only the fill, outline and text colours are
                    ' greyed.
                    If Not Me.Enabled Then
                        mpw.BackColorA = Color.Silver
                        mpw.BorderColorA = Color.Gray
                        mpw.ForeColorA = Color.Gray
                    End If
                    ' Passes twice the corner property to the path builder. The default 4 becomes
                    ' 8.
                    Dim ps = SharedGraphics.CreatePathRoundRect(dRect, Me.PatternCornerSizeA * 2)
                    Using b As Brush = CreateFillBrush(ps, mpw)
                        e.Graphics.FillPath(b, ps)
                    End Using
                    ' The outline is drawn only when the width is at least 1.
                    If PatternBorderSizeA - 1 >= 0 Then
                        Using p As New Pen(mpw.BorderColorA, PatternBorderSizeA)
                            e.Graphics.DrawPath(p, ps)
                        End Using
                    End If
                    ps.Dispose()
                Case LabelFillModeList.WebGradation
                    Dim dRectTop As New RectangleF(dRect.X, dRect.Y, dRect.Width, dRect.Height / 2)
                    ' Each half-path receives the same doubled corner size as the Normal branch.
                    Dim ps = SharedGraphics.CreatePathRoundRectForTop(dRectTop, True, PatternCornerSizeA * 2)
                    MyFillPathGradient(e.Graphics, ps, mpw.BackColorA, mpw.BackColorB)
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathRoundRectForTop(dRectTop, False, PatternCornerSizeA * 2)
                    If PatternBorderSizeA - 1 >= 0 Then
                        Dim bufctl As New RectangleF(0, 0, dRectTop.Width + dRectTop.X, dRectTop.Height + dRectTop.Y)
                        MyDrawPathGradient(e.Graphics, bufctl, ps, mpw.BorderColorA, mpw.BorderColorB)
                    End If
                    ' The lower half takes the remaining height. With a 1-pixel border it overlaps
                    ' the upper half by one pixel.
                    Dim dRectBottom As New RectangleF(dRect.X, dRectTop.Height, dRect.Width, dRect.Height - dRectTop.Height)
                    If PatternBorderSizeA = 1 Then
                        dRectBottom.Y -= 1
                        dRectBottom.Height += 1
                    End If
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathRoundRectForBottom(dRectBottom, True, PatternCornerSizeA * 2)
                    MyFillPathGradient(e.Graphics, ps, mpw.BackColorC, mpw.BackColorD)
                    ps.Dispose()
                    ps = SharedGraphics.CreatePathRoundRectForBottom(dRectBottom, False, PatternCornerSizeA * 2)
                    If PatternBorderSizeA - 1 >= 0 Then
                        Dim bufctl As New RectangleF(dRectBottom.X, dRectBottom.Y, dRectBottom.Width + dRectBottom.X, dRectBottom.Height + dRectBottom.Y)
                        MyDrawPathGradient(e.Graphics, bufctl, ps, mpw.BorderColorC, mpw.BorderColorD)
                    End If
                    ps.Dispose()
            End Select
            ' The text area is the same as in BevelRect: inset 2 on each side of the drawing
            ' rectangle.
            Dim rect As New RectangleF(dRect.X + 2, 1, dRect.Width - 4, Me.Height)
            MyDrawString(e.Graphics, rect, mpw.ForeColorA)
        End Sub

        ''' <summary>
        ''' 再描画
        ''' </summary>
        Private Sub MyRefresh()
            ' At run time, nothing repaints until ParentChanged has set _isInitComplete. In the
            ' designer the check is skipped, so property edits show at once. Refresh repaints
            ' immediately instead of only queuing an invalidation.
            If (Not Me.DesignMode) AndAlso (Not _isInitComplete) Then Return
            Me.Refresh()
        End Sub

#End Region

    End Class

End Namespace
