' Shows a 2-D plot of shared JWingCom data in a window, with labelled axes: either two circles or
' a closed outline of Npoint points. DrawExecute renders the picture into the off-screen bitmap
' PicImage. Middle-button drag and the mouse wheel only repaint that bitmap onto PictureBox1,
' shifted by Xmove/Ymove and scaled by DrawRatio, without redrawing the geometry. Load, the screen
' toggle and ResizeEnd must size PictureBox1 first, then call DrawAreaSet, then build a matching
' bitmap and draw into it, because the drawing scale comes from the area limits. Printing copies
' the unzoomed bitmap.
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Public Class JWingSDraw
    ''' <summary>
    ''' Off-screen drawing at the picture box's size; pan and zoom scale and shift this bitmap
    ''' rather than redraw the geometry.
    ''' </summary>
    Dim PicImage As Bitmap
    ''' <summary>
    ''' Set to 1 once a full drawing exists; ResizeEnd acts only when it is above 0.
    ''' </summary>
    Dim InitFlag As Integer
    Dim KmouseDrag As Integer
    ''' <summary>
    ''' Zoom factor applied when PicImage is painted; 1 means one bitmap pixel per screen pixel.
    ''' </summary>
    Dim DrawRatio As Single
    ''' <summary>
    ''' Xm0/Ym0 hold where the middle-button drag began and Xm1/Ym1 the last point painted during
    ''' it, all in picture-box pixels.
    ''' </summary>
    Dim Xm0 As Single
    Dim Ym0 As Single
    Dim Xm1 As Single
    Dim Ym1 As Single
    ''' <summary>
    ''' Committed pan offset: where the bitmap's top-left corner is painted within the picture box.
    ''' </summary>
    Dim Xmove As Single
    Dim Ymove As Single

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'コピー印刷
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        InitDrawExe()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Kscreen 0 fills the working area and 1 gives a fixed 802x595 window with a 610x450
        ' picture; OptFileOut saves the choice before it is applied.
        If JWingCom.Kscreen = 0 Then
            JWingCom.Kscreen = 1
        Else
            JWingCom.Kscreen = 0
        End If
        JWingCom.OptFileOut()

        If JWingCom.Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 186, ClientSize.Height - 104)
        Else
            SetDesktopBounds(0, 0, 802, 595)
            PictureBox1.Size = New Size(610, 450)
        End If

        DrawAreaSet()

        ' The old bitmap is replaced at the new picture size; InitDrawExe then attaches the new
        ' one to PictureBox1 and resets zoom and pan.
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub


    ''描画エリア設定
    Private Sub DrawAreaSet()

        ' Margins are 40 px left, top and bottom and 50 px right. A 610x450 picture gives X
        ' 40..560 and Y 40..410, so DrawExecute passes a 520x370 area to DrawScaleS.
        JWingCom.Xlower = 40
        JWingCom.Xupper = PictureBox1.Width - 50
        JWingCom.Ylower = 40
        JWingCom.Yupper = PictureBox1.Height - 40

    End Sub

    '描画処理
    Private Sub DrawExecute(ByRef gr As Graphics)
        Dim Strp As String
        Dim i As Integer
        Dim Xa As Single
        Dim Ya As Single
        Dim Xb As Single
        Dim Yb As Single
        Dim Xc As Single
        Dim Yc As Single
        Dim Xd As Single
        Dim Yd As Single
        Dim Unx As Single
        Dim Uny As Single
        Dim pfont As Font = New Font("ＭＳ ゴシック", 10)
        Dim xBrush As Brush = New SolidBrush(Color.Black)
        Dim DpiX As Single
        Dim DpiY As Single

        DpiX = gr.DpiX
        DpiY = gr.DpiY

        ' The scale is recomputed on every draw from the current area limits and axis ranges, so
        ' DrawAreaSet must run after any resize and before this.
        Unx = JWingCom.Xupper - JWingCom.Xlower
        Uny = JWingCom.Yupper - JWingCom.Ylower
        JWingCom.DrawScaleS(DpiX, DpiY, Unx, Uny, JWingCom.XaxisMin, JWingCom.XaxisMax, JWingCom.YaxisMin, JWingCom.YaxisMax)

        Strp = "X座標 " + Str(JWingCom.XaxisMin) + "～" + Str(JWingCom.XaxisMax)
        Strp = Strp + "    " + "Y座標 " + Str(JWingCom.YaxisMin) + "～" + Str(JWingCom.YaxisMax)
        gr.DrawString(Strp, pfont, xBrush, 10, 10)

        '座標軸
        Xa = JWingCom.XaxisMin
        Ya = 0
        ' XYCalc2's two arguments are drawn afterwards as picture coordinates, so the code relies
        ' on it to convert them in place; every point is converted before use.
        JWingCom.XYCalc2(Xa, Ya)
        Xb = JWingCom.XaxisMax
        Yb = 0
        JWingCom.XYCalc2(Xb, Yb)
        ' The X axis runs along Y=0 across the full X range; the Y axis is then drawn along X=0.
        gr.DrawLine(Pens.Black, Xa, Ya, Xb, Yb)
        Xa = 0
        Ya = JWingCom.YaxisMin
        JWingCom.XYCalc2(Xa, Ya)
        Xb = 0
        Yb = JWingCom.YaxisMax
        JWingCom.XYCalc2(Xb, Yb)
        gr.DrawLine(Pens.Black, Xa, Ya, Xb, Yb)

        If JWingCom.KindSDraw = 0 Then
            '基本円作画
            Xa = -JWingCom.RC
            ' The circle's bounding box comes from its world corners (-RC, RC) and (RC, -RC);
            ' width and height are the differences of the converted corners.
            Ya = JWingCom.RC
            JWingCom.XYCalc2(Xa, Ya)
            Xb = JWingCom.RC
            Yb = -JWingCom.RC
            JWingCom.XYCalc2(Xb, Yb)
            gr.DrawEllipse(Pens.Blue, Xa, Ya, Xb - Xa, Yb - Ya)

            ' The second circle is centred at (XC2, YC2) with radius RC2 and uses the same corner
            ' method.
            Xa = JWingCom.XC2 - JWingCom.RC2
            Ya = JWingCom.YC2 + JWingCom.RC2
            JWingCom.XYCalc2(Xa, Ya)
            Xb = JWingCom.XC2 + JWingCom.RC2
            Yb = JWingCom.YC2 - JWingCom.RC2
            JWingCom.XYCalc2(Xb, Yb)
            gr.DrawEllipse(Pens.Red, Xa, Ya, Xb - Xa, Yb - Ya)
        Else
            '線図
            For i = 1 To JWingCom.Npoint
                ' Points are 1-based. Each segment joins point i to i+1, and the last one wraps
                ' back to point 1 to close the outline; with Npoint 0 nothing is drawn.
                Xc = JWingCom.X(i)
                Yc = JWingCom.Y(i)
                JWingCom.XYCalc2(Xc, Yc)
                If i < JWingCom.Npoint Then
                    Xd = JWingCom.X(i + 1)
                    Yd = JWingCom.Y(i + 1)
                Else
                    Xd = JWingCom.X(1)
                    Yd = JWingCom.Y(1)
                End If
                JWingCom.XYCalc2(Xd, Yd)
                gr.DrawLine(Pens.Green, Xc, Yc, Xd, Yd)
            Next i
        End If
        ' The font and brush are created on every call and released here.
        pfont.Dispose()
        xBrush.Dispose()

    End Sub

    Private Sub InitDrawExe()
        Dim gr As Graphics
        ' Attaching PicImage first makes the picture box show the freshly drawn bitmap.
        PictureBox1.Image = PicImage
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        DrawExecute(gr)
        ' A full draw resets zoom to 1 and pan to 0, so any earlier view is discarded.
        DrawRatio = 1
        InitFlag = 1
        Xmove = 0
        Ymove = 0
        gr.Dispose()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Renders the geometry into the bitmap again, then paints it with the current DrawRatio and
    ''' pan, so unlike InitDrawExe it keeps the view.
    ''' </summary>
    Private Sub ReDrawExe()
        Dim gr As Graphics
        Dim wg As Integer
        Dim hg As Integer
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        DrawExecute(gr)
        gr.Dispose()
        ' This paints straight onto the control, and the control's own repaint replaces it with
        ' the plain bitmap.
        gr = PictureBox1.CreateGraphics()
        ' The scaled size is rounded to whole pixels; for example, DrawRatio 1.1 on a 610 px
        ' bitmap gives 671.
        wg = DrawRatio * PicImage.Width()
        hg = DrawRatio * PicImage.Height()
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, Xmove, Ymove, wg, hg)
        gr.Dispose()
        Application.DoEvents()
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        '中ボタン押下
        If e.Button = MouseButtons.Middle Then
            '描画領域内なら
            If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                '始点、移動開始座標を記録
                Xm0 = e.X
                Ym0 = e.Y
                ' A release without a move then adds nothing to the pan.
                Xm1 = Xm0
                Ym1 = Ym0
            End If
        End If

    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        ' Focusing the picture box on entry lets it receive the wheel events handled below.
        PictureBox1.Select()
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        '中ボタン移動
        If e.Button = MouseButtons.Middle Then
            ' Repaints only once the cursor is more than 5 px, on either axis, from both the drag
            ' start and the last painted point, so small jitters do not repaint.
            Dim mousealert As Integer = 5
            If (Math.Abs(e.X - Xm0) > mousealert Or Math.Abs(e.Y - Ym0) > mousealert) And (Math.Abs(e.X - Xm1) > mousealert Or Math.Abs(e.Y - Ym1) > mousealert) Then
                '描画領域内なら
                If (e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                    '終点
                    Xm1 = e.X
                    Ym1 = e.Y
                    '移動
                    Dim gr As Graphics
                    Dim wg As Integer
                    Dim hg As Integer
                    Dim XmW As Single
                    Dim YmW As Single
                    ' Preview offset only; Xmove stays unchanged until MouseUp. For example, with
                    ' Xmove 0, a drag from X 100 to 130 paints the bitmap at X 30.
                    XmW = Xmove + Xm1 - Xm0
                    YmW = Ymove + Ym1 - Ym0

                    gr = PictureBox1.CreateGraphics()
                    wg = DrawRatio * PicImage.Width()
                    hg = DrawRatio * PicImage.Height()
                    gr.Clear(Color.White)
                    gr.DrawImage(PicImage, XmW, YmW, wg, hg)
                    gr.Dispose()
                End If
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        '中ボタン押上
        If e.Button = MouseButtons.Middle Then
            '移動確定
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If
    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim wg As Integer
        Dim hg As Integer
        Dim Xfw As Integer
        Dim Yfw As Integer
        Dim Ratio As Single
        Dim gr As Graphics
        If (e.Delta <> 0) Then
            ' Cursor position measured from the bitmap's painted origin, in displayed pixels.
            Xfw = e.X - Xmove
            Yfw = e.Y - Ymove
            gr = PictureBox1.CreateGraphics()
            '拡大・縮小
            If e.Delta > 0 Then
                ' Each wheel event scales by a fixed step whatever the size of Delta; one step in
                ' and one out gives 1.1 × 0.9 = 0.99, not 1.
                Ratio = 1.1
            Else
                Ratio = 0.9
            End If
            DrawRatio = Ratio * DrawRatio
            ' Shifts the origin so that the bitmap point under the cursor stays put. For example,
            ' with Xmove 0 and the cursor at X 200, zooming in gives Xfw 200 and a new Xmove of
            ' 200 − 220 = −20.
            Xmove = e.X - Ratio * Xfw
            Ymove = e.Y - Ratio * Yfw

            wg = DrawRatio * PicImage.Width()
            hg = DrawRatio * PicImage.Height()
            gr.Clear(Color.White)
            gr.DrawImage(PicImage, Xmove, Ymove, wg, hg)
            gr.Dispose()
        End If

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, _
            ByVal e As System.Drawing.Printing.PrintPageEventArgs) _
            Handles PrintDocument1.PrintPage
        Dim gr As Graphics = e.Graphics
        Dim pfont As Font = New Font("ＭＳ ゴシック", 12)
        Dim xBrush As Brush = New SolidBrush(Color.Black)
        ' The title goes at the top and the bitmap below it at a fixed 610x450, so the page shows
        ' the unzoomed, unpanned drawing whatever the screen view.
        gr.DrawString(JWingCom.Title, pfont, xBrush, 20, 20)
        gr.DrawImage(PictureBox1.Image, 20, 60, 610, 450)
        pfont.Dispose()
        xBrush.Dispose()
    End Sub

    Private Sub JWingSDraw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Strp As String
        ' Xmouse and Ymouse get indices 0 to 2.
        ReDim JWingCom.Xmouse(2)
        ReDim JWingCom.Ymouse(2)
        ' Sizing must come before DrawAreaSet and the bitmap creation, because both read
        ' PictureBox1's size.
        If JWingCom.Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 186, ClientSize.Height - 104)
        Else
            SetDesktopBounds(0, 0, 802, 595)
            PictureBox1.Size = New Size(610, 450)
        End If
        Label1.Text = JWingCom.Title

        ' The label shows both radii for the circle view, otherwise WingLen.
        If JWingCom.KindSDraw = 0 Then
            Strp = "基本円半径＝" + Str(JWingCom.RC) + "    " + "第２円半径＝" + Str(JWingCom.RC2)
        Else
            Strp = "翼弦長＝" + Str(JWingCom.WingLen)
        End If
        Label1.Text = Label1.Text + "    " + Strp
        KmouseDrag = 0
        InitFlag = 0
        DrawAreaSet()
        '描画処理
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    Private Sub JWingSDraw_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        Dim gr As Graphics
        ' InitFlag is 0 until the first drawing in Load and is cleared while this handler works,
        ' so the resize code does not run then, nor when the window was only moved.
        If InitFlag > 0 And PictureBox1.Size <> New Size(ClientSize.Width - 186, ClientSize.Height - 104) Then
            ' Enforces a minimum window of 802x595, the same size as the fixed screen mode.
            If Me.Width < 802 Then
                Me.Width = 802
            End If
            If Me.Height < 595 Then
                Me.Height = 595
            End If
            PictureBox1.Size = New Size(ClientSize.Width - 186, ClientSize.Height - 104)
            InitFlag = 0
            ' Rebuilds the bitmap at the new size and redraws it the way InitDrawExe does,
            ' resetting zoom and pan.
            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            gr = Graphics.FromImage(PictureBox1.Image)
            DrawAreaSet()
            gr.Clear(Color.White)
            DrawExecute(gr)
            DrawRatio = 1
            Xmove = 0
            Ymove = 0
            gr.Dispose()
            InitFlag = 1
        End If
    End Sub
End Class
