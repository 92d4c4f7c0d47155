' Draws a contour map of the nodal values in JWingCom.Tfp over the visible quadrilateral elements,
' either as level lines or as colour-filled bands, with a colour legend at the right. DrawExecute
' renders everything into the off-screen bitmap PicImage at scale 1. IsoDraw first fills the level
' table Zstd/Kstd, then splits each element into four triangles around its centroid and hands each
' triangle to ElemDraw. ElemDraw and the polygon helpers share the form fields Xbuf, Ztri, Xside,
' Ksnum and their "b" copies from the level below. The mouse handlers zoom and pan a scaled copy
' of PicImage on screen, narrow the element set to a dragged rectangle, or pick a node.
Option Strict Off

Public Class JWingPos3

    Dim PicImage As Bitmap                 '開始画像の読込み
    ''' <summary>
    ''' LabBuf is the header line built by DrawExecute and reused by the print page; LabBuf2 is
    ''' appended after it on the form label.
    ''' </summary>
    Dim LabBuf, LabBuf2 As String
    ''' <summary>
    ''' InitFlag 0 makes the next DrawExecute recompute axes, value range and header. KmouseDrag is
    ''' 0 when idle, 1 after a left press, and 2 while a rubber-band frame is on screen.
    ''' </summary>
    Dim InitFlag, KmouseDrag As Integer
    ''' <summary>
    ''' Node numbers where RangeCalc found the minimum (Num1) and maximum (Num2) value.
    ''' </summary>
    Dim Num1, Num2 As Integer
    ''' <summary>
    ''' On-screen zoom factor applied to PicImage. The bitmap itself is always drawn at scale 1.
    ''' </summary>
    Dim DrawRatio As Single
    ''' <summary>
    ''' Xm0/Ym0 is the middle-button press point and Xm1/Ym1 the last pan preview position. Xmb/Ymb
    ''' is the last left-drag point, and Xmove/Ymove is the pixel offset of the scaled image.
    ''' </summary>
    Dim Xm0, Ym0, Xm1, Ym1, Xmb, Ymb, Xmove, Ymove As Single
    ''' <summary>
    ''' The left-button press point, which stays one corner of the frame while dragging.
    ''' </summary>
    Dim Xms, Yms As Single
    ''''''''''''''''''''''''負の拡大・縮小はない''''''''''''''''''''''''''''''''''''
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' Knum holds the node numbers of the current triangle, where slot 3 is node 0, the element
    ''' centre. Ksnum holds the edge numbers crossed by the current level, and Ksnumb those of the
    ''' previous level. Kstd is the colour index of each level.
    ''' </summary>
    Dim Knum(3), Ksnum(3), Ksnumb(2), Kstd() As Integer
    ''' <summary>
    ''' Xbuf/Ybuf are the corner pixels and Xtri/Ytri the corner model coordinates.
    ''' </summary>
    Dim Xbuf(3), Xtri(3), Xside(3), Xsideb(2) As Single
    ''' <summary>
    ''' Xside/Yside hold the pixel points where the current level crosses the triangle edges, in the
    ''' order of Ksnum. Xsideb/Ysideb keep the two points of the previous level so that the band
    ''' between them can be filled.
    ''' </summary>
    Dim Ybuf(3), Ytri(3), Yside(3), Ysideb(2) As Single
    ''' <summary>
    ''' Value range over all nodes of the visible elements, shown in the header; Zmax is also the
    ''' value labelled at the maximum marker.
    ''' </summary>
    Dim Zmax, Zmin As Single
    ''' <summary>
    ''' Ztri holds the corner values; Zstd holds the level values and Kstd their colour indices.
    ''' </summary>
    Dim Ztri(3), Zstd() As Single

    ''' <summary>
    ''' Escape clears a picked node marker and redraws; when no node is picked the key is ignored.
    ''' </summary>
    Private Sub JWingPos3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(Keys.Escape) And JWingCom.KmousePoint > 0 Then
            JWingCom.KmousePoint = 0
            ReDrawExe()
        End If
    End Sub

    Private Sub JWingPos3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Entries 1 and 2 are the two corners of the selection rectangle.
        ReDim JWingCom.Xmouse(2), JWingCom.Ymouse(2)
        '''''''''''''''等高線分割の等値線数の中間点値の定義''''''''''''''''''''''''''''
        ReDim Zstd(JWingCom.NDisp), Kstd(JWingCom.NDisp)

        ' Kscreen 0 fills the desktop working area and leaves 176 by 112 pixels of client area for
        ' the buttons and labels. Any other value uses the fixed 912×603 form with a 720×450 plot.
        If JWingCom.Kscreen = 0 Then
            Me.DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)
        Else
            Me.SetDesktopBounds(0, 0, 912, 603)
            PictureBox1.Size = New Size(720, 450)
        End If

        Label1.Text = JWingCom.Title
        If JWingCom.KcomSide = 0 Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        LabBuf2 = ""
        KmouseDrag = 0 : InitFlag = 0
        ' The plot margins must be set before the bitmap is sized and drawn, because DrawExecute
        ' and IsoDraw read Xlower/Xupper/Ylower/Yupper.
        JWingCom.KmousePoint = 0 : DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()

    End Sub
    ''' <summary>
    ''' Ignored until the first draw and when the window was only moved. Keeps the form no smaller
    ''' than the standard 912×603, recomputes ranges and header, and resets zoom and pan.
    ''' </summary>
    Private Sub JWingPos3_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Comparing the box size against the size implied by the client area separates a real
        ' resize from a plain move.
        If InitFlag > 0 And PictureBox1.Size <> New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112) Then
            If Me.Width < 912 Then Me.Width = 912
            If Me.Height < 603 Then Me.Height = 603
            PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)
            ' Clearing InitFlag for the duration of the draw makes DrawExecute recompute axes,
            ' range and header for the new size.
            InitFlag = 0 : PicImage.Dispose() : PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
            DrawAreaSet() : gr.Clear(Color.White) : DrawExecute(gr)
            DrawRatio = 1 : Xmove = 0 : Ymove = 0
            gr.Dispose() : InitFlag = 1
        End If
    End Sub

    ''' <summary>
    ''' Maps a colour index from 0 to 511 onto a navy–blue–green–yellow–red scale in four 128-wide
    ''' segments chosen by Int(kdiv/128). For example, kdiv 153 is segment 1, giving blue 255−2·25 =
    ''' 205, green 93+1.25·25 ≈ 124 and red 0. An index outside 0–511 returns early and leaves
    ''' colorx unchanged.
    ''' </summary>
    Private Sub ColorSet(ByVal kdiv As Integer, ByRef colorx As Color)

        Dim k0, Red, Green, Blue As Integer
        k0 = Int(kdiv / 128)
        Select Case k0
            Case 3
                '黄色(255,255,0)->赤(255,0,0)
                Blue = 0 : Green = 255 - 2 * (kdiv - 384) : Red = 255
            Case 2
                '緑(0,255,0)->黄色(255,255,0)
                Blue = 0 : Green = 255 : Red = 2 * (kdiv - 256)
            Case 1
                '青(0,93,255)->緑(0,255,0)
                Blue = 255 - 2 * (kdiv - 128) : Green = 93 + 1.25 * (kdiv - 128) : Red = 0
            Case 0
                '紺(0,0,127)->青(0,93,255)
                Blue = 127 + kdiv : Green = 0.75 * kdiv : Red = 0
            Case Else
                Exit Sub
        End Select
        colorx = Color.FromArgb(Red, Green, Blue)

    End Sub

    ''' <summary>
    ''' Used when a level crosses all three edges, which happens when it passes exactly through a
    ''' vertex: two of the crossing points then coincide. The first coincident pair is moved into
    ''' slots 1 and 2 and the remaining crossing into slot 3, keeping Ksnum, Xside and Yside in
    ''' step.
    ''' </summary>
    Private Sub CP3Prep()

        Dim k, kc, ks, ksp, Kconform(3) As Integer
        Dim KsnumT(3) As Integer
        Dim XsideT(3), YsideT(3) As Single

        kc = 0
        For k = 1 To 2
            For ks = k + 1 To 3
                If Xside(k) = Xside(ks) And Yside(k) = Yside(ks) Then
                    Kconform(1) = k : Kconform(2) = ks : kc = 1 : Exit For
                End If
            Next ks
            If kc > 0 Then Exit For
        Next k
        For k = 1 To 3
            If k <> Kconform(1) And k <> Kconform(2) Then
                Kconform(3) = k : Exit For
            End If
        Next k
        ' Copies are needed because the reordering reads the old slots while overwriting them.
        For k = 1 To 3
            KsnumT(k) = Ksnum(k)
            XsideT(k) = Xside(k) : YsideT(k) = Yside(k)
        Next k
        For k = 1 To 3
            ksp = Kconform(k) : Ksnum(k) = KsnumT(ksp)
            Xside(k) = XsideT(ksp) : Yside(k) = YsideT(ksp)
        Next k

    End Sub

    ''' <summary>
    ''' Handles the three-crossing case prepared by CP3Prep, in which slots 1 and 2 sit on vertex kc
    ''' and slot 3 lies on the opposite edge. It fills the triangle from kc to slot 3 toward a
    ''' vertex below the level, or draws the line kc–slot 3. It then drops the vertex copy lying on
    ''' the edge toward that lower vertex, leaving two crossings sorted by edge number for the next
    ''' level.
    ''' </summary>
    Private Sub CP3Treat(ByRef gr As Graphics, ByVal idiv As Integer, ByVal colorx As Color, ByVal kind As Integer)

        Dim k, kc, ks1, ks2, ksn, km, ichk As Integer
        Dim pen1 As New Pen(colorx)

        ks1 = Ksnum(1) : ks2 = Ksnum(2)
        ' The two coincident crossings lie on two edges whose shared vertex is the vertex the
        ' level passes through.
        Call CrossNode(ks1, ks2, kc)
        For k = 1 To 3
            If k <> kc Then
                If Ztri(k) < Zstd(idiv) Then
                    ichk = k : Exit For
                End If
            End If
        Next k
        If kind > 0 And JWingCom.Kcolorfill > 0 Then
            JWingCom.Xdraw(1) = Xbuf(kc) : JWingCom.Xdraw(2) = Xside(3) : JWingCom.Xdraw(3) = Xbuf(ichk)
            JWingCom.Ydraw(1) = Ybuf(kc) : JWingCom.Ydraw(2) = Yside(3) : JWingCom.Ydraw(3) = Ybuf(ichk)
            JWingCom.PaintExe(gr, 3, colorx, 0)
        Else
            gr.DrawLine(pen1, Xbuf(kc), Ybuf(kc), Xside(3), Yside(3))
        End If
        ' km is the edge joining kc and the lower vertex; its crossing is the one removed below.
        Call SideNumber(kc, ichk, km)
        If Ksnum(1) = km Then
            ksn = 1
        Else
            ksn = 2
        End If
        Select Case ksn
            Case 1
                For k = 1 To 2
                    Ksnum(k) = Ksnum(k + 1)
                    Xside(k) = Xside(k + 1) : Yside(k) = Yside(k + 1)
                Next k
            Case 2
                Ksnum(2) = Ksnum(3) : Xside(2) = Xside(3) : Yside(2) = Yside(3)
        End Select
        ' Later code pairs slot 1 with slot 1 of the next level, so the slots must stay in
        ' ascending edge order.
        If Ksnum(1) > Ksnum(2) Then Call SideChange(1, 2)
        pen1.Dispose()

    End Sub

    '''''''''''''''''具体的な絵素の計算と描画処理''''''''''''''''''''''''''
    Private Sub CrossNode(ByVal ks1 As Integer, ByVal ks2 As Integer, _
                          ByRef kc As Integer)

        ' Edge k runs from vertex k to vertex k+1, and edge 3 runs from 3 back to 1. kc is the
        ' vertex shared by edges ks1 and ks2, found from the third, unused edge. For example,
        ' edges 1 and 3 leave edge 2, giving vertex 1.
        Dim ks, k As Integer

        For k = 1 To 3
            If k <> ks1 And k <> ks2 Then
                ks = k : Exit For
            End If
        Next k
        Select Case ks
            Case 1
                kc = 3
            Case 2
                kc = 1
            Case 3
                kc = 2
        End Select

    End Sub

    ''' <summary>
    ''' Finds the range of level indices kstart..kend that a triangle with values zmn..zmx can
    ''' touch. kstart is the highest level at or below zmn, and kend is the highest level at or
    ''' below zmx. With levels 0,1,…,10 and values 2.5..4.2 the result is kstart 2 and kend 4. A
    ''' triangle wholly outside the level range returns kstart −1 and kend untouched.
    ''' </summary>
    Private Sub DivSet(ByRef kstart As Integer, ByRef kend As Integer, _
                       ByVal ndiv As Integer, ByVal zmx As Single, ByVal zmn As Single)

        Dim k, kchk As Integer

        '''''''''''''''可視化値の可否チェック''''''''''''''''''''''''''''''''
        If zmx < Zstd(0) Then kstart = -1 : Exit Sub
        If zmn > Zstd(ndiv) Then kstart = -1 : Exit Sub
        '''''''''''''''''下端値の探査''''''''''''''''''''''''''''''''''''''''
        If zmn < Zstd(0) Then
            kstart = 0
        Else
            kchk = 0
            For k = 1 To ndiv
                If zmn < Zstd(k) Then
                    kstart = k - 1 : kchk = 1 : Exit For
                End If
            Next k
            ' zmn is at or above the top level, so the triangle starts in the last band.
            If kchk = 0 Then kstart = ndiv
        End If
        '''''''''''''''上端値の探査'''''''''''''''''''''''''''''''''''''''''''
        If zmx >= Zstd(ndiv) Then
            kend = ndiv
        Else
            For k = ndiv - 1 To 0 Step -1
                If zmx >= Zstd(k) Then
                    kend = k : Exit For
                End If
            Next k
        End If

    End Sub

    Private Sub DrawAreaSet()

        ' Leaves a 170-pixel strip right of the plot for the legend that IsoDraw draws at
        ' Xupper+35.
        JWingCom.Xlower = 30 : JWingCom.Xupper = PictureBox1.Width - 170
        JWingCom.Ylower = 40 : JWingCom.Yupper = PictureBox1.Height - 40

    End Sub

    ''' <summary>
    ''' Draws the whole picture onto gr in the order scale, contours, outline or element edges, wing
    ''' axis, then markers. Later layers therefore cover the contour fill.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)

        Dim str2, dlab As String
        Dim DPIx, DPIy As Single
        Dim dw, dh As Single
        dlab = ""
        DPIx = gr.DpiX : DPIy = gr.DpiY
        dw = JWingCom.Xupper - JWingCom.Xlower : dh = JWingCom.Yupper - JWingCom.Ylower
        ' Axis limits, value range and header are recomputed only after a reset (InitFlag 0). A
        ' plain redraw keeps the current zoomed axes.
        If InitFlag = 0 Then
            ' KindSpace 1 selects the X/Y coordinate set and any other value selects XT/YT, here
            ' and throughout the drawing calls.
            If JWingCom.KindSpace = 1 Then
                Call JWingCom.AxisCheck(JWingCom.KE1, JWingCom.KE2, JWingCom.XaxisMin, JWingCom.XaxisMax, JWingCom.YaxisMin, JWingCom.YaxisMax, JWingCom.X, JWingCom.Y)
            Else
                Call JWingCom.AxisCheck(JWingCom.KE1, JWingCom.KE2, JWingCom.XaxisMin, JWingCom.XaxisMax, JWingCom.YaxisMin, JWingCom.YaxisMax, JWingCom.XT, JWingCom.YT)
            End If
            Call RangeCalc(JWingCom.KE1, JWingCom.KE2)
            ' Kvalue 1 to 4 picks the quantity name; any other value leaves the name empty.
            Select Case JWingCom.Kvalue
                Case 1
                    dlab = "速度ポテンシャル"
                Case 2
                    dlab = "流れ関数"
                Case 3
                    dlab = "全速"
                Case 4
                    dlab = "圧力"
            End Select
            dlab = dlab & "  MIN、MAX、分割数＝" & Str(JWingCom.VdispMin)
            dlab = dlab & "、" & Str(JWingCom.VdispMax) & "、" & Str(JWingCom.NDisp)
            str2 = "        作画範囲の値＝" & Str(Zmin) & "～" & Str(Zmax)
            LabBuf = dlab + str2
            Label1.Text = JWingCom.Title + vbCrLf + LabBuf + Space(7) + LabBuf2
        End If
        '''''''''''''''''スケール等の指示数字等の描画''''''''''''''
        JWingCom.DrawScale(DPIx, DPIy, dw, dh, JWingCom.XaxisMin, JWingCom.XaxisMax, JWingCom.YaxisMin, JWingCom.YaxisMax)
        If JWingCom.KindSpace = 1 Then
            Call IsoDraw(gr, JWingCom.KE1, JWingCom.KE2, JWingCom.NDisp, JWingCom.VdispMin, JWingCom.VdispMax, JWingCom.X, JWingCom.Y)
        Else
            Call IsoDraw(gr, JWingCom.KE1, JWingCom.KE2, JWingCom.NDisp, JWingCom.VdispMin, JWingCom.VdispMax, JWingCom.XT, JWingCom.YT)
        End If
        ' KcomSide 0 draws only the outline; 1 draws every edge of each visible element.
        If JWingCom.KcomSide = 0 Then
            If JWingCom.KindSpace = 1 Then
                Call JWingCom.OutlineDraw(gr, JWingCom.KE1, JWingCom.KE2, JWingCom.X, JWingCom.Y)
            Else
                Call JWingCom.OutlineDraw(gr, JWingCom.KE1, JWingCom.KE2, JWingCom.XT, JWingCom.YT)
            End If
        Else
            If JWingCom.KindSpace = 1 Then
                Call ElemSideDraw(gr, JWingCom.KE1, JWingCom.KE2, JWingCom.X, JWingCom.Y)
            Else
                Call ElemSideDraw(gr, JWingCom.KE1, JWingCom.KE2, JWingCom.XT, JWingCom.YT)
            End If
        End If
        If JWingCom.KindSpace = 1 Then
            Call JWingCom.WingAxisDraw(gr, JWingCom.NNelem, JWingCom.X, JWingCom.Y)
        Else
            Call JWingCom.WingAxisDraw(gr, JWingCom.NNelem, JWingCom.XT, JWingCom.YT)
        End If
        ' Markers are drawn when the maximum-value display is on or a node has been picked.
        If JWingCom.KcontourPoint > 0 Or JWingCom.KmousePoint > 0 Then
            If JWingCom.KindSpace = 1 Then
                Call SpecPointDisp(gr, JWingCom.X, JWingCom.Y)
            Else
                Call SpecPointDisp(gr, JWingCom.XT, JWingCom.YT)
            End If
        End If
        System.Windows.Forms.Application.DoEvents()     'コメント、枠消しに必要

    End Sub

    ''' <summary>
    ''' Draws the selection frame in screen coordinates with DrawReversibleFrame, which inverts the
    ''' pixels. Drawing the same rectangle a second time erases it, which is how MouseMove removes
    ''' the old frame before drawing a new one.
    ''' </summary>
    Private Sub DrawFocusRect2()

        Dim rect1 As Rectangle
        Dim ptUL, ptDR As Point
        ' The corners are ordered first, so the frame gets a non-negative width and height
        ' whichever way the user dragged.
        If JWingCom.Xmouse(1) <= JWingCom.Xmouse(2) Then
            ptUL.X = JWingCom.Xmouse(1) : ptDR.X = JWingCom.Xmouse(2)
        Else
            ptUL.X = JWingCom.Xmouse(2) : ptDR.X = JWingCom.Xmouse(1)
        End If
        If JWingCom.Ymouse(1) <= JWingCom.Ymouse(2) Then
            ptUL.Y = JWingCom.Ymouse(1) : ptDR.Y = JWingCom.Ymouse(2)
        Else
            ptUL.Y = JWingCom.Ymouse(2) : ptDR.Y = JWingCom.Ymouse(1)
        End If

        ptUL = PictureBox1.PointToScreen(ptUL)         'クライアントをスクリーンに
        ptDR = PictureBox1.PointToScreen(ptDR)         'クライアントをスクリーンに
        rect1.X = ptUL.X : rect1.Y = ptUL.Y
        rect1.Width = ptDR.X - ptUL.X : rect1.Height = ptDR.Y - ptUL.Y
        System.Windows.Forms.ControlPaint.DrawReversibleFrame(rect1, _
                 Color.DarkGray, FrameStyle.Dashed)

    End Sub

    ''' <summary>
    ''' Draws one triangle, using the level indices kstart..kend from DivSet and the pixel corners
    ''' in Xbuf/Ybuf. For each level it finds where the level crosses the edges. In fill mode it
    ''' paints the part between this level and the one below with the colour of this level, and
    ''' after the last level the part above with the next band colour.
    ''' </summary>
    Private Sub ElemDraw(ByRef gr As Graphics, ByVal kstart As Integer, ByVal kend As Integer, _
                         ByVal ndiv As Integer, ByVal zmx As Single, ByVal zmn As Single)

        Dim k, k1, k2, kn, k0, k1b, k2b, k2bb, kcc, kst, kc, kc0, kc1, kcc0, kpass, ks1, ks2 As Integer
        Dim Divratio, absZ, ad1, z0, z1 As Single
        Dim colorx As Color

        ' k0 is 1 when part of the triangle lies below the lowest level; that part is then left
        ' unfilled.
        If zmn < Zstd(0) Then
            k0 = 1
        Else
            k0 = 0
        End If
        ' k1b is 1 when part lies above the highest level; that part then gets no final fill.
        If zmx > Zstd(ndiv) Then
            k1b = 1
        Else
            k1b = 0
        End If
        kcc = 1
        ' This checks whether all three corner values are equal; such a flat triangle has no
        ' crossings.
        For k = 1 To 2
            For kn = k + 1 To 3
                If Ztri(k) <> Ztri(kn) Then
                    kcc = 0 : Exit For
                End If
            Next kn
            If kcc = 0 Then Exit For
        Next k
        ' A flat triangle lying on a level takes that level's colour and is drawn even without
        ' fill. Otherwise it takes the colour of the band above kstart and is drawn only in fill
        ' mode.
        If kcc > 0 Then   'between isodasen
            If Ztri(1) = Zstd(kstart) Then
                kc0 = 1
            Else
                kc0 = 0
            End If
            If JWingCom.Kcolorfill = 0 Or kc0 > 0 Then
                kcc0 = kstart
            ElseIf kstart < ndiv Then
                kcc0 = kstart + 1
            Else
                kcc0 = ndiv
            End If
            If JWingCom.Kcolorfill > 0 Or kc0 > 0 Then
                Call ColorSet(Kstd(kcc0), colorx)
                Call TriAngleE(gr, colorx)
            End If
            Exit Sub
        End If
        kpass = 0
        ' Ksnumb/Xsideb, which hold the previous level's crossings, are valid only once kpass is
        ' 1.
        For kst = kstart To kend
            Call ColorSet(Kstd(kst), colorx)
            Dim pen1 As New Pen(colorx)
            k2b = 0
            ' Edges are visited in the order 1→2, 2→3, 3→1, so crossings are recorded in ascending
            ' edge number.
            For k1 = 1 To 3
                If k1 < 3 Then
                    k2 = k1 + 1
                Else
                    k2 = 1
                End If
                If Ztri(k1) <> Ztri(k2) Then
                    '------cross of isodasen------
                    z0 = Zstd(kst) - Ztri(k1) : z1 = Zstd(kst) - Ztri(k2)
                    ' The test is inclusive, so a level equal to a corner value counts as crossing
                    ' both edges that meet there.
                    If z0 * z1 <= 0 Then
                        k2b = k2b + 1 : Ksnum(k2b) = k1
                        ad1 = Math.Abs(Ztri(k1) - Ztri(k2))
                        ' absZ is the fraction of the way from vertex k1 to k2. For example,
                        ' values 2 and 6 with level 3 give 1/4, a point a quarter along the edge.
                        ' It is snapped to exactly 0 or 1 near a vertex, so both edges yield
                        ' identical points for the equality tests that follow.
                        absZ = Math.Abs(z0 / ad1)
                        If absZ < 0.0001 Then
                            absZ = 0
                        ElseIf Math.Abs(absZ - 1) < 0.0001 Then
                            absZ = 1
                        End If
                        Divratio = 1 - absZ
                        Xside(k2b) = Divratio * Xbuf(k1) + absZ * Xbuf(k2)
                        Yside(k2b) = Divratio * Ybuf(k1) + absZ * Ybuf(k2)
                    End If
                End If
            Next k1
            If k2b > 0 Then
                Select Case k2b
                    Case 2
                        ' Two identical points mean the level only touches a corner.
                        If Xside(1) = Xside(2) And Yside(1) = Yside(2) Then
                            k2b = 1
                        End If
                    Case 3
                        Call CP3Prep()
                End Select
                ' The first level to cross this triangle fills only the region below it, because
                ' no earlier segment bounds the band.
                If kpass = 0 Then
                    Select Case k2b
                        Case 1               'corner point
                            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(1), Yside(1))
                            If JWingCom.Kcolorfill > 0 Then
                                Call ZvalueCheck(kc0)
                                If kc0 > 0 Then
                                    Call TriAngleE(gr, colorx)
                                End If
                            End If
                        Case 2               'Quadrangle to triangle
                            ' When the triangle also extends below the lowest level, only the line
                            ' is drawn.
                            If k0 > 0 Then
                                gr.DrawLine(pen1, Xside(1), Yside(1), Xside(2), Yside(2))
                            Else
                                ks1 = Ksnum(1)
                                ks2 = Ksnum(2)
                                Call CrossNode(ks1, ks2, kc)
                                ' If the vertex cut off by the segment is above the level, the
                                ' region below is the quadrilateral on the other two vertices;
                                ' otherwise it is the small triangle at that vertex.
                                If Ztri(kc) > Zstd(kst) Then
                                    Call QuadRangle2(gr, ks1, ks2, kc, colorx)
                                Else
                                    Call TriAngle(gr, kc, colorx)
                                End If
                            End If
                        Case 3
                            If k0 > 0 Then kn = 0 Else kn = 1
                            Call CP3Treat(gr, kst, colorx, kn)
                            k2b = 2
                    End Select
                Else
                    ' k2bb is the crossing count of the previous level. Each pairing of previous
                    ' and current shape selects the polygon that encloses the band between them.
                    Select Case k2bb
                        Case 1
                            Select Case k2b
                                Case 1
                                    gr.DrawLine(pen1, Xside(1), Yside(1), Xside(1), Yside(1))
                                    If JWingCom.Kcolorfill > 0 Then
                                        Call TriAngleE(gr, colorx)
                                    End If
                                Case 2
                                    For k = 1 To 3
                                        ' This finds which vertex the previous level touched at
                                        ' its corner point.
                                        If Xsideb(1) = Xbuf(k) And Ysideb(1) = Ybuf(k) Then
                                            kc1 = k : Exit For
                                        End If
                                    Next k
                                    ks1 = Ksnum(1)            '二角再使用
                                    ks2 = Ksnum(2)            '二角再使用
                                    Call CrossNode(ks1, ks2, kc)
                                    If kc1 = kc Then
                                        Call TriAngle(gr, kc, colorx)
                                    Else
                                        Call QuadRangle2(gr, ks1, ks2, kc, colorx)
                                    End If
                                Case 3
                                    Call CP3Treat(gr, kst, colorx, JWingCom.Kcolorfill)
                                    k2b = 2
                            End Select
                        Case 2
                            Select Case k2b
                                Case 1
                                    For k = 1 To 3
                                        If Xside(1) = Xbuf(k) And Yside(1) = Ybuf(k) Then
                                            kc = k : Exit For
                                        End If
                                    Next k
                                    ks1 = Ksnumb(1)
                                    ks2 = Ksnumb(2)
                                    Call CrossNode(ks1, ks2, kc1)
                                    If kc = kc1 Then
                                        Call TriAngle2(gr, kc, colorx)
                                    Else
                                        Call QuadRangle3(gr, ks1, ks2, kc1, colorx)
                                    End If
                                Case 2
                                    ' The same pair of edges gives a four-sided strip; different
                                    ' pairs enclose one vertex and make a pentagon.
                                    If Ksnum(1) = Ksnumb(1) And Ksnum(2) = Ksnumb(2) Then
                                        Call QuadRangle(gr, colorx)
                                    Else
                                        Call Pentagon(gr, colorx)
                                    End If
                                Case 3
                                    Call QuadRangle4(gr, colorx)
                                    k2b = 2
                            End Select
                    End Select
                End If
                ' On the last level in fill mode, the region above it is painted in the next band
                ' colour, capped at the top level, unless the triangle rises above the top level.
                If kst = kend And JWingCom.Kcolorfill > 0 Then
                    If k2b > 0 And k1b = 0 Then 'last treatmentf
                        If kst < ndiv Then
                            kcc = kst + 1
                        Else
                            kcc = ndiv
                        End If
                        Call ColorSet(Kstd(kcc), colorx)
                        Call LastTreat(gr, k2b, kst, colorx)
                    End If
                Else
                    ' The current crossings are saved as the lower boundary of the next level's
                    ' band.
                    kpass = 1
                    For k2 = 1 To k2b
                        Ksnumb(k2) = Ksnum(k2)
                        Xsideb(k2) = Xside(k2)
                        Ysideb(k2) = Yside(k2)
                    Next k2
                    k2bb = k2b
                End If
            ElseIf kstart = kend And JWingCom.Kcolorfill > 0 Then
                '''''''''between isodasen and color-fill''''''''''''''
                If kstart < ndiv Then
                    kcc = kstart + 1
                Else
                    kcc = ndiv
                End If
                Call ColorSet(Kstd(kcc), colorx)
                JWingCom.Xdraw(1) = Xbuf(1) : JWingCom.Xdraw(2) = Xbuf(2) : JWingCom.Xdraw(3) = Xbuf(3)
                JWingCom.Ydraw(1) = Ybuf(1) : JWingCom.Ydraw(2) = Ybuf(2) : JWingCom.Ydraw(3) = Ybuf(3)
                JWingCom.PaintExe(gr, 3, colorx, 0)
            End If
            pen1.Dispose()
        Next kst

    End Sub

    ''' <summary>
    ''' Draws each visible element as a closed quadrilateral. Starting from node 4 makes the first
    ''' segment 4→1, so four segments close the shape.
    ''' </summary>
    Private Sub ElemSideDraw(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer, _
                             ByRef xdb() As Single, ByRef ydb() As Single)

        Dim k, ks, ks2 As Integer
        Dim x0, x1, y0, y1 As Single

        For k = k1 To k2
            If JWingCom.KdrawElem(k) > 0 Then
                ks = JWingCom.NNelem(k, 4)
                x1 = xdb(ks) : y1 = ydb(ks)
                Call JWingCom.XYCalc2(x1, y1)
                For ks = 1 To 4
                    ks2 = JWingCom.NNelem(k, ks)
                    x0 = xdb(ks2) : y0 = ydb(ks2)
                    Call JWingCom.XYCalc2(x0, y0)
                    gr.DrawLine(Pens.Black, x1, y1, x0, y0)
                    x1 = x0 : y1 = y0
                Next ks
            End If
        Next k

    End Sub

    ''' <summary>
    ''' Renders at scale 1, then resets zoom and pan and sets InitFlag so later redraws keep the
    ''' computed ranges.
    ''' </summary>
    Private Sub InitDrawExe()

        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White) : DrawExecute(gr) : DrawRatio = 1
        InitFlag = 1 : Xmove = 0 : Ymove = 0 : gr.Dispose()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Builds the level table and legend, then contours every visible element. Each element is cut
    ''' into four triangles, each made of two adjacent nodes plus the centroid stored as node 0, so
    ''' that quadrilaterals can be contoured with linear triangles.
    ''' </summary>
    Private Sub IsoDraw(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer, _
                        ByVal ndiv As Integer, ByVal z1 As Single, ByVal z2 As Single, _
                        ByRef xdb() As Single, ByRef ydb() As Single)

        Dim kk, kn, kstart, kend, ksc, kc As Integer
        Dim dz, ztemp, xbar, ybar, zbar, ydum, dypix, x0, ypixstart, quarter, zmx, zmn As Single
        Dim xlab, xleg2, ypix, xleg1, ylab, ypixb As Single
        Dim LabelStr As String
        Dim colorx As Color
        Dim axfont As New Font("ＭＳ ゴシック", 9)

        dz = z2 - z1 : xleg1 = JWingCom.Xupper + 35
        xleg2 = xleg1 + 40 : xlab = xleg2 + 5 : ybar = JWingCom.Ylower
        ' Legend steps are 20 pixels tall, or 1 pixel when there are more than 20 divisions. For
        ' example, 10 divisions give a bar 200 pixels high that starts at Ylower.
        dypix = 20 : If ndiv > 20 Then dypix = 1
        ylab = 4 : ypix = ybar + dypix * ndiv
        For kk = 0 To ndiv
            If kk < ndiv Then
                ' The top level is set to z2 directly so that rounding cannot leave it short of
                ' the maximum.
                ztemp = z1 + dz * kk / ndiv
            Else
                ztemp = z2
            End If
            ' Colour indices are spread evenly over 0–511. For example, 10 divisions put level 3
            ' at 511·3/10 = 153.3, stored as 153.
            Zstd(kk) = ztemp : Kstd(kk) = 511 * kk / ndiv
            Call ColorSet(Kstd(kk), colorx)
            Dim pen1 As New Pen(colorx)
            ' Level 0 is only a line; every higher level paints the block between itself and the
            ' previous level, whose y is kept in ypixb.
            If kk = 0 Then
                gr.DrawLine(pen1, xleg1, ypix, xleg2, ypix)
            Else
                ypix = ypix - dypix
                'カラーの四角形を描画
                If JWingCom.Kcolorfill > 0 Then
                    JWingCom.Xdraw(1) = xleg1 : JWingCom.Xdraw(2) = xleg2
                    JWingCom.Xdraw(3) = xleg2 : JWingCom.Xdraw(4) = xleg1
                    JWingCom.Ydraw(1) = ypix : JWingCom.Ydraw(2) = ypix
                    JWingCom.Ydraw(3) = ypixb : JWingCom.Ydraw(4) = ypixb
                    JWingCom.PaintExe(gr, 4, colorx, 0)
                Else
                    gr.DrawLine(pen1, xleg1, ypix, xleg2, ypix)
                End If
            End If
            '''''''''''等値線の数値表示'''''''''''''''''''''''''
            If ndiv < 21 Or kk = 0 Or kk = 64 Or kk = 128 Or kk = 192 Or kk = 256 Then
                LabelStr = Str(ztemp) : ypixstart = ypix - ylab
                gr.DrawString(LabelStr, axfont, Brushes.Black, xlab, ypixstart)
            End If
            ypixb = ypix
            pen1.Dispose()
        Next kk

        For kn = k1 To k2            '要素開始
            If JWingCom.KdrawElem(kn) > 0 Then
                xbar = 0 : ybar = 0 : zbar = 0
                For kk = 1 To 4                     '要素節点の取り込み
                    quarter = 1 / 4 : ksc = JWingCom.NNelem(kn, kk)
                    xbar = xbar + quarter * xdb(ksc) : ybar = ybar + quarter * ydb(ksc)
                    ' The centre value is the plain average of the four nodes.
                    zbar = zbar + quarter * JWingCom.Tfp(ksc)
                    If kk = 1 Then
                        zmx = JWingCom.Tfp(ksc) : zmn = zmx
                    ElseIf JWingCom.Tfp(ksc) < zmn Then
                        zmn = JWingCom.Tfp(ksc)
                    ElseIf JWingCom.Tfp(ksc) > zmx Then
                        zmx = JWingCom.Tfp(ksc)
                    End If
                Next kk
                ' Writing index 0 of the coordinate and value arrays makes the centroid
                ' addressable as a node number for TriAngleSet.
                xdb(0) = xbar : ydb(0) = ybar
                ' The clamp keeps the centre value within the node range.
                If zbar < zmn Then
                    zbar = zmn
                ElseIf zbar > zmx Then
                    zbar = zmx
                End If                                      '要素中心値の探査
                JWingCom.Tfp(0) = zbar
                For kk = 1 To 4             '各要素の四分割要素の値
                    Select Case kk
                        Case 1
                            Knum(1) = JWingCom.NNelem(kn, 1) : Knum(2) = JWingCom.NNelem(kn, 2)
                            Knum(3) = 0
                        Case 2
                            Knum(1) = JWingCom.NNelem(kn, 2) : Knum(2) = JWingCom.NNelem(kn, 3)
                            Knum(3) = 0
                        Case 3
                            Knum(1) = JWingCom.NNelem(kn, 3) : Knum(2) = JWingCom.NNelem(kn, 4)
                            Knum(3) = 0
                        Case 4
                            Knum(1) = JWingCom.NNelem(kn, 4) : Knum(2) = JWingCom.NNelem(kn, 1)
                            Knum(3) = 0
                    End Select
                    Call TriAngleSet(xdb, ydb)            '三角形の各節点座標とその値
                    Call LimitValue(zmx, zmn)             '三角形の節点中の値の最大最小
                    Call DivSet(kstart, kend, ndiv, zmx, zmn)  '当該三角形の等値線数
                    If kstart >= 0 Then
                        ' Model corners are converted to plot pixels only for triangles that have
                        ' a level to draw.
                        For kc = 1 To 3 : x0 = Xtri(kc) : ydum = Ytri(kc)
                            Call JWingCom.XYCalc2(x0, ydum) : Xbuf(kc) = x0 : Ybuf(kc) = ydum
                        Next kc
                        Call ElemDraw(gr, kstart, kend, ndiv, zmx, zmn) '作画処理へ
                    End If
                Next kk          '四分割要素の処理
            End If
        Next kn          '要素終了
        axfont.Dispose()

    End Sub

    ''' <summary>
    ''' Fills the part of the triangle above level idiv after the last level. ic is the number of
    ''' crossing points: a single corner point gives a triangle through the vertices above. A
    ''' segment with one vertex above gives a triangle, and a segment with two vertices above gives
    ''' a quadrilateral.
    ''' </summary>
    Private Sub LastTreat(ByRef gr As Graphics, ByVal ic As Integer, ByVal idiv As Integer, ByVal colorx As Color)

        Dim k, kc, ich, ichmax, ichmin, kch, kn As Integer

        ich = 0
        For k = 1 To 3
            If Ztri(k) > Zstd(idiv) Then
                ich = ich + 1
                ' ichmax is simply the first vertex above the level and ichmin the second; the
                ' names do not reflect values.
                If ich = 1 Then ichmax = k Else ichmin = k
            End If
        Next k
        If ic = 1 Then
            If ich > 0 Then
                JWingCom.Xdraw(1) = Xside(1) : JWingCom.Xdraw(2) = Xbuf(ichmax) : JWingCom.Xdraw(3) = Xbuf(ichmin)
                JWingCom.Ydraw(1) = Yside(1) : JWingCom.Ydraw(2) = Ybuf(ichmax) : JWingCom.Ydraw(3) = Ybuf(ichmin)
                JWingCom.PaintExe(gr, 3, colorx, 0)
            End If
        ElseIf ich = 1 Then
            JWingCom.Xdraw(1) = Xside(1) : JWingCom.Xdraw(2) = Xside(2) : JWingCom.Xdraw(3) = Xbuf(ichmax)
            JWingCom.Ydraw(1) = Yside(1) : JWingCom.Ydraw(2) = Yside(2) : JWingCom.Ydraw(3) = Ybuf(ichmax)
            JWingCom.PaintExe(gr, 3, colorx, 0)
        ElseIf ich = 2 Then
            kc = Ksnum(1)
            ' The quadrilateral runs Xside(1), Xside(2), then the vertices. The last vertex must
            ' lie on the edge of Xside(1), so the two are swapped when the first vertex above is
            ' not an endpoint of that edge.
            Call NodeCheck(kc, ichmax, kn)
            If kn = 0 Then
                kch = ichmax : ichmax = ichmin : ichmin = kch
            End If
            JWingCom.Xdraw(1) = Xside(1) : JWingCom.Xdraw(2) = Xside(2) : JWingCom.Xdraw(3) = Xbuf(ichmin) : JWingCom.Xdraw(4) = Xbuf(ichmax)
            JWingCom.Ydraw(1) = Yside(1) : JWingCom.Ydraw(2) = Yside(2) : JWingCom.Ydraw(3) = Ybuf(ichmin) : JWingCom.Ydraw(4) = Ybuf(ichmax)
            JWingCom.PaintExe(gr, 4, colorx, 0)
        End If

    End Sub

    ''' <summary>
    ''' Minimum and maximum of the three corner values.
    ''' </summary>
    Private Sub LimitValue(ByRef zmx As Single, ByRef zmn As Single)

        Dim k As Integer

        For k = 1 To 3
            If k = 1 Then
                zmn = Ztri(1) : zmx = Ztri(1)
            ElseIf Ztri(k) < zmn Then
                zmn = Ztri(k)
            ElseIf Ztri(k) > zmx Then
                zmx = Ztri(k)
            End If
        Next k

    End Sub

    ''' <summary>
    ''' kh is 1 when vertex kb is an endpoint of edge ksb under the edge numbering of CrossNode.
    ''' </summary>
    Private Sub NodeCheck(ByVal ksb As Integer, ByVal kb As Integer, _
                          ByRef kh As Integer)

        kh = 0
        Select Case ksb
            Case 1
                If kb = 1 Or kb = 2 Then kh = 1
            Case 2
                If kb = 2 Or kb = 3 Then kh = 1
            Case 3
                If kb = 3 Or kb = 1 Then kh = 1
        End Select

    End Sub

    ''' <summary>
    ''' kx is the endpoint of edge ksb that is not kc. For example, edge 3 with kc 1 gives 3.
    ''' </summary>
    Private Sub OtherNode(ByVal ksb As Integer, ByVal kc As Integer, ByRef kx As Integer)

        Select Case ksb
            Case 1
                If kc = 1 Then kx = 2 Else kx = 1
            Case 2
                If kc = 2 Then kx = 3 Else kx = 2
            Case 3
                If kc = 3 Then kx = 1 Else kx = 3
        End Select

    End Sub

    ''' <summary>
    ''' Fills the band between two segments that share one edge but differ on the other. That band
    ''' encloses one vertex, giving five points: two current crossings, that vertex, and two
    ''' previous crossings. Without fill only the current segment is drawn.
    ''' </summary>
    Private Sub Pentagon(ByRef gr As Graphics, ByVal colorx As Color)

        Dim k1n, k2n, k1, k2, k11, k12 As Integer
        Dim kc, kx1 As Integer

        ' k1n and k11 are the positions of the shared edge in the current and previous lists, and
        ' k2n and k12 the positions of the other edges.
        For k1 = 1 To 2
            For k2 = 1 To 2
                If Ksnum(k1) = Ksnumb(k2) Then
                    k1n = k1
                    If k1n = 1 Then k2n = 2 Else k2n = 1
                    k11 = k2
                    If k11 = 1 Then k12 = 2 Else k12 = 1
                End If
            Next k2
        Next k1
        Call CrossNode(Ksnum(k1n), Ksnum(k2n), kc)
        ' kx1 is the far end of the current segment's non-shared edge, which is the vertex
        ' enclosed in the band.
        Call OtherNode(Ksnum(k2n), kc, kx1)
        If JWingCom.Kcolorfill > 0 Then
            JWingCom.Xdraw(1) = Xside(k1n) : JWingCom.Xdraw(2) = Xside(k2n) : JWingCom.Xdraw(3) = Xbuf(kx1)
            JWingCom.Xdraw(4) = Xsideb(k12) : JWingCom.Xdraw(5) = Xsideb(k11)
            JWingCom.Ydraw(1) = Yside(k1n) : JWingCom.Ydraw(2) = Yside(k2n) : JWingCom.Ydraw(3) = Ybuf(kx1)
            JWingCom.Ydraw(4) = Ysideb(k12) : JWingCom.Ydraw(5) = Ysideb(k11)
            JWingCom.PaintExe(gr, 5, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(k1n), Yside(k1n), _
                        Xside(k2n), Yside(k2n))
            pen1.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Fills the strip between two segments on the same pair of edges. Both lists are in ascending
    ''' edge order, so slot 1 pairs with slot 1. Without fill only the current segment is drawn.
    ''' </summary>
    Private Sub QuadRangle(ByRef gr As Graphics, ByVal colorx As Color)

        If JWingCom.Kcolorfill > 0 Then
            JWingCom.Xdraw(1) = Xside(1) : JWingCom.Xdraw(2) = Xside(2)
            JWingCom.Xdraw(3) = Xsideb(2) : JWingCom.Xdraw(4) = Xsideb(1)
            JWingCom.Ydraw(1) = Yside(1) : JWingCom.Ydraw(2) = Yside(2)
            JWingCom.Ydraw(3) = Ysideb(2) : JWingCom.Ydraw(4) = Ysideb(1)
            JWingCom.PaintExe(gr, 4, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(2), Yside(2))
            pen1.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Fills the quadrilateral bounded by the current segment and the two vertices beyond the
    ''' cut-off vertex kc, one on each crossed edge.
    ''' </summary>
    Private Sub QuadRangle2(ByRef gr As Graphics, ByVal ks1 As Integer, ByVal ks2 As Integer, _
                           ByVal kc As Integer, ByVal colorx As Color)

        Dim kn1, kn2 As Integer

        If JWingCom.Kcolorfill > 0 Then
            Call OtherNode(ks1, kc, kn1) : Call OtherNode(ks2, kc, kn2)
            JWingCom.Xdraw(1) = Xside(1) : JWingCom.Xdraw(2) = Xside(2)
            JWingCom.Xdraw(3) = Xbuf(kn2) : JWingCom.Xdraw(4) = Xbuf(kn1)
            JWingCom.Ydraw(1) = Yside(1) : JWingCom.Ydraw(2) = Yside(2)
            JWingCom.Ydraw(3) = Ybuf(kn2) : JWingCom.Ydraw(4) = Ybuf(kn1)
            JWingCom.PaintExe(gr, 4, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(2), Yside(2))
            pen1.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Fills the band between the previous segment and a current corner point that is not the
    ''' previous cut-off vertex. The band is bounded by the two vertices beyond vertex kc and the
    ''' previous segment. Without fill it only marks the corner point.
    ''' </summary>
    Private Sub QuadRangle3(ByRef gr As Graphics, ByVal ks1 As Integer, ByVal ks2 As Integer, _
                            ByVal kc As Integer, ByVal colorx As Color)

        Dim kn1, kn2 As Integer

        If JWingCom.Kcolorfill > 0 Then
            Call OtherNode(ks1, kc, kn1) : Call OtherNode(ks2, kc, kn2)
            JWingCom.Xdraw(1) = Xbuf(kn1) : JWingCom.Xdraw(2) = Xbuf(kn2) : JWingCom.Xdraw(3) = Xsideb(2) : JWingCom.Xdraw(4) = Xsideb(1)
            JWingCom.Ydraw(1) = Ybuf(kn1) : JWingCom.Ydraw(2) = Ybuf(kn2) : JWingCom.Ydraw(3) = Ysideb(2) : JWingCom.Ydraw(4) = Ysideb(1)
            JWingCom.PaintExe(gr, 4, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(1), Yside(1))
            pen1.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Fills the band between the previous segment and a current three-crossing level: the vertex
    ''' point in slot 1, the opposite-edge point in slot 3, and the previous segment. It then
    ''' removes one vertex copy as CP3Treat does, leaving two sorted crossings.
    ''' </summary>
    Private Sub QuadRangle4(ByRef gr As Graphics, ByVal colorx As Color)

        Dim k, k0, k1, k2 As Integer

        ' The previous crossing on the same edge as slot 3 must follow it, so the polygon does not
        ' cross itself.
        If Ksnumb(1) = Ksnum(3) Then
            k1 = 1 : k2 = 2
        Else
            k1 = 2 : k2 = 1
        End If
        If JWingCom.Kcolorfill > 0 Then
            JWingCom.Xdraw(1) = Xside(1) : JWingCom.Xdraw(2) = Xside(3)
            JWingCom.Xdraw(3) = Xsideb(k1) : JWingCom.Xdraw(4) = Xsideb(k2)
            JWingCom.Ydraw(1) = Yside(1) : JWingCom.Ydraw(2) = Yside(3)
            JWingCom.Ydraw(3) = Ysideb(k1) : JWingCom.Ydraw(4) = Ysideb(k2)
            JWingCom.PaintExe(gr, 4, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(3), Yside(3))
            pen1.Dispose()
        End If
        If Ksnumb(k2) = Ksnum(1) Then
            k0 = 1
        Else
            k0 = 2
        End If
        For k = k0 To 2
            Ksnum(k) = Ksnum(k + 1) : Xside(k) = Xside(k + 1) : Yside(k) = Yside(k + 1)
        Next k
        If Ksnum(1) > Ksnum(2) Then Call SideChange(1, 2)

    End Sub

    ''' <summary>
    ''' Scans the four nodes of every visible element between k1 and k2 for the smallest and largest
    ''' value, recording the nodes Num1 and Num2. A node shared by several elements is simply seen
    ''' more than once. On ties the first node found is kept.
    ''' </summary>
    Private Sub RangeCalc(ByVal k1 As Integer, ByVal k2 As Integer)

        Dim k, kc, kk As Integer
        Dim Fp1 As Integer

        kc = 0
        For k = k1 To k2
            If JWingCom.KdrawElem(k) > 0 Then
                For kk = 1 To 4
                    Fp1 = JWingCom.NNelem(k, kk)
                    If kc = 0 Then
                        kc = 1 : Zmax = JWingCom.Tfp(Fp1) : Zmin = Zmax
                        Num1 = Fp1 : Num2 = Fp1
                    ElseIf JWingCom.Tfp(Fp1) < Zmin Then
                        Zmin = JWingCom.Tfp(Fp1) : Num1 = Fp1
                    ElseIf JWingCom.Tfp(Fp1) > Zmax Then
                        Zmax = JWingCom.Tfp(Fp1) : Num2 = Fp1
                    End If
                Next kk
            End If
        Next k

    End Sub

    ''' <summary>
    ''' Redraws the picture at scale 1 into PicImage, then paints a copy scaled by DrawRatio and
    ''' shifted by Xmove/Ymove directly onto the picture box. This keeps the current zoom and pan.
    ''' </summary>
    Private Sub ReDrawExe()

        Dim gr As Graphics
        Dim pheight, pwidth As Integer
        PictureBox1.Image = PicImage
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)                       ''''オリジナルのクリア'''''''''
        DrawExecute(gr) : gr.Dispose()              '''''原点移動とオリジナルの描画''''''

        gr = Me.PictureBox1.CreateGraphics
        pwidth = DrawRatio * PicImage.Width
        pheight = DrawRatio * PicImage.Height
        gr.Clear(Color.White) : gr.DrawImage(PicImage, Xmove, Ymove, pwidth, pheight)
        gr.Dispose()
        System.Windows.Forms.Application.DoEvents()     'コメント、枠消しに必要
    End Sub

    ''' <summary>
    ''' Swaps crossing slots k1 and k2, moving the edge number and both coordinates together.
    ''' </summary>
    Private Sub SideChange(ByVal k1 As Integer, ByVal k2 As Integer)

        Dim kc1 As Integer
        Dim xc1, yc1 As Single

        kc1 = Ksnum(k1) : xc1 = Xside(k1) : yc1 = Yside(k1)
        Ksnum(k1) = Ksnum(k2) : Xside(k1) = Xside(k2) : Yside(k1) = Yside(k2)
        Ksnum(k2) = kc1 : Xside(k2) = xc1 : Yside(k2) = yc1

    End Sub

    ''' <summary>
    ''' kside is the edge joining vertices kc and kk. For example, vertices 2 and 3 give edge 2,
    ''' while 1 and 3 give edge 3.
    ''' </summary>
    Private Sub SideNumber(ByVal kc As Integer, ByVal kk As Integer, _
                           ByRef kside As Integer)

        Dim k1, k2 As Integer

        If kc < kk Then
            k1 = kc : k2 = kk
        Else
            k1 = kk : k2 = kc
        End If
        If k1 = 1 And k2 = 3 Then
            kside = 3
        Else
            kside = k1
        End If

    End Sub

    ''' <summary>
    ''' Circles the maximum node Num2 when KcontourPoint &gt; 0 and the picked node when KmousePoint
    ''' &gt; 0, each with a value label. The circle radius R is 8.
    ''' </summary>
    Private Sub SpecPointDisp(ByRef gr As Graphics, ByRef xdb() As Single, ByRef ydb() As Single)

        Dim label0 As String
        Dim ke0, no, kh, kupMax, kupPick, k0 As Integer
        Dim x0, y0 As Single
        Dim xb, yb, xbar, ybar, dx, dy, z1, z2, R, zbar, zb As Single

        ' One wide purple pen is shared by both circles.
        Dim pen1 As New Pen(Color.Purple)
        pen1.Width = 3
        ke0 = Num2 : zbar = Zmax
        ' The midpoint of the plot in pixels decides whether a label goes above or below its
        ' point.
        label0 = "最大" : xbar = 0.5 * (JWingCom.XaxisMax + JWingCom.XaxisMin)
        ybar = 0.5 * (JWingCom.YaxisMax + JWingCom.YaxisMin)
        Call JWingCom.XYCalc2(xbar, ybar)
        R = 8

        If JWingCom.KcontourPoint > 0 Then
            x0 = xdb(ke0) : y0 = ydb(ke0) : Call JWingCom.XYCalc2(x0, y0)
            z1 = 2 * R : gr.DrawEllipse(pen1, x0 - R, y0 - R, z1, z1)
            ' When the pick is the maximum node itself, the pick is cleared so only one circle and
            ' label appear.
            If JWingCom.KmousePoint = ke0 Then
                JWingCom.KmousePoint = 0
            End If
        End If
        kh = 0
        If JWingCom.KmousePoint > 0 Then
            no = JWingCom.KmousePoint
            zb = JWingCom.Tfp(no) : xb = xdb(no) : yb = ydb(no)
            Call JWingCom.XYCalc2(xb, yb)
            ' A pick within 120 pixels horizontally and 60 vertically of the maximum puts the two
            ' labels on opposite sides so they do not overlap. The lower point gets its label
            ' below.
            If JWingCom.KcontourPoint > 0 Then
                dx = xb - x0
                If Math.Abs(dx) < 120 Then
                    dy = yb - y0
                    If Math.Abs(dy) < 60 Then
                        kh = 1
                        If dy = 0 Then
                            If y0 < ybar Then
                                kupMax = 1 : kupPick = -1
                            Else
                                kupMax = -1 : kupPick = +1
                            End If
                        ElseIf dy > 0 Then
                            kupMax = 1 : kupPick = -1
                        Else
                            kupMax = -1 : kupPick = +1
                        End If
                    End If
                End If
            End If
        End If
        If JWingCom.KcontourPoint > 0 Then   'カーソル近傍の場合
            x0 = x0 - R
            ' Near the right edge the label is moved left so it fits, allowing about 7 pixels per
            ' character plus 4 characters for the prefix. For example, a 5-character number gives
            ' a limit of Xupper − 63.
            If JWingCom.Xupper - x0 < 121 Then
                k0 = Len(Str(zbar))
                z2 = JWingCom.Xupper - 7 * (4 + k0)
                If z2 < x0 Then x0 = z2
            End If
            If kh = 0 Then
                ' A point in the upper half gets its label above the circle, and one in the lower
                ' half gets it below.
                If y0 < ybar Then
                    kupMax = 1
                Else
                    kupMax = -1
                End If
            End If
            If kupMax = 1 Then
                y0 = y0 - 2 * R - 10
            Else
                y0 = y0 + 2 * R
            End If
            label0 = label0 & Str(zbar)
            Call JWingCom.DrawNodeVar(gr, label0, x0, y0)
        End If
        If JWingCom.KmousePoint > 0 Then
            dx = 2 * R
            gr.DrawEllipse(pen1, xb - R, yb - R, dx, dx)
            xb = xb - R
            If JWingCom.Xupper - xb < 121 Then
                k0 = Len(Str(zb))
                z2 = JWingCom.Xupper - 7 * k0
                If z2 < xb Then xb = z2
            End If
            If kh = 0 Then
                If yb < ybar Then
                    kupPick = 1
                Else
                    kupPick = -1
                End If
            End If
            If kupPick = 1 Then
                yb = yb - 2 * R - 10
            Else
                yb = yb + 2 * R
            End If
            label0 = Str(zb)
            Call JWingCom.DrawNodeVar(gr, label0, xb, yb)
        End If
        pen1.Dispose()

    End Sub

    ''' <summary>
    ''' Fills the triangle cut off by the current segment at vertex kc, or draws only the segment
    ''' when fill is off.
    ''' </summary>
    Private Sub TriAngle(ByRef gr As Graphics, ByVal kc As Integer, ByVal colorx As Color)

        If JWingCom.Kcolorfill > 0 Then
            JWingCom.Xdraw(1) = Xside(1) : JWingCom.Xdraw(2) = Xside(2) : JWingCom.Xdraw(3) = Xbuf(kc)
            JWingCom.Ydraw(1) = Yside(1) : JWingCom.Ydraw(2) = Yside(2) : JWingCom.Ydraw(3) = Ybuf(kc)
            JWingCom.PaintExe(gr, 3, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(2), Yside(2))
            pen1.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Fills the triangle between the previous segment and vertex kc, where the current level only
    ''' touches that vertex. Without fill it marks the vertex.
    ''' </summary>
    Private Sub TriAngle2(ByRef gr As Graphics, ByVal kc As Integer, ByVal colorx As Color)

        If JWingCom.Kcolorfill > 0 Then
            JWingCom.Xdraw(1) = Xsideb(1) : JWingCom.Xdraw(2) = Xsideb(2) : JWingCom.Xdraw(3) = Xbuf(kc)
            JWingCom.Ydraw(1) = Ysideb(1) : JWingCom.Ydraw(2) = Ysideb(2) : JWingCom.Ydraw(3) = Ybuf(kc)
            JWingCom.PaintExe(gr, 3, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xbuf(kc), Ybuf(kc), Xbuf(kc), Ybuf(kc))
            pen1.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Paints the whole triangle, or outlines it when fill is off.
    ''' </summary>
    Private Sub TriAngleE(ByRef gr As Graphics, ByVal colorx As Color)

        If JWingCom.Kcolorfill > 0 Then
            JWingCom.Xdraw(1) = Xbuf(1) : JWingCom.Xdraw(2) = Xbuf(2) : JWingCom.Xdraw(3) = Xbuf(3)
            JWingCom.Ydraw(1) = Ybuf(1) : JWingCom.Ydraw(2) = Ybuf(2) : JWingCom.Ydraw(3) = Ybuf(3)
            JWingCom.PaintExe(gr, 3, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xbuf(1), Ybuf(1), Xbuf(2), Ybuf(2))
            gr.DrawLine(pen1, Xbuf(2), Ybuf(2), Xbuf(3), Ybuf(3))
            gr.DrawLine(pen1, Xbuf(3), Ybuf(3), Xbuf(1), Ybuf(1))
            pen1.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Loads the coordinates and value of the three nodes named in Knum. Node 0 is the element
    ''' centre set by IsoDraw.
    ''' </summary>
    Private Sub TriAngleSet(ByRef xdb() As Single, ByRef ydb() As Single)

        Dim k, k0 As Integer

        For k = 1 To 3
            k0 = Knum(k) : Xtri(k) = xdb(k0) : Ytri(k) = ydb(k0)
            Ztri(k) = JWingCom.Tfp(k0)
        Next k

    End Sub

    ''' <summary>
    ''' Finds the corner that Xside(1) sits on and compares its value with the first other vertex
    ''' among 1 and 2. icc is 1 when that vertex is lower, meaning the triangle lies below the level
    ''' touching the corner.
    ''' </summary>
    Private Sub ZvalueCheck(ByRef icc As Integer)
        'zvalue check inner xside(1)

        Dim k, kc As Integer

        For k = 1 To 3
            If Xbuf(k) = Xside(1) And Ybuf(k) = Yside(1) Then kc = k : Exit For
        Next k
        For k = 1 To 2
            If k <> kc Then
                If Ztri(k) < Ztri(kc) Then
                    icc = 1 : Exit Sub
                Else
                    icc = 0 : Exit Sub
                End If
            End If
        Next k

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDocument1.Print()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Restores the full element set and recomputes ranges on redraw, undoing any rectangle
        ' zoom.
        JWingCom.KE1 = 1 : JWingCom.KE2 = JWingCom.Nelem
        Dim k As Integer
        For k = 1 To JWingCom.Nelem
            JWingCom.KdrawElem(k) = 1
        Next k
        InitFlag = 0 : InitDrawExe()
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Toggles between the full working area and the fixed 912×603 layout and saves the choice
        ' before resizing. The bitmap is recreated to match.
        If JWingCom.Kscreen = 0 Then
            JWingCom.Kscreen = 1
        Else
            JWingCom.Kscreen = 0
        End If
        JWingCom.OptFileOut()
        If JWingCom.Kscreen = 0 Then
            Me.DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 112)
        Else
            Me.SetDesktopBounds(0, 0, 912, 603)
            PictureBox1.Size = New Size(720, 450)
        End If
        DrawAreaSet()
        PicImage.Dispose() : PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height) : InitDrawExe()
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Redraws at scale 1 with zoom and pan reset; InitFlag stays set, so the axes and element
        ' set are kept.
        InitDrawExe()
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim Xp, Yp, Xmou, Ymou As Single
        Dim KP As Integer
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' Only presses strictly inside the box start a selection.
                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X : Ymb = e.Y : Xms = Xmb : Yms = Ymb
                        JWingCom.Xmouse(1) = Xmb : JWingCom.Ymouse(1) = Ymb
                        ' Both corners start at the press point, so a click without a drag selects
                        ' nothing.
                        JWingCom.Xmouse(2) = Xmb : JWingCom.Ymouse(2) = Ymb
                        KmouseDrag = 1
                    End If
                End If
            Case Windows.Forms.MouseButtons.Middle
                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xm0 = e.X : Ym0 = e.Y
                        ' A release without a move then adds nothing to the pan.
                        Xm1 = Xm0 : Ym1 = Ym0
                    End If
                End If
            Case Windows.Forms.MouseButtons.Right
                ' Screen position is converted back to unzoomed bitmap pixels. For example,
                ' DrawRatio 2, Xmove −100 and e.X 300 give 200.
                Xp = (e.X - Xmove) / DrawRatio : Yp = (e.Y - Ymove) / DrawRatio
                Call JWingCom.MouseCalc(Xp, Xmou, Yp, Ymou)
                If JWingCom.KindSpace = 1 Then
                    Call JWingCom.MousePointSearch(JWingCom.KE1, JWingCom.KE2, KP, Xmou, Ymou, JWingCom.X, JWingCom.Y)
                Else
                    Call JWingCom.MousePointSearch(JWingCom.KE1, JWingCom.KE2, KP, Xmou, Ymou, JWingCom.XT, JWingCom.YT)
                End If
                ' KP from the search becomes the picked node; a value of 0 or less draws no pick
                ' marker.
                JWingCom.KmousePoint = KP
                Call ReDrawExe()
        End Select

    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        ' Calling Select here lets the picture box take input focus where the control allows it.
        PictureBox1.Select()
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim kk As Integer
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Frames are redrawn only when the pointer actually moved and stays inside the box.
            If e.X <> Xmb Or e.Y <> Ymb Then
                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        ' A frame already on screen is erased by drawing it again before the new
                        ' one is drawn.
                        If KmouseDrag > 1 Then
                            DrawFocusRect2() : KmouseDrag = 1
                        End If
                        Xmb = e.X : Ymb = e.Y : JWingCom.Xmouse(2) = Xmb : JWingCom.Ymouse(2) = Ymb
                        ' The corners are ordered afresh from the press point so that entry 1 is
                        ' the top-left.
                        JWingCom.Xmouse(1) = Xms : JWingCom.Ymouse(1) = Yms
                        If JWingCom.Xmouse(1) > JWingCom.Xmouse(2) Then
                            kk = JWingCom.Xmouse(1) : JWingCom.Xmouse(1) = JWingCom.Xmouse(2) : JWingCom.Xmouse(2) = kk
                        End If
                        If JWingCom.Ymouse(1) > JWingCom.Ymouse(2) Then
                            kk = JWingCom.Ymouse(1) : JWingCom.Ymouse(1) = JWingCom.Ymouse(2) : JWingCom.Ymouse(2) = kk
                        End If
                        XYfocus.X = JWingCom.Xmouse(1) : XYfocus.Y = JWingCom.Ymouse(1)
                        XYfocus.Width = JWingCom.Xmouse(2) - JWingCom.Xmouse(1)
                        'dragging point change
                        XYfocus.Height = JWingCom.Ymouse(2) - JWingCom.Ymouse(1)
                        'dragging point change
                        Call DrawFocusRect2() : KmouseDrag = 2
                    End If
                End If
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            kk = 5
            ' Panning starts only after a move of more than 5 pixels from the press, and each
            ' preview needs another 5-pixel move.
            If Math.Abs(e.X - Xm0) > kk Or Math.Abs(e.Y - Ym0) > kk Then
                If Math.Abs(e.X - Xm1) > kk Or Math.Abs(e.Y - Ym1) > kk Then
                    If e.X > 0 And e.Y > 0 Then
                        If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                            Xm1 = e.X : Ym1 = e.Y
                            Dim pheight, pwidth As Integer
                            ' The preview offset is not stored; Xmove/Ymove change only on
                            ' release.
                            Dim Xs As Single = Xmove + Xm1 - Xm0 : Dim Ys As Single = Ymove + Ym1 - Ym0
                            Dim gr As Graphics = Me.PictureBox1.CreateGraphics
                            pwidth = DrawRatio * PicImage.Width
                            pheight = DrawRatio * PicImage.Height
                            gr.Clear(Color.White) : gr.DrawImage(PicImage, Xs, Ys, pwidth, pheight)
                            gr.Dispose()
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp

        Dim kpb(), kk, kpa, kp1, kp2 As Integer
        Dim Xr1, Yr1, Xr2, Yr2 As Single

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim gr2 As Graphics
            gr2 = Me.PictureBox1.CreateGraphics : kpa = 0
            ' The selected corners are read before the dialog, because the zoom-in path converts
            ' them in place.
            Call JWingCom.DrawFocusRect(gr2)
            Xr1 = JWingCom.Xmouse(1) : Yr1 = JWingCom.Ymouse(1)
            Xr2 = JWingCom.Xmouse(2) : Yr2 = JWingCom.Ymouse(2)
            If MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大") = MsgBoxResult.Yes Then
                ' Screen corners are converted to unzoomed bitmap pixels, the same way as for a
                ' right-click pick.
                JWingCom.Xmouse(1) = (Xr1 - Xmove) / DrawRatio : JWingCom.Ymouse(1) = (Yr1 - Ymove) / DrawRatio
                JWingCom.Xmouse(2) = (Xr2 - Xmove) / DrawRatio : JWingCom.Ymouse(2) = (Yr2 - Ymove) / DrawRatio
                Call JWingCom.MouseCalc2()
                kp1 = JWingCom.KE1 : kp2 = JWingCom.KE2
                ' The current visibility flags are saved so that an empty selection can be
                ' restored exactly.
                ReDim kpb(JWingCom.Nelem)
                For kk = kp1 To kp2
                    kpb(kk) = JWingCom.KdrawElem(kk)
                Next kk
                If JWingCom.KindSpace = 1 Then
                    Call JWingCom.ElemSearch2(JWingCom.KE1, JWingCom.KE2, JWingCom.X, JWingCom.Y)
                Else
                    Call JWingCom.ElemSearch2(JWingCom.KE1, JWingCom.KE2, JWingCom.XT, JWingCom.YT)
                End If
                ' A KE1 below 1 after the search means no element lay in the rectangle.
                If JWingCom.KE1 < 1 Then        '拡大対象なし
                    MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                    JWingCom.KE1 = kp1 : JWingCom.KE2 = kp2
                    For kk = kp1 To kp2
                        JWingCom.KdrawElem(kk) = kpb(kk)
                    Next kk
                Else
                    kpa = 1
                End If
            End If
            If kpa = 0 Then
                Call ReDrawExe()
            Else
                ' A successful selection resets InitFlag so the axes and value range are
                ' recomputed for the narrowed element set.
                KmouseDrag = 0 : InitFlag = 0
                PicImage.Dispose() : PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                InitDrawExe()
            End If
            gr2.Dispose() : KmouseDrag = 0
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            ' The pan is committed as the total offset from the press to the last preview
            ' position.
            Xmove = Xmove + Xm1 - Xm0 : Ymove = Ymove + Ym1 - Ym0
        End If

    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        If e.Delta <> 0 Then
            ' Xp/Yp are the cursor's offsets into the scaled image. Moving the image to e.X −
            ' fa·Xp keeps the same image point under the cursor. For example, e.X 200 with Xmove 0
            ' zoomed in gives Xmove −20.
            Dim Xp As Integer = (e.X - Xmove)
            Dim Yp As Integer = (e.Y - Ymove)
            Dim pheight, pwidth As Integer
            Dim gr As Graphics = Me.PictureBox1.CreateGraphics
            Dim fa As Single
            ' Each wheel event scales by 1.1 or 0.9 regardless of Delta, so in then out leaves a
            ' ratio of 0.99.
            If e.Delta > 0 Then
                fa = 1.1
            Else
                fa = 0.9
            End If
            DrawRatio = fa * DrawRatio
            Xmove = e.X - fa * Xp : Ymove = e.Y - fa * Yp
            pwidth = DrawRatio * PicImage.Width
            pheight = DrawRatio * PicImage.Height
            gr.Clear(Color.White) : gr.DrawImage(PicImage, Xmove, Ymove, pwidth, pheight)
            gr.Dispose()
        End If
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        '''''''''''印刷処理の実行''''''''''''''''''''''''''
        Dim gf As Graphics = e.Graphics
        Dim Labelfont As New Font("ＭＳ ゴシック", 12)  '指示数字の読込
        Dim xylabelfont As New Font("ＭＳ ゴシック", 10)
        Dim brush1 As Brush = New SolidBrush(Color.Black)
        gf.DrawString(JWingCom.Title, Labelfont, brush1, 20, 20)
        gf.DrawString(LabBuf, xylabelfont, brush1, 20, 40)
        ' The unzoomed bitmap is printed at a fixed 720×450 below the title and header, whatever
        ' the on-screen zoom.
        gf.DrawImage(PictureBox1.Image, 20, 60, 720, 450)
        Labelfont.Dispose() : xylabelfont.Dispose() : brush1.Dispose()
    End Sub

    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        ' The setting is saved at once but takes effect on the next redraw.
        JWingCom.KcomSide = 0 : JWingCom.OptFileOut()
    End Sub

    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        JWingCom.KcomSide = 1 : JWingCom.OptFileOut()
    End Sub

End Class   'JWingPos3
