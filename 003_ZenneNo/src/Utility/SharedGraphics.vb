' Converts millimetres to device pixels and builds GraphicsPath outlines for rectangles with
' bevelled, rounded or semicircular ends, either as whole closed shapes or as separate top and
' bottom halves. Overloads without a corner size take one from the shorter side and pass it to the
' overload that accepts it. Paths are traced segment by segment. Many figures use Width and Height
' as the right and bottom coordinates rather than as sizes added to X and Y, so they line up with
' rectangles whose X and Y are 0 or small offsets, such as those from CreateRectangleF. The half
' shapes stay open unless isClose is set, and each call returns a new path owned by the caller.
Namespace Utility

    ''' <summary>
    ''' グラフィックスを処理するプロシージャを提供します。
    ''' </summary>
    ''' <remarks>
    ''' インスタンスを生成する必要はありません。
    ''' このクラスのプロシージャはすべてClass名から直接呼ぶことが出来ます。
    ''' </remarks>
    Public Class SharedGraphics

        ''' <summary>
        ''' 横幅を計算する
        ''' </summary>
        ''' <param name="g">グラフィックス</param>
        ''' <param name="mm">ミリメートル数</param>
        Public Shared Function MillimetersParPixelX(ByVal g As Graphics, ByVal mm As Decimal) As Integer
            ' DpiX / 25.4 is pixels per millimetre, carried into Decimal through its text. At 96
            ' DPI that is about 3.78, so 10 mm is 37.8 and RoundUp makes it 38 pixels.
            Dim pixelPerMm As Decimal = Decimal.Parse((g.DpiX / 25.4).ToString)
            ' RoundUp moves away from zero, so any fraction of a pixel counts as a whole pixel.
            ' The Decimal's text is then parsed as Integer.
            Return Integer.Parse(SharedNumeric.RoundUp(pixelPerMm * mm, 0).ToString)
        End Function

        ''' <summary>
        ''' 縦幅を計算する
        ''' </summary>
        ''' <param name="g">グラフィックス</param>
        ''' <param name="mm">ミリメートル数</param>
        Public Shared Function MillimetersParPixelY(ByVal g As Graphics, ByVal mm As Decimal) As Integer
            ' Works like the X version but uses the vertical resolution, which can differ from
            ' DpiX.
            Dim pixelPerMm As Decimal = Decimal.Parse((g.DpiY / 25.4).ToString)
            Return Integer.Parse(SharedNumeric.RoundUp(pixelPerMm * mm, 0).ToString)
        End Function

        ''' <summary>
        ''' 座標系を作成します。
        ''' </summary>
        ''' <param name="width">幅</param>
        ''' <param name="height">高さ</param>
        ''' <param name="borderSize">枠線サイズ</param>
        Public Shared Function CreateRectangleF(ByVal width As Single, ByVal height As Single, ByVal borderSize As Single) As RectangleF

            ' The rectangle starts at the origin at full size and is shrunk so an outline drawn
            ' with a pen of borderSize falls within width × height.
            Dim rec As New RectangleF(0, 0, width, height)

            ' For a border from 0 to 1, one pixel comes off the width and the height, so 100 × 50
            ' becomes 0, 0, 99, 49 and the right and bottom lines land on the last pixel.
            If borderSize >= 0.0F AndAlso borderSize <= 1.0F Then
                rec.Width -= 1
                rec.Height -= 1
            ElseIf borderSize - 1 >= 0 Then
                Dim pos As Single = (borderSize - 1) / 2
                rec.X = pos
                rec.Y = pos
                rec.Width -= pos + 1
                rec.Height -= pos + 1
            End If

            Return rec

        End Function

        ''' <summary>四隅が面取りされたRECTを作成する</summary>
        Public Shared Function CreatePathBevelRect(ByVal drawRect As System.Drawing.RectangleF) As Drawing2D.GraphicsPath
            Dim cnSize As Single

            ' The cut size comes from the shorter side by integer division, which first turns the
            ' Single sides into whole numbers. A height of 40 under a width of 100 gives (8 + 1) ×
            ' 0.5 = 4.5.
            If drawRect.Height < drawRect.Width Then
                cnSize = ((drawRect.Height \ 5) + 1) * 0.5F
            Else
                cnSize = ((drawRect.Width \ 5) + 1) * 0.5F
            End If

            Return CreatePathBevelRect(drawRect, cnSize)

        End Function

        ''' <summary>四隅が面取りされたRECTを作成する</summary>
        Public Shared Function CreatePathBevelRect(ByVal drawRect As System.Drawing.RectangleF, ByVal cnSize As Single) As Drawing2D.GraphicsPath
            Dim gp As New Drawing2D.GraphicsPath
            ' The outline starts on the left edge, cnSize below the top, and runs clockwise. s and
            ' e are reused, so each segment starts where the previous one ended.
            Dim s As New PointF(drawRect.X, drawRect.Y + cnSize)
            Dim e As New PointF(s.X + cnSize, drawRect.Y)
            '上部ライン
            gp.AddLine(s, e)
            ' The straight top edge stops cnSize short of Width, which is used here as the right
            ' coordinate.
            s.X = e.X : s.Y = e.Y : e.X = drawRect.Width - cnSize
            gp.AddLine(s, e)
            ' Diagonal cut down to the right edge, cnSize below the top.
            s.X = e.X : s.Y = e.Y : e.X = drawRect.Width : e.Y = drawRect.Y + cnSize
            gp.AddLine(s, e)
            '右ライン
            s.X = e.X : s.Y = e.Y : e.Y = drawRect.Height - cnSize
            ' The right edge runs down to cnSize above Height, which is used as the bottom
            ' coordinate.
            gp.AddLine(s, e)
            '下部ライン
            s.X = e.X : s.Y = e.Y : e.X = drawRect.Width - cnSize : e.Y = drawRect.Height
            ' Diagonal cut at the lower right, ending on the bottom edge.
            gp.AddLine(s, e)
            s.X = e.X : s.Y = e.Y : e.X = drawRect.X + cnSize
            gp.AddLine(s, e)
            '左ライン
            s.X = e.X : s.Y = e.Y : e.X = drawRect.X : e.Y = drawRect.Height - cnSize
            ' Diagonal cut at the lower left, ending on the left edge.
            gp.AddLine(s, e)

            s.X = e.X : s.Y = e.Y : e.X = drawRect.X : e.Y = drawRect.Y + cnSize
            ' The last segment returns to the start point, and CloseFigure then seals the
            ' eight-segment outline.
            gp.AddLine(s, e)

            gp.CloseFigure()
            Return gp

        End Function

        ''' <summary>上部の面取りされたRECTを作成する</summary>
        Public Shared Function CreatePathBevelRectForTop(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean) As Drawing2D.GraphicsPath
            Dim cnSize As Single

            ' Uses the same cut-size rule as the closed bevel, so top and bottom halves built from
            ' rectangles of equal size get equal corners.
            If drawRect.Height < drawRect.Width Then
                cnSize = ((drawRect.Height \ 5) + 1) * 0.5F
            Else
                cnSize = ((drawRect.Width \ 5) + 1) * 0.5F
            End If

            Return CreatePathBevelRectForTop(drawRect, isClose, cnSize)

        End Function

        ''' <summary>上部の面取りされたRECTを作成する</summary>
        Public Shared Function CreatePathBevelRectForTop(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean, ByVal cnSize As Single) As Drawing2D.GraphicsPath
            Dim gp As New Drawing2D.GraphicsPath
            ' The figure starts at the bottom-left, at Height, and rises to the cut, so only the
            ' two upper corners are bevelled.
            Dim s As New PointF(drawRect.X, drawRect.Height)
            Dim e As New PointF(drawRect.X, drawRect.Y + cnSize)
            '左ライン
            gp.AddLine(s, e)
            s.X = e.X : s.Y = e.Y : e.X = s.X + cnSize : e.Y = drawRect.Y
            gp.AddLine(s, e)
            '上部ライン
            s.X = e.X : s.Y = e.Y : e.X = drawRect.Width - cnSize
            gp.AddLine(s, e)
            '右ライン
            s.X = e.X : s.Y = e.Y : e.X = drawRect.Width : e.Y = drawRect.Y + cnSize
            gp.AddLine(s, e)
            ' The figure ends at the bottom-right. Unless isClose is set, the bottom edge is left
            ' undrawn.
            s.X = e.X : s.Y = e.Y : e.Y = drawRect.Height
            gp.AddLine(s, e)

            If isClose Then
                gp.CloseFigure()
            End If

            Return gp

        End Function

        ''' <summary>下部の面取りされたRECTを作成する</summary>
        Public Shared Function CreatePathBevelRectForBottom(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean) As Drawing2D.GraphicsPath
            Dim cnSize As Single

            ' Uses the same cut-size rule as the other bevel overloads.
            If drawRect.Height < drawRect.Width Then
                cnSize = ((drawRect.Height \ 5) + 1) * 0.5F
            Else
                cnSize = ((drawRect.Width \ 5) + 1) * 0.5F
            End If

            Return CreatePathBevelRectForBottom(drawRect, isClose, cnSize)

        End Function

        ''' <summary>下部の面取りされたRECTを作成する</summary>
        Public Shared Function CreatePathBevelRectForBottom(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean, ByVal cnSize As Single) As Drawing2D.GraphicsPath
            Dim gp As New Drawing2D.GraphicsPath
            Dim s As New PointF
            Dim e As New PointF

            '右ライン
            s.X = drawRect.Width : s.Y = drawRect.Y : e.X = s.X : e.Y = s.Y + drawRect.Height - cnSize
            ' The figure starts at the top-right and runs down to cnSize above Y + Height. Unlike
            ' the top variant, this one measures the bottom from Y + Height.
            gp.AddLine(s, e)
            '下部ライン
            s.X = e.X : s.Y = e.Y : e.X = s.X - cnSize : e.Y = s.Y + cnSize
            ' Diagonal cut inward to the bottom edge, cnSize left of the right side.
            gp.AddLine(s, e)
            s.X = e.X : s.Y = e.Y : e.X = drawRect.X + cnSize
            gp.AddLine(s, e)
            '左下角
            s.X = e.X : s.Y = e.Y : e.X = drawRect.X : e.Y = s.Y - cnSize
            ' Diagonal cut at the lower left, back up by cnSize to the left edge.
            gp.AddLine(s, e)
            '左ライン
            s.X = e.X : s.Y = e.Y : e.X = drawRect.X : e.Y = drawRect.Y
            ' The figure ends at the top-left, and the top edge is drawn only when isClose calls
            ' CloseFigure.
            gp.AddLine(s, e)

            If isClose Then
                gp.CloseFigure()
            End If

            Return gp

        End Function

        ''' <summary>四隅が丸められたRECTを作成する</summary>
        Public Shared Function CreatePathRoundRect(ByVal drawRect As System.Drawing.RectangleF) As Drawing2D.GraphicsPath

            Dim cnSize As Single

            ' Here cnSize is the diameter of each corner arc. A height of 40 gives (8 + 1) × 2 =
            ' 18, so the corners have radius 9. CLng makes the integer-division result whole
            ' before it is scaled.
            If drawRect.Height < drawRect.Width Then
                cnSize = CLng(drawRect.Height \ 5 + 1) * 2.0F
            Else
                cnSize = CLng(drawRect.Width \ 5 + 1) * 2.0F
            End If

            Return CreatePathRoundRect(drawRect, cnSize)

        End Function

        ''' <summary>四隅が丸められたRECTを作成する</summary>
        Public Shared Function CreatePathRoundRect(ByVal drawRect As System.Drawing.RectangleF, ByVal cnSize As Single) As Drawing2D.GraphicsPath

            Dim gp As New Drawing2D.GraphicsPath
            Dim s As New PointF(drawRect.X, drawRect.Y)
            ' e starts where the top-left arc ends, X + cnSize / 2 on the top edge, so the top
            ' line can begin from there.
            Dim e As New PointF(s.X + cnSize / 2, drawRect.Y)

            '左上角
            gp.AddArc(s.X, s.Y, cnSize, cnSize, 180, 90)

            '上部ライン
            s.X = e.X : s.Y = e.Y : e.X = drawRect.Width - cnSize
            ' The top line stops at Width - cnSize, but the next arc begins at Width - cnSize / 2.
            ' GraphicsPath joins each added arc or line to the previous end point, so the gap
            ' becomes a straight piece of the top edge.
            gp.AddLine(s, e)

            '右上角(次の右上角への座標)
            s.X = e.X : s.Y = e.Y : e.X = drawRect.Width : e.Y = drawRect.Y + cnSize / 2
            ' The arc box's left side is Width - cnSize, so the box ends exactly at Width. e
            ' already holds the arc's end point, on the right edge half a diameter down.
            gp.AddArc(s.X, s.Y, cnSize, cnSize, 270, 90)

            '右ライン
            s.X = e.X : s.Y = e.Y : e.Y = drawRect.Height - cnSize
            ' The right edge runs down to Height - cnSize, and the automatic join covers the last
            ' half-diameter to where the lower arc starts.
            gp.AddLine(s, e)

            '右下角(次の左下角への座標)
            s.X = e.X - cnSize : s.Y = e.Y : e.X = drawRect.Width - cnSize : e.Y = drawRect.Height
            ' s moves to the box's top-left corner, at Width - cnSize and Height - cnSize, before
            ' the arc is added. e is set to a point on the bottom edge.
            gp.AddArc(s.X, s.Y, cnSize, cnSize, 0, 90)

            '下部ライン
            s.X = e.X : s.Y = e.Y : e.X = drawRect.X + cnSize
            ' The bottom line ends at X + cnSize, and the join continues it to the lower-left
            ' arc's start at X + cnSize / 2.
            gp.AddLine(s, e)

            '左下角(次の左上角への座標)
            s.X = drawRect.X : s.Y = e.Y - cnSize : e.X = drawRect.X : e.Y = drawRect.Height - cnSize / 2
            ' The box top is e.Y - cnSize, which equals Height - cnSize because e.Y still lies on
            ' the bottom edge.
            gp.AddArc(s.X, s.Y, cnSize, cnSize, 90, 90)

            '左ライン
            s.X = e.X : s.Y = e.Y : e.X = drawRect.X : e.Y = drawRect.Y + cnSize / 2
            ' The left line ends at Y + cnSize / 2, where the first arc began, so CloseFigure adds
            ' no visible segment.
            gp.AddLine(s, e)

            gp.CloseFigure()

            Return gp

        End Function

        ''' <summary>上部が丸められたRECTを作成する</summary>
        Public Shared Function CreatePathRoundRectForTop(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean) As Drawing2D.GraphicsPath
            Dim cnSize As Single

            ' Only the upper corners are round, so the limit uses twice the height. A height of 10
            ' under a width of 100 gives (20 \ 5 + 1) × 2 = 10, an arc as wide as the whole
            ' height. Otherwise the width decides.
            If drawRect.Height * 2 < drawRect.Width Then
                cnSize = CLng((drawRect.Height * 2) \ 5 + 1) * 2.0F
            Else
                cnSize = CLng(drawRect.Width \ 5 + 1) * 2.0F
            End If

            Return CreatePathRoundRectForTop(drawRect, isClose, cnSize)

        End Function

        ''' <summary>上部が丸められたRECTを作成する</summary>
        Public Shared Function CreatePathRoundRectForTop(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean, ByVal cnSize As Single) As Drawing2D.GraphicsPath
            ' The open figure runs from the bottom-left up, over two arcs of diameter cnSize, and
            ' down the right side to Y + Height. Each arc's start is joined to the previous point
            ' automatically.
            Dim gp As New Drawing2D.GraphicsPath

            '左ライン
            gp.AddLine(drawRect.X, drawRect.Y + drawRect.Height, drawRect.X, drawRect.Y + drawRect.Height - cnSize / 2)
            '左上角
            gp.AddArc(drawRect.X, drawRect.Y, cnSize, cnSize, 180, 90)
            '上部ライン
            gp.AddLine(drawRect.X + cnSize / 2, drawRect.Y, drawRect.Width - cnSize / 2, drawRect.Y)
            '右上角
            gp.AddArc(drawRect.Width - cnSize, drawRect.Y, cnSize, cnSize, 270, 90)
            '右ライン
            gp.AddLine(drawRect.Width, drawRect.Y + cnSize / 2, drawRect.Width, drawRect.Y + drawRect.Height)

            ' Closing adds the straight bottom edge from the right side back to the start.
            If isClose Then
                gp.CloseFigure()
            End If

            Return gp

        End Function

        ''' <summary>下部が丸められたRECTを作成する</summary>
        Public Shared Function CreatePathRoundRectForBottom(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean) As Drawing2D.GraphicsPath
            Dim cnSize As Single

            ' Uses the same doubled-height rule as the top variant, so matching halves get equal
            ' corners.
            If drawRect.Height * 2 < drawRect.Width Then
                cnSize = CLng((drawRect.Height * 2) \ 5 + 1) * 2.0F
            Else
                cnSize = CLng(drawRect.Width \ 5 + 1) * 2.0F
            End If

            Return CreatePathRoundRectForBottom(drawRect, isClose, cnSize)

        End Function

        ''' <summary>下部が丸められたRECTを作成する</summary>
        Public Shared Function CreatePathRoundRectForBottom(ByVal drawRect As System.Drawing.RectangleF, _
                                                            ByVal isClose As Boolean, _
                                                            ByVal cnSize As Single) As Drawing2D.GraphicsPath

            ' This mirrors the top variant: the figure runs from the top-right down, through the
            ' two lower arcs, and up to the top-left. Where a line stops short of an arc, as at
            ' Width - cnSize against the arc end at Width - cnSize / 2, the path joins them.
            Dim gp As New Drawing2D.GraphicsPath

            '右ライン
            gp.AddLine(drawRect.Width, drawRect.Y, drawRect.Width, drawRect.Y + drawRect.Height - cnSize)
            '右下角
            gp.AddArc(drawRect.Width - cnSize, drawRect.Y + drawRect.Height - cnSize, cnSize, cnSize, 0, 90)
            '下部ライン
            gp.AddLine(drawRect.Width - cnSize, drawRect.Y + drawRect.Height, drawRect.X + cnSize / 2, drawRect.Y + drawRect.Height)
            '左下角
            gp.AddArc(drawRect.X, drawRect.Y + drawRect.Height - cnSize, cnSize, cnSize, 90, 90)
            '左ライン
            gp.AddLine(drawRect.X, drawRect.Y + drawRect.Height - cnSize, drawRect.X, drawRect.Y)

            ' Closing adds the straight top edge from the top-left back to the start.
            If isClose Then
                gp.CloseFigure()
            End If

            Return gp

        End Function

        ''' <summary>左半分が丸められた四角を作成する</summary>
        ''' <param name="drawRect">描画座標</param>
        ''' <returns>描画座標配列</returns>
        ''' <remarks>共通処理</remarks>
        Public Shared Function CreatePathCircleRectL(ByVal drawRect As System.Drawing.RectangleF) As Drawing2D.GraphicsPath

            '表示用座標の作成
            Dim gp As New Drawing2D.GraphicsPath
            ' The arc diameter is Height - Y, and the sweep from 90 to 270 degrees draws the left
            ' half. With X = 0 and a height of 20, the straight top edge starts at x = 10.
            gp.AddArc(drawRect.X, drawRect.Y, drawRect.Height - drawRect.Y, drawRect.Height - drawRect.Y, 90, 180)

            ' The top edge runs from the end of the semicircle to Width, used as the right
            ' coordinate. For the example with a width of 100, it spans 10 to 100.
            gp.AddLine(drawRect.X + drawRect.Height / 2, drawRect.Y, drawRect.Width, drawRect.Y)

            ' The right edge drops from Y to Height.
            gp.AddLine(drawRect.Width, drawRect.Y, drawRect.Width, drawRect.Height)

            ' The bottom edge ends at X + Height / 2, which is the semicircle's first point.
            ' CloseFigure therefore only meets that point.
            gp.AddLine(drawRect.Width, drawRect.Height, drawRect.X + drawRect.Height / 2, drawRect.Height)
            gp.CloseFigure()

            Return gp

        End Function

        ''' <summary>左右が円の四角を作成する</summary>
        ''' <param name="drawRect">描画座標</param>
        ''' <returns>描画座標配列</returns>
        ''' <remarks>共通処理</remarks>
        Public Shared Function CreatePathCircleRectLR(ByVal drawRect As System.Drawing.RectangleF) As Drawing2D.GraphicsPath

            '表示用座標の作成
            Dim gp As New Drawing2D.GraphicsPath

            '左半分を丸くする
            gp.AddArc(drawRect.X, drawRect.Y, drawRect.Height - drawRect.Y, drawRect.Height - drawRect.Y, 90, 180)

            ' With X and Y at 0, a width of 100 and a height of 20, the top edge runs from 10 to
            ' 80. The right semicircle's box spans 80 to 100, so the path joins 80 to the arc's
            ' top point at 90.
            gp.AddLine(drawRect.X + drawRect.Height / 2, drawRect.Y, drawRect.X + drawRect.Width - drawRect.Height, drawRect.Y)

            '右半分を丸くする
            gp.AddArc(drawRect.X + drawRect.Width - drawRect.Height, drawRect.Y, drawRect.Height - drawRect.Y, drawRect.Height - drawRect.Y, 270, 180)

            '下部ライン
            gp.AddLine(drawRect.X + drawRect.Width - drawRect.Height, drawRect.Height, drawRect.X + drawRect.Height / 2, drawRect.Height)
            ' The bottom line ends at the left arc's start point, (10, 20) in the example, so
            ' CloseFigure adds nothing visible.
            gp.CloseFigure()

            Return gp

        End Function

        ''' <summary>右半分が丸められた四角を作成する</summary>
        ''' <param name="drawRect">描画座標</param>
        ''' <returns>描画座標配列</returns>
        ''' <remarks>共通処理</remarks>
        Public Shared Function CreatePathCircleRectR(ByVal drawRect As System.Drawing.RectangleF) As Drawing2D.GraphicsPath

            ' The mirror of CreatePathCircleRectL, with the right semicircle placed as in
            ' CreatePathCircleRectLR.
            Dim gp As New Drawing2D.GraphicsPath

            ' The straight top edge runs from X to the left side of the right semicircle's box,
            ' and the path then joins it to the arc's top point half a height further on.
            gp.AddLine(drawRect.X, drawRect.Y, drawRect.X + drawRect.Width - drawRect.Height, drawRect.Y)

            '右半分を丸くする
            gp.AddArc(drawRect.X + drawRect.Width - drawRect.Height, drawRect.Y, drawRect.Height - drawRect.Y, drawRect.Height - drawRect.Y, 270, 180)

            ' The bottom edge starts under the box's left side and runs back to X.
            gp.AddLine(drawRect.X + drawRect.Width - drawRect.Height, drawRect.Height, drawRect.X, drawRect.Height)

            ' The left edge climbs back to the start point, so the figure is complete before
            ' CloseFigure.
            gp.AddLine(drawRect.X, drawRect.Height, drawRect.X, drawRect.Y)
            gp.CloseFigure()

            Return gp

        End Function

        ' The half-height variants below take the top or bottom half of the shape. A half's
        ' corner is a quarter of the full-height circle, so its arc box is twice the half's
        ' height. As in CreatePathRoundRectForTop/ForBottom, the top figure runs from the
        ' bottom-left to the bottom-right and the bottom figure from the top-right to the top-left;
        ' isClose adds the remaining straight edge.

        ''' <summary>左半分が丸められた四角の上部を作成する</summary>
        Public Shared Function CreatePathCircleRectLForTop(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean) As Drawing2D.GraphicsPath
            Dim gp As New Drawing2D.GraphicsPath
            ' A height of 10 gives a 20 × 20 arc box. Its upper-left quarter runs from (X, Y + 10)
            ' to (X + 10, Y), so the arc begins at the bottom-left corner and closing draws only
            ' the bottom edge.
            Dim cnSize As Single = drawRect.Height * 2

            '左上角
            gp.AddArc(drawRect.X, drawRect.Y, cnSize, cnSize, 180, 90)
            '上部ライン
            gp.AddLine(drawRect.X + drawRect.Height, drawRect.Y, drawRect.Width, drawRect.Y)
            '右ライン
            gp.AddLine(drawRect.Width, drawRect.Y, drawRect.Width, drawRect.Y + drawRect.Height)

            If isClose Then
                gp.CloseFigure()
            End If

            Return gp
        End Function

        ''' <summary>左半分が丸められた四角の下部を作成する</summary>
        Public Shared Function CreatePathCircleRectLForBottom(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean) As Drawing2D.GraphicsPath
            Dim gp As New Drawing2D.GraphicsPath
            ' The box top is Y - Height, so the quarter arc runs from X + Height on the bottom
            ' edge to (X, Y), the top-left corner, where the figure ends.
            Dim cnSize As Single = drawRect.Height * 2

            '右ライン
            gp.AddLine(drawRect.Width, drawRect.Y, drawRect.Width, drawRect.Y + drawRect.Height)
            '下部ライン
            gp.AddLine(drawRect.Width, drawRect.Y + drawRect.Height, drawRect.X + drawRect.Height, drawRect.Y + drawRect.Height)
            '左下角
            gp.AddArc(drawRect.X, drawRect.Y + drawRect.Height - cnSize, cnSize, cnSize, 90, 90)

            If isClose Then
                gp.CloseFigure()
            End If

            Return gp
        End Function

        ''' <summary>右半分が丸められた四角の上部を作成する</summary>
        Public Shared Function CreatePathCircleRectRForTop(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean) As Drawing2D.GraphicsPath
            Dim gp As New Drawing2D.GraphicsPath
            ' The box starts at Width - 2 × Height, so the quarter arc runs from (Width - Height,
            ' Y) to (Width, Y + Height), the bottom-right corner.
            Dim cnSize As Single = drawRect.Height * 2

            '左ライン
            gp.AddLine(drawRect.X, drawRect.Y + drawRect.Height, drawRect.X, drawRect.Y)
            '上部ライン
            gp.AddLine(drawRect.X, drawRect.Y, drawRect.Width - drawRect.Height, drawRect.Y)
            '右上角
            gp.AddArc(drawRect.Width - cnSize, drawRect.Y, cnSize, cnSize, 270, 90)

            If isClose Then
                gp.CloseFigure()
            End If

            Return gp
        End Function

        ''' <summary>右半分が丸められた四角の下部を作成する</summary>
        Public Shared Function CreatePathCircleRectRForBottom(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean) As Drawing2D.GraphicsPath
            Dim gp As New Drawing2D.GraphicsPath
            ' The quarter arc runs from the top-right corner (Width, Y) to (Width - Height, Y +
            ' Height), where the bottom line begins.
            Dim cnSize As Single = drawRect.Height * 2

            '右下角
            gp.AddArc(drawRect.Width - cnSize, drawRect.Y + drawRect.Height - cnSize, cnSize, cnSize, 0, 90)
            '下部ライン
            gp.AddLine(drawRect.Width - drawRect.Height, drawRect.Y + drawRect.Height, drawRect.X, drawRect.Y + drawRect.Height)
            '左ライン
            gp.AddLine(drawRect.X, drawRect.Y + drawRect.Height, drawRect.X, drawRect.Y)

            If isClose Then
                gp.CloseFigure()
            End If

            Return gp
        End Function

        ''' <summary>左右が円の四角の上部を作成する</summary>
        Public Shared Function CreatePathCircleRectLRForTop(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean) As Drawing2D.GraphicsPath
            Dim gp As New Drawing2D.GraphicsPath
            ' For a width of 100 and a height of 10 at the origin, the arc boxes span 0–20 and
            ' 80–100, and the top line runs from 10 to 90.
            Dim cnSize As Single = drawRect.Height * 2

            '左上角
            gp.AddArc(drawRect.X, drawRect.Y, cnSize, cnSize, 180, 90)
            '上部ライン
            gp.AddLine(drawRect.X + drawRect.Height, drawRect.Y, drawRect.Width - drawRect.Height, drawRect.Y)
            '右上角
            gp.AddArc(drawRect.Width - cnSize, drawRect.Y, cnSize, cnSize, 270, 90)

            If isClose Then
                gp.CloseFigure()
            End If

            Return gp
        End Function

        ''' <summary>左右が円の四角の下部を作成する</summary>
        Public Shared Function CreatePathCircleRectLRForBottom(ByVal drawRect As System.Drawing.RectangleF, ByVal isClose As Boolean) As Drawing2D.GraphicsPath
            Dim gp As New Drawing2D.GraphicsPath
            ' The figure starts at (Width, Y) and ends at (X, Y), so closing draws the straight
            ' top edge.
            Dim cnSize As Single = drawRect.Height * 2

            '右下角
            gp.AddArc(drawRect.Width - cnSize, drawRect.Y + drawRect.Height - cnSize, cnSize, cnSize, 0, 90)
            '下部ライン
            gp.AddLine(drawRect.Width - drawRect.Height, drawRect.Y + drawRect.Height, drawRect.X + drawRect.Height, drawRect.Y + drawRect.Height)
            '左下角
            gp.AddArc(drawRect.X, drawRect.Y + drawRect.Height - cnSize, cnSize, cnSize, 90, 90)

            If isClose Then
                gp.CloseFigure()
            End If

            Return gp
        End Function

    End Class

End Namespace
