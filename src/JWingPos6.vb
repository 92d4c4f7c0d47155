' Reads a velocity pair for each node from a result file into Tfp, then draws them as arrows at
' the node positions, with element outlines and an optional label for one picked node. Load sizes
' the picture box, reads the file and calls InitDrawExe. InitDrawExe renders into PicImage at
' scale 1 through DrawExecute. Later views paint that bitmap scaled by DrawRatio and shifted by
' Xmove and Ymove. A left drag picks elements to zoom into, a middle drag pans, the wheel zooms
' about the cursor and a right click picks a node. InitFlag 0 makes the next DrawExecute recompute
' the axis range, base length and speed arrays; every other draw reuses them.
Option Explicit On 

Imports System.Math
Imports System.Drawing.Drawing2D
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Text

Public Class JWingPos6

    ''' <summary>
    ''' Always drawn at scale 1. Pan and zoom rescale this image instead of redrawing vectors. It is
    ''' disposed and replaced whenever the picture size or the element selection changes.
    ''' </summary>
    Dim PicImage As Bitmap
    ''' <summary>
    ''' LabBuf holds the speed heading, which the printout reuses. LabBuf2 follows it in Label1 and
    ''' is set empty at load.
    ''' </summary>
    Dim LabBuf, LabBuf2 As String
    ''' <summary>
    ''' KmouseDrag 0 means no left drag. 1 means pressed with no frame on screen. 2 means a
    ''' reversible frame is on screen and must be drawn again to erase it.
    ''' </summary>
    Dim InitFlag, KmouseDrag As Integer

    ''' <summary>
    ''' Pen width for arrows, clamped to 1..3 by TextInputAll.
    ''' </summary>
    Dim LineWidth As Integer
    ''' <summary>
    ''' Cvector scales shaft length and Carrow scales barb length. DrawRatio is the display zoom
    ''' applied to PicImage. StdLenb is the base arrow length from the last full recalculation.
    ''' </summary>
    Dim Carrow, Cvector, DrawRatio, StdLenb As Single
    ''' <summary>
    ''' Xm0/Ym0 is the middle-button press point and Xm1/Ym1 the last accepted middle-drag point.
    ''' Xmb/Ymb is the latest left-button point. Xmove/Ymove is the pixel offset of the scaled
    ''' image.
    ''' </summary>
    Dim Xm0, Ym0, Xm1, Ym1, Xmb, Ymb, Xmove, Ymove As Single
    ''' <summary>
    ''' The left-button press point, which stays one corner of the frame while dragging.
    ''' </summary>
    Dim Xms, Yms As Single
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' Indexed by node 1..Npoint: the direction in radians and the speed. A Vector of 0 marks a
    ''' node as not yet computed in VectorCalc and as skipped in VectorDraw.
    ''' </summary>
    Dim Angle(), Vector() As Single

    ''' <summary>
    ''' Skips input until the header chosen by KindSpace. It then reads six values per node and
    ''' keeps only the fourth and fifth, as the node's two velocity components. The loop has no
    ''' end-of-file test, so the header must be present.
    ''' </summary>
    Private Sub CfileInput2(ByVal fxx As String)

        Dim lbuf As String = ""
        Dim Nbp, nf As Integer

        ' FreeFile gives an unused file number, so other open files are not disturbed.
        nf = FreeFile()
        FileOpen(nf, fxx, OpenMode.Input)

        Dim headLabel As String
        If KindSpace = 1 Then
            headLabel = "＜計算空間の結果出力＞"
        Else
            headLabel = "＜物理空間の結果出力＞"
        End If

        Do
            Input(nf, lbuf)
        Loop While lbuf <> headLabel
        ' One item after the header is read and discarded before the node rows begin.
        Input(nf, lbuf)

        Dim ip, j As Integer
        Dim dum1, dum2, dum3 As Single
        For ip = 1 To Npoint
            ' Node ip's pair goes to the odd and even slots; for ip = 3, that is Tfp(5) and
            ' Tfp(6).
            j = 2 * ip - 1
            ' Nbp and the dum values are read only to step past their columns.
            Input(nf, Nbp)
            Input(nf, dum1)
            Input(nf, dum2)
            Input(nf, Tfp(j))
            Input(nf, Tfp(j + 1))
            Input(nf, dum3)
        Next

        FileClose(nf)

    End Sub

    ''' <summary>
    ''' Maps data point (xb, yb), plus an offset (dxnew, dynew) times ratiodraw, to picture pixels
    ''' and writes the result back through the ByRef arguments. Below 1, Cfix shrinks the y pixel
    ''' span; otherwise it divides x. A nonzero icheck swaps the axes. With XaxisMin 0, XYscale 10,
    ''' xb 2, no offset, Cfix 1 and icheck 0, xp is 20 and xb becomes 20 + Xlower = 60.
    ''' </summary>
    Private Sub DispPositon(ByVal icheck As Integer, ByVal dxnew As Single,
                           ByVal dynew As Single, ByVal ratiodraw As Single,
                           ByRef xb As Single, ByRef yb As Single)

        Dim xp, yp As Single
        xp = (xb - XaxisMin) * XYscale + dxnew * ratiodraw
        yp = (yb - YaxisMin) * XYscale + dynew * ratiodraw


        If Cfix < 1.0# Then
            If icheck = 0 Then
                xb = xp + Xlower
                ' Y is measured down from Yupper, so larger data y lands higher on screen.
                yb = Yupper - yp * Cfix
            Else
                xb = yp + Xlower
                yb = xp * Cfix + Ylower
            End If
        Else
            If icheck = 0 Then
                xb = xp / Cfix + Xlower
                yb = Yupper - yp
            Else
                xb = yp / Cfix + Xlower
                yb = xp + Ylower
            End If
        End If

    End Sub

    ''' <summary>
    ''' Leaves a 40-pixel margin on each side; a 600x450 box gives x 40..560 and y 40..410. It must
    ''' run after any resize and before drawing, because DrawExecute takes dw and dh from these
    ''' bounds.
    ''' </summary>
    Private Sub DrawAreaSet()

        'data area を設定する

        Xlower = 40
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40

    End Sub

    Private Sub DrawExecute(ByRef gr As Graphics)

        ' The text boxes are read first, so edited scale factors apply to this draw.
        TextInputAll()

        Dim xdpm, ydpm, c1, a1, vecmax1, vxmaxb, vxminb, vymaxb, vyminb As Single
        Dim dw, dh As Single

        xdpm = gr.DpiX
        ydpm = gr.DpiY

        dw = Xupper - Xlower : dh = Yupper - Ylower

        ' Only a full recalculation scans the selected elements KE1..KE2 for the axis range and
        ' fills Vector and Angle. Plain redraws keep the earlier values.
        If InitFlag = 0 Then
            If KindSpace = 1 Then
                AxisCheck(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax, X, Y)
            Else
                AxisCheck(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax, XT, YT)
            End If

            StdLenb = NCalS * RC / NX

            VectorCalc(KE1, KE2, vecmax1, vxmaxb, vxminb, vymaxb, vyminb)
            ' Kept so later draws with InitFlag 1 scale arrows against the same maximum.
            VecMaxb = vecmax1

            LabBuf = "速度ベクトル図      作画範囲の最大速度＝" + Str(vecmax1)
            Label1.Text = Title + vbCrLf + LabBuf + Space(7) + LabBuf2

        End If

        ' Runs on every draw, so the same axis range is refitted to the current dw and dh.
        DrawScaleS(xdpm, ydpm, dw, dh, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

        c1 = StdLenb
        ' Since DispPositon multiplies data lengths by XYscale, 35/XYscale is the data length of
        ' 35 pixels. The base length is capped there: with XYscale 10, a1 is 3.5, so a StdLenb of
        ' 5 is cut to 3.5.
        a1 = 35 / XYscale
        If a1 < c1 Then
            c1 = a1
        End If


        If KindSpace = 1 Then
            VectorDraw(gr, KE1, KE2, c1, VecMaxb, X, Y)
            WingAxisDraw(gr, NNelem, X, Y)
            If KmousePoint > 0 Then MousePointDisp(gr, X, Y)
        Else
            VectorDraw(gr, KE1, KE2, c1, VecMaxb, XT, YT)
            WingAxisDraw(gr, NNelem, XT, YT)
            If KmousePoint > 0 Then MousePointDisp(gr, XT, YT)
        End If
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Orders the two corners and converts them to screen coordinates, which DrawReversibleFrame
    ''' needs. Drawing the same reversible frame twice restores the pixels, and the drag code relies
    ''' on that to erase.
    ''' </summary>
    Private Sub DrawFocusRect2()

        'ｲﾒｰｼﾞ拡大のためのﾌｫｰｶｽ矩形を描く

        Dim xr1, xr2 As Point
        Dim XYfocusD As Rectangle

        If Xmouse(1) <= Xmouse(2) Then
            xr1.X = Xmouse(1)
            xr2.X = Xmouse(2)
        Else
            xr1.X = Xmouse(2)
            xr2.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            xr1.Y = Ymouse(1)
            xr2.Y = Ymouse(2)
        Else
            xr1.Y = Ymouse(2)
            xr2.Y = Ymouse(1)
        End If

        xr1 = PictureBox1.PointToScreen(xr1)
        xr2 = PictureBox1.PointToScreen(xr2)

        XYfocusD.X = xr1.X
        XYfocusD.Y = xr1.Y
        XYfocusD.Width = xr2.X - xr1.X
        XYfocusD.Height = xr2.Y - xr1.Y

        ControlPaint.DrawReversibleFrame(XYfocusD, Color.DarkGray,
                                         FrameStyle.Dashed)

    End Sub

    ''' <summary>
    ''' Full draw into PicImage that also resets zoom to 1 and pan to 0. Setting InitFlag to 1 makes
    ''' later redraws reuse the computed axes and speeds.
    ''' </summary>
    Private Sub InitDrawExe()

        '初期の描画実行

        PictureBox1.Image = PicImage
        Dim gr As Graphics
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)

        DrawExecute(gr)         '標準を描く
        DrawRatio = 1.0#
        InitFlag = 1
        Xmove = 0
        Ymove = 0

        gr.Dispose()

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Circles node KmousePoint with radius 8 and labels it with its speed and two components. The
    ''' label is kept inside the drawing area.
    ''' </summary>
    Private Sub MousePointDisp(ByRef gr As Graphics, ByRef xdb() As Single,
                              ByRef ydb() As Single)

        'マウス近傍の節点を表示
        Dim label0, labu, labv As String
        Dim k, num1, num1u, num1v As Integer
        Dim xb, yb, R, vel2, dy As Single
        ' Index 0 is not used; slots 1 and 2 hold the node's pair.
        Dim TfpB(2) As Single
        Dim pen1 As New Pen(Drawing.Color.Purple)
        pen1.Width = 3.0

        k = KmousePoint
        num1 = 2 * k - 1
        TfpB(1) = Tfp(num1)
        TfpB(2) = Tfp(num1 + 1)
        xb = xdb(k) : yb = ydb(k)
        XYCalc2(xb, yb)

        R = 8 : dy = 2 * R
        gr.DrawEllipse(pen1, xb - R, yb - R, dy, dy)
        xb = xb - R
        ' Near the right edge, the label is pulled left by about 7 pixels per character for the
        ' longest number plus 4. With Xupper 560 and a longest Str of 8 characters, the limit is
        ' 560 - 84 = 476, so an xb of 500 becomes 476.
        If Xupper - xb < 121 Then
            num1u = Len(Str(TfpB(1)))
            num1v = Len(Str(TfpB(2)))
            If num1v > num1u Then num1u = num1v
            dy = Xupper - 7 * (4 + num1u)
            If dy < xb Then xb = dy
        End If

        ' dy and vel2 are scratch here. They become the mapped centre of the axis range, which
        ' decides whether the label goes above or below the node.
        dy = 0.5 * (XaxisMax + XaxisMin)
        vel2 = 0.5 * (YaxisMax + YaxisMin) : XYCalc2(dy, vel2)

        dy = yb
        ' A node above the centre gets its label above, unless that would fall under y 10. A node
        ' below gets it underneath, unless that comes within 40 of Yupper.
        If yb < vel2 Then
            yb = dy - R - 42
            If yb < 10 Then yb = dy + R + 5
        Else
            yb = dy + R + 5
            If Yupper < yb + 40 Then yb = dy - R - 42
        End If
        ' Speed is the length of the pair; components 3 and 4 give 5.
        dy = Sqrt(TfpB(1) ^ 2 + TfpB(2) ^ 2)

        label0 = "全速" + Str(dy) + vbCrLf
        labu = "Ｕ "
        labv = "Ｖ "
        label0 = label0 + labu + Str(TfpB(1)) + vbCrLf

        label0 = label0 + labv + Str(TfpB(2))

        DrawNodeVar(gr, label0, xb, yb)
        pen1.Dispose()

    End Sub

    ''' <summary>
    ''' Redraws PicImage at scale 1, then paints it onto the control with the current zoom and pan.
    ''' Unlike InitDrawExe, it keeps DrawRatio, Xmove and Ymove.
    ''' </summary>
    Private Sub ReDrawExe()

        PictureBox1.Image = PicImage
        Dim gr As Graphics
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)

        DrawExecute(gr)         '標準を描く
        gr.Dispose()

        '----------- 現在の再描画 ----------

        Dim gr0 As Graphics
        gr0 = PictureBox1.CreateGraphics
        Dim w0, h0 As Integer

        ' The assignment to Integer rounds; at DrawRatio 1.21, a 600-pixel width gives 726.
        w0 = DrawRatio * PicImage.Width
        h0 = DrawRatio * PicImage.Height

        gr0.Clear(Color.White)
        gr0.DrawImage(PicImage, Xmove, Ymove, w0, h0)

        gr0.Dispose()

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Returns the shortest edge over all four edges of each flagged element in k1..k2, wrapping
    ''' from corner 4 back to corner 1. It compares squared lengths and takes one square root at the
    ''' end. slen = 0 serves as "unset", so with no flagged elements the result is 0.
    ''' </summary>
    Private Sub SlengthCalc(ByVal k1 As Integer, ByVal k2 As Integer,
                           ByRef slen As Single)

        Dim k, i1, j1, ig, ig1 As Integer
        Dim ax, dx, ay, dy, a1 As Single

        slen = 0
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                '要素データを得る。
                For i1 = 1 To 4
                    ig = NNelem(k, i1)
                    ax = X(ig) : ay = Y(ig)
                    j1 = i1 + 1
                    If j1 > 4 Then j1 = 1

                    ig1 = NNelem(k, j1)
                    dx = ax - X(ig1) : dy = ay - Y(ig1)
                    a1 = dx * dx + dy * dy
                    If slen = 0 Or a1 < slen Then slen = a1
                Next

            End If
        Next

        slen = Sqrt(slen)

    End Sub

    Private Sub TextDispAll()

        TextBox1.Text = LTrim(Str(Cvector))
        TextBox2.Text = LTrim(Str(Carrow))
        TextBox3.Text = LTrim(Str(LineWidth))

    End Sub

    Private Sub TextInputAll()

        ' Val reads a leading number and gives 0 for text that is not numeric.
        Cvector = Val(TextBox1.Text)
        Carrow = Val(TextBox2.Text)
        LineWidth = Val(TextBox3.Text)

        ' Keeps the pen between 1 and 3 pixels, whatever is typed.
        If LineWidth < 1 Then
            LineWidth = 1
        ElseIf LineWidth > 3 Then
            LineWidth = 3
        End If

    End Sub

    ''' <summary>
    ''' Visits each node of each flagged element once and records its speed, its direction and the
    ''' overall component ranges. The largest speed is returned in vecmax.
    ''' </summary>
    Private Sub VectorCalc(ByVal k1 As Integer, ByVal k2 As Integer,
                          ByRef vecmax As Single, ByRef vxmax As Single,
                          ByRef vxmin As Single, ByRef vymax As Single,
                          ByRef vymin As Single)

        Dim i1, itg, k, imx As Integer
        Dim HalfPai, ux, uy, vel As Single

        HalfPai = 1.570796
        vecmax = 0.0#
        imx = 0

        '要素の平均速度を計算

        For i1 = 1 To Npoint
            ' Clearing Vector also resets the "already computed" mark tested below.
            Vector(i1) = 0 : Angle(i1) = 0
        Next

        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For i1 = 1 To 4
                    '要素データを得る。
                    itg = NNelem(k, i1)
                    ' Nodes shared by several elements are computed only once. A node with zero
                    ' speed stays 0 and is simply recomputed when seen again.
                    If Vector(itg) = 0 Then
                        ux = Tfp(2 * itg - 1)
                        uy = Tfp(2 * itg)

                        ' The first node seeds both ends of each range, so one value can't be both
                        ' above the max and below the min, and the ElseIf tests are enough.
                        If imx = 0 Then
                            imx = 1
                            vxmax = ux : vxmin = ux
                            vymax = uy : vymin = uy
                        Else
                            If ux > vxmax Then
                                vxmax = ux
                            ElseIf ux < vxmin Then
                                vxmin = ux
                            End If
                            If uy > vymax Then
                                vymax = uy
                            ElseIf uy < vymin Then
                                vymin = uy
                            End If
                        End If

                        vel = Sqrt(ux * ux + uy * uy)
                        Vector(itg) = vel
                        ' Atan gives only a right-half-plane angle. For ux < 0, Pai is added; for
                        ' ux = 0, the direction is ±HalfPai by the sign of uy.
                        If ux <> 0 Then
                            If ux > 0 Then
                                Angle(itg) = Atan(uy / ux)
                            Else
                                Angle(itg) = Pai + Atan(uy / ux)
                            End If
                        Else
                            If uy >= 0 Then
                                Angle(itg) = HalfPai
                            Else
                                Angle(itg) = -HalfPai
                            End If
                        End If

                        If vel > vecmax Then vecmax = vel

                    End If
                Next

            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws one arrow per node with nonzero speed. The shaft starts at the node and runs along
    ''' Angle for Clen × speed data units, and two barbs come back from the tip. Shared nodes are
    ''' drawn once for each element that contains them.
    ''' </summary>
    Private Sub VectorDraw(ByRef gr As Graphics, ByVal k1 As Integer,
                          ByVal k2 As Integer, ByVal slen As Single, ByVal vecmax As Single,
                          ByRef xdb() As Single, ByRef ydb() As Single)

        Dim i1, itg, k, j1 As Integer
        Dim BarbAngle, ux, uy, vel, ang1, ang2, a1, dx, dy, ddy, Clen As Single
        Dim pen1 As New Pen(Drawing.Color.Blue)

        BarbAngle = 2.618
        ' The fastest node gets a shaft of Cvector × slen data units. With vecmax 2, slen 0.5 and
        ' Cvector 1, Clen is 0.25, so a node of speed 1 gets a shaft of 0.25.
        Clen = Cvector * slen / vecmax
        pen1.Width = LineWidth

        '節点に速度をベクトル表示

        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For i1 = 1 To 4
                    '要素データを得る。
                    itg = NNelem(k, i1)
                    If Vector(itg) > 0 Then
                        dx = xdb(itg) : dy = ydb(itg)
                        ' The tip is built in data coordinates (dx, dy), and mapped copies go to
                        ' a1/ddy and ux/uy. The unmapped tip is still needed for the barbs.
                        a1 = dx : ddy = dy
                        XYCalc2(a1, ddy)

                        vel = Clen * Vector(itg)
                        ang1 = Angle(itg)

                        '矢印線の表示
                        dx = dx + vel * Cos(ang1) : dy = dy + vel * Sin(ang1)
                        ux = dx : uy = dy
                        XYCalc2(ux, uy)
                        gr.DrawLine(pen1, a1, ddy, ux, uy)

                        ' Barbs are 0.3 × Carrow of the shaft; a 0.25 shaft gives 0.075.
                        vel = vel * 0.3 * Carrow
                        For j1 = 1 To 2
                            '片方の矢印
                            If j1 = 1 Then
                                ' Adding or subtracting 2.618 rad from the direction makes the two
                                ' barbs point back from the tip, one on each side.
                                ang2 = ang1 + BarbAngle
                            Else
                                ang2 = ang1 - BarbAngle
                            End If
                            a1 = dx + vel * Cos(ang2) : ddy = dy + vel * Sin(ang2)
                            XYCalc2(a1, ddy)
                            gr.DrawLine(pen1, ux, uy, a1, ddy)
                        Next

                    End If
                Next

            End If
        Next

        pen1.Dispose()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        '作画ピクチャをコピー印刷する

        PrintDocument1.Print()
        Application.DoEvents()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' 〔中止〕

        Me.Close()

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        '〔全要素描画〕

        KE1 = 1
        KE2 = Nelem
        Dim k As Integer
        For k = 1 To Nelem : KdrawElem(k) = 1 : Next
        InitFlag = 0
        InitDrawExe()

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        '〔再描画〕

        InitDrawExe()

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        '【標準条件に設定】

        Cvector = 1.0#
        Carrow = 1.0#
        TextDispAll()

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        ' 〔初期画面・全画面切換〕

        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        ' OptFileOut is called after Kscreen flips, so it sees the new mode.
        OptFileOut()

        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            ' The picture box fills the client area less 176 pixels of width and 112 of height.
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 112)
        Else
            SetDesktopBounds(0, 0, 792, 603)
            PictureBox1.Size = New Size(600, 450)
        End If

        ' The area bounds and bitmap are rebuilt for the new box size before drawing. InitFlag
        ' isn't cleared, so only DrawScaleS refits the old range.
        DrawAreaSet()
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        InitDrawExe()

    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        Dim NPmouse As Integer
        Dim alfa, beta, DxMouse, DyMouse As Single

        Select Case e.Button
            Case MouseButtons.Left
                ' Presses on or outside the edge pixels are ignored, and no drag starts.
                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xms = Xmb
                        Yms = Ymb
                        Xmouse(1) = Xmb
                        Ymouse(1) = Ymb
                        ' Both corners start at the press point, so a click without a drag selects
                        ' nothing.
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                        KmouseDrag = 1
                    End If
                End If

            Case MouseButtons.Middle
                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xm0 = e.X
                        Ym0 = e.Y
                        ' A release without a move then adds nothing to the pan.
                        Xm1 = Xm0
                        Ym1 = Ym0
                    End If
                End If

            Case MouseButtons.Right
                ' Undoes pan and zoom to get PicImage pixels. With DrawRatio 2, Xmove -100 and e.X
                ' 300, DxMouse is 200.
                DxMouse = (e.X - Xmove) / DrawRatio
                DyMouse = (e.Y - Ymove) / DrawRatio
                MouseCalc(DxMouse, alfa, DyMouse, beta)

                If KindSpace = 1 Then
                    MousePointSearch(KE1, KE2, NPmouse, alfa, beta, X, Y)

                Else
                    MousePointSearch(KE1, KE2, NPmouse, alfa, beta, XT, YT)
                End If

                ' ReDrawExe then draws the label for this node through MousePointDisp.
                KmousePoint = NPmouse

                ReDrawExe()

        End Select

    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter

        ' Focus on the picture box lets it receive MouseWheel events.
        PictureBox1.Select()

    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove

        Dim k0 As Integer

        If e.Button = MouseButtons.Left Then
            If e.X <> Xmb Or e.Y <> Ymb Then         '移動したら
                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        ' The old frame is drawn again to erase it before the new one is drawn.
                        If KmouseDrag > 1 Then
                            '2 回目以降の時はﾌｫｰｶｽ矩形を元に戻して消去する。
                            DrawFocusRect2()
                            KmouseDrag = 1
                        End If

                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                        ' The corners are sorted from the press point each time, so it is never lost.
                        Xmouse(1) = Xms
                        Ymouse(1) = Yms

                        If Xmouse(1) > Xmouse(2) Then
                            k0 = Xmouse(1)
                            Xmouse(1) = Xmouse(2)
                            Xmouse(2) = k0
                        End If

                        If Ymouse(1) > Ymouse(2) Then
                            k0 = Ymouse(1)
                            Ymouse(1) = Ymouse(2)
                            Ymouse(2) = k0
                        End If

                        XYfocus.X = Xmouse(1)
                        XYfocus.Y = Ymouse(1)
                        XYfocus.Width = Xmouse(2) - Xmouse(1)
                        XYfocus.Height = Ymouse(2) - Ymouse(1)

                        DrawFocusRect2()
                        KmouseDrag = 2
                    End If
                End If
            End If

        ElseIf e.Button = MouseButtons.Middle Then

            Dim mousealert As Integer = 5

            ' The pan preview repaints only after the pointer has moved more than 5 pixels from
            ' both the press point and the last accepted point. This limits repaints.
            If System.Math.Abs(e.X - Xm0) > mousealert Or System.Math.Abs(e.Y - Ym0) > mousealert Then
                If System.Math.Abs(e.X - Xm1) > mousealert Or System.Math.Abs(e.Y - Ym1) > mousealert Then
                    If e.X > 0 And e.Y > 0 Then
                        If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                            Xm1 = e.X
                            Ym1 = e.Y

                            '---- 現在の再描画 ------

                            Dim wg, hg As Integer
                            Dim xg1, yg1 As Single
                            ' Only a preview. Xmove and Ymove are unchanged until MouseUp commits
                            ' the offset.
                            xg1 = Xmove + Xm1 - Xm0
                            yg1 = Ymove + Ym1 - Ym0

                            Dim gr0 As Graphics
                            gr0 = PictureBox1.CreateGraphics

                            wg = DrawRatio * PicImage.Width
                            hg = DrawRatio * PicImage.Height
                            gr0.Clear(Color.White)

                            gr0.DrawImage(PicImage, xg1, yg1, wg, hg)
                            gr0.Dispose()

                        End If
                    End If
                End If
            End If

        End If

    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp

        If e.Button = MouseButtons.Left Then
            Dim gr As Graphics
            Dim k, k01 As Integer
            Dim xh1, yh1, xh2, yh2 As Single
            Dim NmagBuf() As Integer
            gr = PictureBox1.CreateGraphics

            k01 = 0

            ' Called with the control's graphics before the zoom prompt.
            DrawFocusRect(gr)

            xh1 = Xmouse(1) : yh1 = Ymouse(1)
            xh2 = Xmouse(2) : yh2 = Ymouse(2)

            If MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大") = MsgBoxResult.Yes Then

                ' Maps the frame corners back to PicImage pixels, the same way as the right-click
                ' pick.
                Xmouse(1) = (xh1 - Xmove) / DrawRatio : Xmouse(2) = (xh2 - Xmove) / DrawRatio
                Ymouse(1) = (yh1 - Ymove) / DrawRatio : Ymouse(2) = (yh2 - Ymove) / DrawRatio
                MouseCalc2()

                Dim k1, k2 As Integer
                k1 = KE1 : k2 = KE2
                ' Saves the flags for the current range, so a search that finds nothing can
                ' restore the earlier selection.
                ReDim NmagBuf(Nelem)
                For k = k1 To k2
                    NmagBuf(k) = KdrawElem(k)
                Next

                If KindSpace = 1 Then
                    ElemSearch2(KE1, KE2, X, Y)
                Else
                    ElemSearch2(KE1, KE2, XT, YT)
                End If

                ' A KE1 below 1 after the search counts as no element found.
                If KE1 < 1 Then
                    '要素選択がされていないので、最初の状態に戻す
                    '①要素選択がされていない
                    '②領域選択を誤って近くにクリックした時　区分を間違わないように
                    MsgBox("拡大する要素がありません！", , "操作エラー")
                    KE1 = k1 : KE2 = k2
                    For k = k1 To k2
                        KdrawElem(k) = NmagBuf(k)
                    Next
                Else
                    k01 = 1
                End If
            End If

            ' Without a zoom, the current view is repainted with its zoom and pan. A zoom gets a
            ' fresh bitmap and a full recalculation over the chosen elements.
            If k01 = 0 Then
                ReDrawExe()
            Else
                KmouseDrag = 0

                InitFlag = 0
                PicImage.Dispose()
                PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                InitDrawExe()

            End If

            gr.Dispose()
            KmouseDrag = 0

        ElseIf e.Button = MouseButtons.Middle Then
            '画像の移動
            Xmove = Xmove + Xm1 - Xm0 : Ymove = Ymove + Ym1 - Ym0

        End If

    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel

        Dim wg, hg As Integer
        Dim xw0, yw0 As Integer
        Dim DRnew As Single

        If e.Delta <> 0 Then
            ' The cursor's position in image pixels at the old zoom.
            xw0 = e.X - Xmove : yw0 = e.Y - Ymove

            Dim gr0 As Graphics
            gr0 = PictureBox1.CreateGraphics

            If e.Delta > 0 Then
                DRnew = 1.1
            Else
                DRnew = 0.9
            End If
            DrawRatio = DRnew * DrawRatio
            ' Keeps the image point under the cursor fixed. With Xmove 0 and e.X 100, zooming in
            ' gives Xmove = 100 - 110 = -10, and that point lands at -10 + 110 = 100. Each notch
            ' is one step of 1.1 or 0.9, whatever the Delta size; one step each way leaves
            ' DrawRatio at 0.99.
            Xmove = e.X - DRnew * xw0 : Ymove = e.Y - DRnew * yw0
            wg = DrawRatio * PicImage.Width
            hg = DrawRatio * PicImage.Height
            gr0.Clear(Color.White)
            gr0.DrawImage(PicImage, Xmove, Ymove, wg, hg)
            gr0.Dispose()

        End If

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        'ｺﾋﾟｰ印刷　コピー印刷　ペイント領域

        Dim gr As Graphics
        gr = e.Graphics

        Dim Font1 As New Font("ＭＳ ゴシック", 12)
        Dim Font2 As New Font("ＭＳ ゴシック", 10)
        Dim Brush1 As Brush = New SolidBrush(Color.Black)

        gr.DrawString(Title, Font1, Brush1, 20, 20)
        gr.DrawString(LabBuf, Font2, Brush1, 20, 40)

        ' The scale-1 bitmap is printed stretched to 600x450 at any window size, so zoom and pan
        ' are not reflected.
        gr.DrawImage(PictureBox1.Image, 20, 60, 600, 450)
        Font1.Dispose() : Font2.Dispose() : Brush1.Dispose()

    End Sub

    Private Sub JWingPos6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        'キーｲﾍﾞﾝﾄ

        If e.KeyChar = Chr(Keys.Escape) And KmousePoint > 0 Then
            '[Esc]キーが押されたか、を判別する
            KmousePoint = 0
            ReDrawExe()
        End If

    End Sub

    Private Sub JWingPos6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The arrays are 1-based, so their upper bounds are 2, 2 × Npoint and Npoint.
        Xmouse = New Single(2) {}
        Ymouse = New Single(2) {}
        Tfp = New Single(2 * Npoint) {}
        ReDim Angle(Npoint), Vector(Npoint)

        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 112)
        Else
            SetDesktopBounds(0, 0, 792, 603)
            PictureBox1.Size = New Size(600, 450)
        End If
        Button2.Text = "中止"

        LabBuf2 = ""
        ' Tfp must be filled before the first draw, because VectorCalc reads it.
        CfileInput2(Fy)

        Label1.Text = Title
        Cvector = 1.0#
        Carrow = 1.0#
        LineWidth = 2 : TextDispAll()
        ' InitFlag 0 makes the first draw compute the axes and speeds. KmousePoint 0 means no node
        ' label.
        KmouseDrag = 0 : InitFlag = 0 : KmousePoint = 0

        ' Sets the area bounds from the final box size before the bitmap is made and drawn.
        DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    Private Sub JWingPos6_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Ignores resizes before the first draw and moves that keep the size. InitFlag is cleared
        ' for this draw so the axes are rescaled to the new size.
        If InitFlag > 0 And PictureBox1.Size <> New Size(ClientSize.Width - 176, ClientSize.Height - 112) Then

            ' Keeps the window from shrinking below 792x603.
            If Me.Width < 792 Then Me.Width = 792
            If Me.Height < 603 Then Me.Height = 603

            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 112)

            Dim gr As Graphics
            InitFlag = 0
            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage

            gr = Graphics.FromImage(PictureBox1.Image)
            ' The area bounds must match the new box before DrawExecute uses them.
            DrawAreaSet()
            gr.Clear(Color.White)

            DrawExecute(gr) '標準を描く
            ' As in InitDrawExe, zoom and pan are reset after a full redraw.
            DrawRatio = 1.0#
            Xmove = 0
            Ymove = 0
            gr.Dispose()

            InitFlag = 1
        End If
    End Sub

End Class
