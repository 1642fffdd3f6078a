' Draws a balloon-shaped tooltip beside a control or a DataGridView cell, using a borderless
' helper form owned by the caller's form. ShowInit must run first: it creates that form, parks it
' off-screen and records the owner, and until then ShowPopup and PopupHide return at once.
' ShowPopup stores the text and the target's screen position and repaints. The Paint handler
' measures the text, and GetPopupBaseInfo picks a placement, trying the other positions when the
' preferred one leaves the owner form. The handler then moves the window there, draws shadow,
' fill, border and text along CreateBallonPath, and clips the window to that shape. Owner moves
' and resizes re-place a shown balloon, and a click or PopupHide parks it off-screen again.
Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace Forms
''' <summary>
''' 吹き出しコントロールを提供します
''' </summary>
''' <remarks>定数はｻｲｽﾞ指定のための余白を表します</remarks>
<System.Drawing.ToolboxBitmapAttribute(GetType(System.Windows.Forms.ToolTip))> _
Public Partial Class SameToolTip
    Inherits System.ComponentModel.Component

    ''' <summary>
    ''' The first word names the side of the target the balloon sits on, the second its alignment
    ''' along that side. Declaration order matters: values below LeftTop are the above/below
    ''' placements, and the fallback search in GetPopupBaseInfo tries positions in this order.
    ''' </summary>
    Public Enum ShowAlignList
        TopLeft
        TopMiddle
        TopRight
        BottomLeft
        BottomMiddle
        BottomRight
        LeftTop
        LeftMiddle
        LeftBottom
        RightTop
        RightMiddle
        RightBottom
    End Enum

#Region "定数宣言"
    ''' <summary>
    ''' Padding added to the measured text size, 10 px per side, which matches the 10,10 text origin
    ''' used in Paint.
    ''' </summary>
    Private Const DRAW_AREA_MARGIN = 20
    ''' <summary>
    ''' Extra gap between a corner and the arrow's default position along the edge.
    ''' </summary>
    Private Const DRAW_ARROW_MARGIN = 5
    ''' <summary>
    ''' Offset of the silver shadow in both x and y; the shadow widens the painted area by this
    ''' much.
    ''' </summary>
    Private Const DRAW_SHADOW_POS = 4
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' VB auto-properties keep their values in underscore-prefixed backing fields, so the
    ''' _showAlign, _cornerSize, _arrowHeight and similar names used below read these properties
    ''' directly. DefaultValue only guides the designer and does not assign a value. This is a
    ''' preference; Paint switches to another position when this one does not fit inside the owner
    ''' form.
    ''' </summary>
    <DefaultValue(GetType(ShowAlignList), "BottomLeft")> _
    <Category("Extend - 表示")> _
    <Description("ツールヒント表示位置を設定します")> _
    <Browsable(True)> _
    Public Property ShowAlign As ShowAlignList

    ''' <summary>
    ''' The corner size still enters the path, arrow-position and minimum-size arithmetic when
    ''' IsCornerArc is False; the corners are then straight.
    ''' </summary>
    <DefaultValue(15)> _
    <Category("Extend - 表示")> _
    <Description("四隅の丸み幅を設定します")> _
    <Browsable(True)> _
    Public Property CornerSize As Integer

    <DefaultValue(False)> _
    <Category("Extend - 表示")> _
    <Description("四隅を丸くする場合はTrueを設定します")> _
    <Browsable(True)> _
    Public Property IsCornerArc As Boolean

    ''' <summary>
    ''' Distance from the balloon body to the arrow tip; it is added to the balloon height for
    ''' above/below placements and to the width for side placements.
    ''' </summary>
    <DefaultValue(10)> _
    <Category("Extend - 表示")> _
    <Description("吹き出し矢印の長さを設定します")> _
    <Browsable(True)> _
    Public Property ArrowHeight As Integer

    ''' <summary>
    ''' The arrow base spans ArrowWidth on each side of the arrow position, so the base is twice
    ''' this value.
    ''' </summary>
    <DefaultValue(10)> _
    <Category("Extend - 表示")> _
    <Description("吹き出し矢印の幅を設定します")> _
    <Browsable(True)> _
    Public Property ArrowWidth As Integer

    <DefaultValue(GetType(Color), "Maroon")> _
    <Category("Extend - 表示")> _
    <Description("線の色を設定します")> _
    <Browsable(True)> _
    Public Property BorderColor As Color

    <DefaultValue(2)> _
    <Category("Extend - 表示")> _
    <Description("線の幅を設定します")> _
    <Browsable(True)> _
    Public Property BorderSize As Integer

    <DefaultValue(GetType(Color), "LavenderBlush")> _
    <Category("Extend - 表示")> _
    <Description("背景色を設定します")> _
    <Browsable(True)> _
    Public Property BackColor As Color

    <DefaultValue(GetType(Color), "Maroon")> _
    <Category("Extend - 表示")> _
    <Description("文字色を設定します")> _
    <Browsable(True)> _
    Public Property ForeColor As Color

    ''' <summary>
    ''' Read only when ShowInit creates the popup form, so later changes do not reach an existing
    ''' popup.
    ''' </summary>
    <DefaultValue(0.9)> _
    <Category("Extend - 表示")> _
    <Description("背景の透過率を設定します。[ ShowInitメソッド ]で初期化時に設定されます")> _
    <Browsable(True)> _
    Public Property Opacity As Double
#End Region

#Region "Publicメソッド"
    ''' <summary>
    ''' 吹き出しコントロールを初期化します
    ''' </summary>
    ''' <param name="owner">親Form</param>
    Public Sub ShowInit(ByVal owner As Form)
        ' The window is far larger than any balloon; the region set in Paint clips it to the
        ' balloon shape.
        _popupForm = New Form()
        _popupForm.ControlBox = False
        _popupForm.FormBorderStyle = FormBorderStyle.None
        _popupForm.Width = 1000
        _popupForm.Height = 1000
        _popupForm.StartPosition = FormStartPosition.Manual
        ' With a 1000 px window this puts it at -1200, fully off-screen, so it can stay shown but
        ' invisible until Paint moves it.
        _popupForm.Left = (_popupForm.Width + 200) * -1
        _popupForm.Top = (_popupForm.Height + 200) * -1
        _popupForm.Opacity = _opacity
        _popupForm.ShowInTaskbar = False
        ' Showing it as an owned window keeps it above the owner; focus is then handed back to the
        ' owner.
        _popupForm.Show(owner)
        _ownerForm = owner

        owner.Activate()
    End Sub

    ''' <summary>
    ''' 吹き出しコントロールを表示します
    ''' </summary>
    ''' <param name="text">吹き出し表示文字列</param>
    ''' <param name="ctl">吹き出し対象のコントロール</param>
    Public Sub ShowPopup(ByVal text As String, ByVal ctl As System.Windows.Forms.Control)
        ShowPopup(text, ctl, Nothing)
    End Sub

    ''' <summary>
    ''' 吹き出しコントロールを表示します
    ''' </summary>
    ''' <param name="text">吹き出し表示文字列</param>
    ''' <param name="ctl">吹き出し対象のコントロール</param>
    ''' <param name="cell">吹き出し対象のセル(ctlのDataGridViewのセル。Nothingの場合はコントロール自体)</param>
    Public Sub ShowPopup(ByVal text As String, ByVal ctl As System.Windows.Forms.Control, ByVal cell As DataGridViewCell)
        ' There is nothing to show before ShowInit has run.
        If _ownerForm Is Nothing Then Return

        _drawText = text
        _trgControl = ctl
        _trgCell = cell

        ' The target's screen position and size; Paint places the balloon beside them.
        Dim pos As Point = Point.Empty
        ' Assumes ctl is not Nothing, because ctl.Size is read next; pos accumulates offsets up
        ' the parent chain.
        CreatePointToFrom(ctl, pos)
        _drawControlSize = ctl.Size
        If cell IsNot Nothing Then
            ' The cell rectangle is relative to the grid, so it is added to the grid's position.
            Dim cellRect As Rectangle = cell.DataGridView.GetCellDisplayRectangle(cell.ColumnIndex, cell.RowIndex, False)
            ' A cell that belongs to no grid would fail here, since cell.DataGridView is
            ' dereferenced.
            pos.Offset(cellRect.Location)
            _drawControlSize = cellRect.Size
        End If
        _drawControlPos = pos

        ' Set before the repaint so that owner Move and Resize events re-place the balloon from
        ' now on.
        _isShowPopup = True
        ' Refresh paints synchronously, and the placement is computed inside the Paint handler;
        ' empty or null text paints nothing and leaves the window where it is.
        _popupForm.Refresh()
    End Sub

    ''' <summary>
    ''' 吹き出しコントロールを非表示にします
    ''' </summary>
    Public Sub PopupHide()
        If _ownerForm Is Nothing Then Return

        ' Hiding is done by parking the window off-screen rather than closing it, so the next
        ' ShowPopup only has to repaint it back into place.
        _popupForm.Left = (_popupForm.Width + 200) * -1
        _popupForm.Top = (_popupForm.Height + 200) * -1
        _ownerForm.Activate()
        _isShowPopup = False
    End Sub

    Private Sub SameToolTip_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Cleared first, so a Paint raised while the form closes returns at once; WithEvents also
        ' drops the owner's Move and Resize handlers.
        _ownerForm = Nothing

        If _popupForm IsNot Nothing Then
            _popupForm.Close()
            _popupForm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' 吹き出し描画処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub _popupForm_Paint(sender As Object, e As PaintEventArgs) Handles _popupForm.Paint
        If _ownerForm Is Nothing Then Return

        If _drawText Is Nothing Then Return
        If _drawText.Length = 0 Then Return

        '文字の幅と高さを測る
        Dim drawTextSize As New SizeF
        Using font As Font = CreateDrawTextFont()
            drawTextSize = e.Graphics.MeasureString(_drawText, font)
        End Using

        'フォームの表示座標を含む情報を取得
        Dim popRect As New Rectangle
        Dim popMode As Integer = 0
        Dim popArrowPos As Integer = 0
        ' Returns the balloon's screen rectangle, the arrow side (0 left, 1 top, 2 right, 3
        ' bottom) and the arrow position along that edge.
        GetPopupBaseInfo(drawTextSize, popRect, popMode, popArrowPos)

        '表示位置を設定
        _popupForm.Location = New Point(popRect.X, popRect.Y)

        '------
        ' 描画
        '------
        Dim bBallonPath = CreateBallonPath(popRect.Width, popRect.Height, popMode, popArrowPos, DRAW_SHADOW_POS, DRAW_SHADOW_POS)
        ' The shadow is the same shape shifted by DRAW_SHADOW_POS and is filled first, so the
        ' balloon covers the overlap.
        Using reg As New Region(bBallonPath)
            e.Graphics.FillRegion(Brushes.Silver, reg)
        End Using

        Dim ballonPath = CreateBallonPath(popRect.Width, popRect.Height, popMode, popArrowPos, 0, 0)
        Using reg As New Region(ballonPath)
            Using bgBrush As New SolidBrush(BackColor)
                e.Graphics.FillRegion(bgBrush, reg)
            End Using
        End Using

        ' Inset alignment keeps the stroke inside the path, so the window region set below does
        ' not clip half the border.
        Using p As New Pen(_borderColor, _borderSize)
            p.Alignment = PenAlignment.Inset
            e.Graphics.DrawPath(p, ballonPath)
        End Using

        Using font As Font = CreateDrawTextFont()
            Using foreBrush As New SolidBrush(Me.ForeColor)
                Dim drawPosX As Integer = 10
                Dim drawPosY As Integer = 10

                ' With the arrow on the left or top, the body starts ArrowHeight further in, so
                ' the text origin moves with it.
                If popMode = 0 Then
                    drawPosX += Me._arrowHeight
                ElseIf popMode = 1 Then
                    drawPosY += Me._arrowHeight
                End If

                e.Graphics.DrawString(_drawText, font, foreBrush, drawPosX, drawPosY)
            End Using
        End Using

        'ポップアップフォームのリージョン設定
        Using reg2 As New Region(ballonPath)
            Using reg As New Region(bBallonPath)
                reg2.Union(reg)
                ' Only the balloon and its shadow remain part of the window. The rest of the 1000
                ' by 1000 area is neither shown nor clickable. The window keeps the region it is
                ' given, so it gets a copy: reg2 is disposed here and a disposed region breaks the
                ' window's next paint (and, under Mono, any dialog open at the time).
                _popupForm.Region = reg2.Clone()
            End Using
        End Using
    End Sub

    Private Sub _popupForm_Click(sender As Object, e As EventArgs) Handles _popupForm.Click
        PopupHide()
    End Sub

    ''' <summary>
    ''' 吹き出し形状を生成します
    ''' </summary>
    ''' <param name="width">描画幅</param>
    ''' <param name="height">描画高さ</param>
    ''' <param name="btype">矢印位置(0:左, 1:上, 2:右 ,3:下)</param>
    ''' <param name="bpos">矢印座標(左右指定時は、縦座標値, 上下指定時は、横座標値)</param>
    ''' <param name="addX">横座標に加算する値</param>
    ''' <param name="addY">縦座標に加算する値</param>
    ''' <returns>描画用Pathオブジェクト</returns>
    Private Function CreateBallonPath(width As Integer, height As Integer, btype As Integer, bpos As Integer, addX As Integer, addY As Integer) As GraphicsPath
        ' Traces the outline clockwise from the top-left corner: top arrow, top-right corner,
        ' right arrow, bottom-right corner, bottom arrow, bottom-left corner, left arrow, then
        ' CloseFigure. Without arcs, zero-length lines mark the corner points and the path joins
        ' them straight. The arrow always lies inside width by height, because the body shrinks by
        ' ArrowHeight on the arrow side. addX and addY shift the whole shape for the shadow.
        Dim retPath As New GraphicsPath
        Dim posX As Integer = 0
        Dim posY As Integer = 0

        retPath.StartFigure()

        '矢印が左にある場合は、座標に矢印幅を加算する
        If btype = 0 Then
            posX += _arrowHeight
        End If

        '矢印が上にある場合は、座標に矢印幅を加算する
        If btype = 1 Then
            posY += _arrowHeight
        End If

        If _isCornerArc Then
            retPath.AddArc(New Rectangle(posX + addX, posY + addY, _cornerSize, _cornerSize), 180, 90)
        Else
            retPath.AddLine(posX + addX, posY + addY, posX + addX, posY + addY)
        End If

        '上矢印なら座標の次は矢印を作る
        If btype = 1 Then
            ' Base from bpos-ArrowWidth to bpos+ArrowWidth on the top edge, tip ArrowHeight above
            ' it at y 0.
            retPath.AddLine(bpos - _arrowWidth + addX, posY + addY, bpos + addX, posY - _arrowHeight + addY)
            retPath.AddLine(bpos + addX, posY - _arrowHeight + addY, bpos + _arrowWidth + addX, posY + addY)
        End If

        '----------------------
        'オブジェクト末端座標
        '---------------------
        posX += width - _cornerSize
        '右矢印なら座標の手前は矢印幅を減算する
        If (btype = 0) OrElse (btype = 2) Then posX -= _arrowHeight

        If _isCornerArc Then
            '角が丸い場合は、円弧にする
            retPath.AddArc(New Rectangle(posX + addX, posY + addY, _cornerSize, _cornerSize), -90, 90)
        Else
            retPath.AddLine(posX + addX + _cornerSize, posY + addY, posX + addX + _cornerSize, posY + addY)
        End If

        '右矢印なら座標の次は矢印を作る
        If btype = 2 Then
            retPath.AddLine(posX + _cornerSize + addX, bpos - _arrowWidth + addY, posX + _cornerSize + _arrowHeight + addX, bpos + addY)
            retPath.AddLine(posX + _cornerSize + _arrowHeight + addX, bpos + addY, posX + _cornerSize + addX, bpos + _arrowWidth + addY)
        End If

        '------------------------
        ' オブジェクト下部座標
        '------------------------
        posY += height - _cornerSize
        '下矢印なら座標の手前は矢印幅を減算する
        If (btype = 1) OrElse (btype = 3) Then posY -= _arrowHeight

        If _isCornerArc Then
            '角が丸い場合は、円弧にする
            retPath.AddArc(New Rectangle(posX + addX, posY + addY, _cornerSize, _cornerSize), 0, 90)
        Else
            retPath.AddLine(posX + addX + _cornerSize, posY + addY + _cornerSize, posX + addX + _cornerSize, posY + addY + _cornerSize)
        End If

        '下矢印なら座標の次は矢印を作る
        If btype = 3 Then
            retPath.AddLine(bpos + _arrowWidth + addX, posY + _cornerSize + addY, bpos + addX, posY + _cornerSize + _arrowHeight + addY)
            retPath.AddLine(bpos + addX, posY + _cornerSize + _arrowHeight + addY, bpos - _arrowWidth + addX, posY + _cornerSize + addY)
        End If

        ' Back to the left edge for the last corner; posY stays at the bottom corner row.
        posX = 0

        If btype = 0 Then
            posX += _arrowHeight
        End If

        '----------------------
        'オブジェクト開始座標
        '---------------------
        If _isCornerArc Then
            '角が丸い場合は、円弧にする
            retPath.AddArc(New Rectangle(posX + addX, posY + addY, _cornerSize, _cornerSize), 90, 90)
        Else
            retPath.AddLine(posX + addX, posY + addY + _cornerSize, posX + addX, posY + addY + _cornerSize)
        End If

        '左矢印なら座標の次は矢印を作る
        If btype = 0 Then
            ' Drawn bottom to top, continuing the clockwise order, with the tip at x 0.
            retPath.AddLine(posX + addX, bpos + _arrowWidth + addY, 0 + addX, bpos + addY)
            retPath.AddLine(0 + addX, bpos + addY, posX + addX, bpos - _arrowWidth + addY)
        End If

        retPath.CloseFigure()

        Return retPath
    End Function

    ''' <summary>
    ''' 親コンポーネントとの座標差を返します
    ''' </summary>
    ''' <param name="ctl">対象コンポーネント</param>
    ''' <param name="pos">座標位置</param>
    Private Sub CreatePointToFrom(ByRef ctl As System.Windows.Forms.Control, ByRef pos As Point)
        ' Recursion ends at a top-level form, whose Parent is Nothing.
        If ctl Is Nothing Then
            Return
        End If

        ' For a form, PointToClient of its own outer location gives the negated border and
        ' title-bar offset. Negating it adds the client-area origin, e.g. (-8,-31) becomes +8,+31.
        If TypeOf ctl Is System.Windows.Forms.Form Then
            Dim fpos As Point = ctl.PointToClient(ctl.Bounds.Location)
            pos = Point.Add(pos, New Size(fpos.X * -1, fpos.Y * -1))
        End If

        ' Left and Top are relative to the parent's client area for child controls and are screen
        ' coordinates for a top-level form. A button at (20,30) on a form at (100,50) with that
        ' border therefore ends at (128,111).
        pos = Point.Add(pos, New Size(ctl.Left, ctl.Top))

        CreatePointToFrom(ctl.Parent, pos)

    End Sub

    ''' <summary>
    ''' 吹き出し文字列のフォントを返します
    ''' </summary>
    ''' <returns></returns>
    Private Function CreateDrawTextFont() As Font

        ' Each call returns a new font that the caller owns and disposes; measuring and drawing
        ' use the same face and size, so the measured size fits the drawn text.
        Dim retFont As New Font("ＭＳ ゴシック", 9)

        Return retFont

    End Function

    ''' <summary>
    ''' 吹き出し位置情報を取得します
    ''' </summary>
    ''' <param name="drawAreaSize">吹き出し内容用の領域サイズ</param>
    ''' <param name="resultDrawRect">吹き出し全体のサイズ</param>
    ''' <param name="resultMode">矢印位置</param>
    ''' <param name="resultArrowPos">矢印の座標</param>
    Private Sub GetPopupBaseInfo(drawAreaSize As SizeF, ByRef resultDrawRect As Rectangle, ByRef resultMode As Integer, ByRef resultArrowPos As Integer)
        Dim drawRect As Rectangle = Nothing
        Dim mode As Integer = 0
        Dim arrowPos As Integer = 0

        ' Assigned as the result before the fit test, so if no position fits, the preferred
        ' placement is kept.
        GetPopupBaseInfo(Me._showAlign, drawAreaSize, drawRect, mode, arrowPos)

        '設定した表示位置で収まっていれば、この情報を採用
        resultDrawRect = drawRect

        resultMode = mode
        resultArrowPos = arrowPos

        ' The test uses screen coordinates on both sides: the balloon must lie entirely within the
        ' owner form's outer bounds.
        If _ownerForm.Left <= drawRect.X AndAlso _
            _ownerForm.Top <= drawRect.Y AndAlso _
            _ownerForm.Bottom >= drawRect.Bottom AndAlso _
            _ownerForm.Right >= drawRect.Right Then
            'OK
        Else

            '設定値上の表示ｻｲｽﾞがフォーム内に収まっていない場合は収まる位置を探す
            For Each enm As ShowAlignList In [Enum].GetValues(GetType(ShowAlignList))
                If enm = Me._showAlign Then
                    Continue For
                End If

                ' The first other position in declaration order that fits wins; later ones are not
                ' tried.
                GetPopupBaseInfo(enm, drawAreaSize, drawRect, mode, arrowPos)

                '同一フォーム内に収まっている場合は採用
                If _ownerForm.Left <= drawRect.X AndAlso _
                    _ownerForm.Top <= drawRect.Y AndAlso _
                    _ownerForm.Bottom >= drawRect.Bottom AndAlso _
                    _ownerForm.Right >= drawRect.Right Then
                    resultDrawRect = drawRect
                    resultMode = mode
                    resultArrowPos = arrowPos
                    Return
                End If
            Next
        End If

    End Sub

    Private Sub GetPopupBaseInfo(align As ShowAlignList, drawAreaSize As SizeF, ByRef resultDrawRect As Rectangle, ByRef resultMode As Integer, ByRef resultArrowPos As Integer)
        ' 吹き出し内容の描画サイズを求める
        Dim drawWidth As Integer = Convert.ToInt32(drawAreaSize.Width) + DRAW_AREA_MARGIN
        ' Convert.ToInt32 rounds the measured float size. E.g. text measuring 100 by 12 gives 120
        ' by 32.
        Dim drawHeight As Integer = Convert.ToInt32(drawAreaSize.Height) + DRAW_AREA_MARGIN

        '表示タイプを求める(0:左,1:上,2:右)
        Dim mode As Integer = 0

        '矢印座標の初期設定
        Dim arrowPos As Integer = _cornerSize + _arrowWidth \ 2 + DRAW_ARROW_MARGIN

        ' 描画幅ｽﾓｰﾙサイズを求める
        Dim minSize As Integer = Me._cornerSize * 2 + DRAW_ARROW_MARGIN + Me._arrowWidth

        '描画Rect
        Dim retDrawRect As New Point

        ' The mode is set below, so the side the arrow goes on is read from the position: Top and
        ' Bottom positions have it on the top or bottom edge, Left and Right ones on a side edge.
        If align < ShowAlignList.LeftTop Then
            If drawWidth < minSize Then drawWidth = minSize
        End If

        If align >= ShowAlignList.LeftTop Then
            If drawHeight < minSize Then drawHeight = minSize
        End If

        Select Case align
            Case ShowAlignList.TopLeft
                mode = 3
                drawHeight += Me._arrowHeight
                ' Above the target, the arrow height is counted in the balloon height, so the
                ' balloon's bottom with its arrow tip touches the target's top.
                retDrawRect = New Point(_drawControlPos.X, _drawControlPos.Y - drawHeight)
            Case ShowAlignList.TopMiddle
                mode = 3
                drawHeight += Me._arrowHeight
                arrowPos = drawWidth \ 2
                retDrawRect = New Point(_drawControlPos.X + (_drawControlSize.Width \ 2) - (drawWidth \ 2), _drawControlPos.Y - drawHeight)
            Case ShowAlignList.TopRight
                mode = 3
                drawHeight += Me._arrowHeight
                ' Counted from the right: a 120 px balloon gives 120 - 25 = 95, and the balloon's
                ' right edge is aligned with the target's.
                arrowPos = drawWidth - arrowPos
                retDrawRect = New Point(_drawControlPos.X - drawWidth + _drawControlSize.Width, _drawControlPos.Y - drawHeight)
            Case ShowAlignList.BottomLeft
                mode = 1
                drawHeight += Me._arrowHeight
                retDrawRect = New Point(_drawControlPos.X, _drawControlPos.Y + _drawControlSize.Height)
            Case ShowAlignList.BottomMiddle
                mode = 1
                drawHeight += Me._arrowHeight
                arrowPos = drawWidth \ 2
                retDrawRect = New Point(_drawControlPos.X + (_drawControlSize.Width \ 2) - (drawWidth \ 2), _drawControlPos.Y + _drawControlSize.Height)
            Case ShowAlignList.BottomRight
                mode = 1
                drawHeight += Me._arrowHeight
                arrowPos = drawWidth - arrowPos
                retDrawRect = New Point(_drawControlPos.X - drawWidth + _drawControlSize.Width, _drawControlPos.Y + _drawControlSize.Height)
            Case ShowAlignList.LeftTop
                mode = 2
                drawWidth += Me._arrowHeight
                ' Side placements subtract arrowPos from the target's vertical middle, so the
                ' arrow tip always points at that middle.
                retDrawRect = New Point(_drawControlPos.X - drawWidth, _drawControlPos.Y + (_drawControlSize.Height \ 2) - arrowPos)
            Case ShowAlignList.LeftMiddle
                mode = 2
                drawWidth += Me._arrowHeight
                arrowPos = drawHeight \ 2
                retDrawRect = New Point(_drawControlPos.X - drawWidth, _drawControlPos.Y + (_drawControlSize.Height \ 2) - (drawHeight \ 2))
            Case ShowAlignList.LeftBottom
                mode = 2
                drawWidth += Me._arrowHeight
                arrowPos = drawHeight - arrowPos
                retDrawRect = New Point(_drawControlPos.X - drawWidth, _drawControlPos.Y + (_drawControlSize.Height \ 2) - arrowPos)
            Case ShowAlignList.RightTop
                mode = 0
                drawWidth += Me._arrowHeight
                retDrawRect = New Point(_drawControlPos.X + _drawControlSize.Width, _drawControlPos.Y + (_drawControlSize.Height \ 2) - arrowPos)
            Case ShowAlignList.RightMiddle
                mode = 0
                drawWidth += Me._arrowHeight
                arrowPos = drawHeight \ 2
                retDrawRect = New Point(_drawControlPos.X + _drawControlSize.Width, _drawControlPos.Y + (_drawControlSize.Height \ 2) - (drawHeight \ 2))
            Case ShowAlignList.RightBottom
                mode = 0
                drawWidth += Me._arrowHeight
                arrowPos = drawHeight - arrowPos
                retDrawRect = New Point(_drawControlPos.X + _drawControlSize.Width, _drawControlPos.Y + (_drawControlSize.Height \ 2) - arrowPos)
        End Select

        '左矢印 or 上矢印の場合は、影の分の幅を追加
        If mode = 2 Then retDrawRect = New Point(retDrawRect.X - DRAW_SHADOW_POS, retDrawRect.Y)
        If mode = 3 Then retDrawRect = New Point(retDrawRect.X, retDrawRect.Y - DRAW_SHADOW_POS)

        resultDrawRect.X = retDrawRect.X
        resultDrawRect.Y = retDrawRect.Y
        resultDrawRect.Width = drawWidth
        resultDrawRect.Height = drawHeight

        resultMode = mode
        resultArrowPos = arrowPos

    End Sub

    Private Sub OwnerFormMove(sender As Object, e As EventArgs) Handles _ownerForm.Move
        If _isShowPopup = False Then Return

        ' Re-runs ShowPopup so the target's screen position is recomputed after the owner moved;
        ' the Resize handler below does the same after a resize.
        ShowPopup(_drawText, _trgControl, _trgCell)
    End Sub

    Private Sub OwnerFormResize(sender As Object, e As EventArgs) Handles _ownerForm.Resize
        If _isShowPopup = False Then Return

        ShowPopup(_drawText, _trgControl, _trgCell)
    End Sub

#End Region

#Region "内部変数"
    '吹き出し表示用コントロール
    Private WithEvents _popupForm As Form
    ''' <summary>
    ''' WithEvents lets the Move and Resize handlers follow the owner; it is assigned only by
    ''' ShowInit and cleared on disposal.
    ''' </summary>
    Private WithEvents _ownerForm As Form

    '描画文字列
    Private _drawText As String

    '描画基準座標
    Private _drawControlPos As Point
    '描画対象ｺﾝﾄﾛｰﾙサイズ
    Private _drawControlSize As Size

    ''' <summary>
    ''' True from ShowPopup until PopupHide; only while it is set do owner moves and resizes
    ''' re-place the balloon.
    ''' </summary>
    Private _isShowPopup As Boolean

    '制御対象コントロール
    Private _trgControl As Control

    ''' <summary>
    ''' Nothing when the balloon targets the whole control; kept with _trgControl and _drawText so
    ''' the balloon can be recomputed later.
    ''' </summary>
    Private _trgCell As DataGridViewCell
#End Region
End Class
End Namespace
