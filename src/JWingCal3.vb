''' <summary>
''' Maps nodes laid out around a circle into a wing shape with the Joukowski transform, solves the
''' flow in both planes, and writes the results to a file when the form loads. CalcExe maps the node
''' coordinates. CalcExeF evaluates the flow past a circle with circulation Ganma, carries the
''' velocities across through the map's derivative, and adds the potential and the stream function.
''' The load handler fixes the order of calls: InitialSet, then the two mappings, then PressCalc,
''' which sets the shared total pressure Pall before PressCalc2 reads it. After that come an
''' optional RotateBack, two ForceCalc passes and ResFile. All node arrays are used from index 1.
''' </summary>
Public Class JWingCal3
    ''' <summary>
    ''' Theoretical lift rho·U·Gamma from ForceStD, reported beside the summed circle-plane forces.
    ''' </summary>
    Dim ForceLiftI As Single
    ''' <summary>
    ''' Drag and lift in the wing plane, summed by ForceCalc from PressT over XT and YT.
    ''' </summary>
    Dim ForceX As Single, ForceY As Single
    ''' <summary>
    ''' Drag and lift summed from Press over the untransformed X and Y, then turned by Alpha in the
    ''' load handler.
    ''' </summary>
    Dim ForceXI As Single, ForceYI As Single
    ''' <summary>
    ''' Total pressure set by PressCalc and reused by PressCalc2, so both planes share one Bernoulli
    ''' constant.
    ''' </summary>
    Dim Pall As Single
    ''' <summary>
    ''' Maps each node z = a + ib to z + RC²/z. With RC = 1, (2,0) gives c = 4 and (2.5,0), while
    ''' (0,1) on the circle of radius RC gives (0,0), so that circle collapses onto a segment.
    ''' </summary>
    Private Sub CalcExe()
        '
        ' 円形領域の計算
        '
        Dim k As Integer
        Dim a As Single, b As Single, c As Single

        For k = 1 To Npoint
            a = X(k)
            b = Y(k)
            c = a * a + b * b
            XT(k) = a + RC * RC * a / c
            YT(k) = b - RC * RC * b / c
        Next k
    End Sub
    Private Sub CalcExeF()
        '
        ' 物理空間の計算
        '
        Dim k As Integer

        Dim pp, qq, ss, rr As Single
        Dim A4(), B3() As Single
        Dim XX3, YY3 As Single
        Dim RR1, RX4, RY4, CTh, STh As Single
        Dim DK4, Rdel4, Rdelq, RFq As Single
        Dim YX3, VX, UY, RF2 As Single

        ReDim A4(4), B3(2)
        Dim Rdel As Single
        Dim ALP, VVX As Single

        ' Free-stream components for speed Velocity at Alpha degrees.
        ALP = Pai * Alpha / 180
        STh = Math.Sin(ALP)
        CTh = Math.Cos(ALP)
        VX = Velocity * CTh
        UY = Velocity * STh
        Xlen = 2 * NCalS * RC
        ' YX3 is Gamma/2π, and RF2 is the squared radius of the circle of radius RC2 centred at
        ' (XC2,YC2).
        YX3 = Ganma / (2 * Pai)
        RF2 = RC2 * RC2
        ' Rdel is one thousandth of a mesh step and Rdelq is its square, which sets a floor under
        ' the squared distances so the divisions below stay finite at the origin or at the circle
        ' centre. For example, RC = 1, NCalS = 3 and NX = 60 give Xlen = 6 and Rdel = 0.0001.
        Rdel = Xlen / NX * 0.001
        Rdelq = Rdel * Rdel

        For k = 1 To Npoint
            XX3 = X(k)
            YY3 = Y(k)
            RR1 = XX3 * XX3 + YY3 * YY3
            If (RR1 < Rdelq) Then RR1 = Rdelq
            RX4 = XX3 - XC2
            RY4 = YY3 - YC2
            DK4 = RX4 * RX4 + RY4 * RY4
            If (DK4 < Rdelq) Then DK4 = Rdelq
            Rdel4 = Math.Sqrt(DK4)
            ' u - iv is the stream minus the doublet term, pp·(qq - i·rr) times the conjugate
            ' stream, plus the vortex term ss·(RY4 + i·RX4).
            pp = RF2 / (DK4 * DK4)
            qq = RX4 * RX4 - RY4 * RY4
            rr = 2 * RX4 * RY4
            ss = YX3 / DK4
            VelX(k) = VX - pp * (qq * VX + rr * UY) + ss * RY4
            VelY(k) = UY + pp * (qq * UY - rr * VX) - ss * RX4

            ' A4(1) + iA4(2) is the map's derivative 1 - RC²/z² at this node, taken from the plain
            ' coordinates. Near z = ±RC both parts drop below Rdel, and the velocity there is set
            ' to zero rather than divided.
            A4(1) = 1 - RC * RC * (XX3 * XX3 - YY3 * YY3) / (RR1 * RR1)
            A4(2) = RC * RC * 2 * XX3 * YY3 / (RR1 * RR1)
            If Math.Abs(A4(1)) < Rdel And Math.Abs(A4(2)) < Rdel Then
                VelXT(k) = 0
                VelYT(k) = 0
            Else
                ' The conjugate velocity u - iv goes to CompDiv beside the derivative, and the
                ' second component read back is negated to return to v.
                A4(3) = VelX(k)
                A4(4) = -VelY(k)
                CompDiv(A4, B3)
                VelXT(k) = B3(1)
                VelYT(k) = -B3(2)
            End If
            '
            ' ポテンシャル、流れ関数の計算
            '
            If RX4 = 0 Then
                If RY4 > 0 Then
                    VVX = Pai / 2
                Else
                    VVX = Pai * 3 / 2
                End If
            Else
                VVX = Math.Atan(RY4 / RX4)
                If RX4 > 0 Then
                    If RY4 < 0 Then
                        VVX = 2 * Pai + VVX
                    End If
                Else
                    VVX = Pai + VVX
                End If
            End If
            ' Here φ = (stream·r)(1 + R²/r²) - Γθ/2π and ψ = (stream×r)(1 - R²/r²) + (Γ/2π)·ln r.
            ' On the circle r = RC2 the factor 1 - RFq is zero, so ψ is the same constant all
            ' round the circle.
            RFq = RF2 / DK4
            qq = (VX * RX4 + UY * RY4) * (1 + RFq)
            Potent1(k) = qq - YX3 * VVX
            rr = (VX * RY4 - UY * RX4) * (1 - RFq)
            Potent2(k) = rr + YX3 * Math.Log(Rdel4)
        Next k


    End Sub
    ''' <summary>
    ''' Adds up the pressure forces on straight segments whose ends are the nodes in columns 1 and 4
    ''' of nnbuf. Each segment contributes its average end pressure times its length, acting against
    ''' the unit normal (ly,-lx)/length. fx and fy are reset to zero first, so each call overwrites
    ''' them, and segments of zero length add nothing.
    ''' </summary>
    Private Sub ForceCalc(ByRef fx As Single, ByRef fy As Single, ByRef nnbuf(,) As Integer, ByRef prb() As Single, ByRef xdb() As Single, ByRef ydb() As Single)
        '
        ' 物理空間の翼に働く力の計算
        ' 流れのY方向（上向き）及びX方向（流れ正面向き）
        '
        Dim k0, k1, k2, k3, k4 As Integer
        Dim aa, bb, lx, ly, rds, prs As Single
        Dim ys(), xs(), ex() As Single

        ReDim ex(2), xs(2), ys(2)
        ' Only every k3-th element is visited. For example, NX = 40 and Nelem = 400 give k3 = 20
        ' and klast = 381, so elements 1, 21 and so on up to 381 are visited, 20 in all. NX/2 is a
        ' Double rounded into an Integer, so NX = 5 gives 2.
        k3 = NX / 2
        Dim klast As Integer = Nelem - k3 + 1
        fx = 0
        fy = 0

        For k0 = 1 To klast Step k3
            k1 = nnbuf(k0, 1)
            k2 = nnbuf(k0, 4)
            xs(1) = xdb(k1)
            ys(1) = ydb(k1)
            aa = prb(k1)
            xs(2) = xdb(k2)
            ys(2) = ydb(k2)
            bb = prb(k2)
            ' Example: ends at (0,0) and (2,0) with pressures 3 and 5 give prs = 8 and a normal of
            ' (0,-1), so fy gains +8.
            lx = xs(2) - xs(1)
            ly = ys(2) - ys(1)
            rds = Math.Sqrt(lx * lx + ly * ly)
            prs = 0.5 * (aa + bb) * rds
            If (rds > 0) Then
                ex(1) = ly
                ex(2) = -lx
                For k4 = 1 To 2
                    ex(k4) = ex(k4) / rds
                Next k4
                fx = fx - prs * ex(1)
                fy = fy - prs * ex(2)
            End If
        Next k0
    End Sub
    ''' <summary>
    ''' Kutta–Joukowski lift per unit span, ρ·U·Γ.
    ''' </summary>
    Private Function ForceStD() As Single
        Return Rou * Velocity * Ganma
    End Function
    ''' <summary>
    ''' Must run before CalcExe and CalcExeF. ReDim gives each array entries 0 to Npoint and
    ''' discards earlier results, and Ganma set here is read by CalcExeF.
    ''' </summary>
    Private Sub InitialSet()
        '
        ' 計算の初期条件設定
        '
        ReDim XT(Npoint), YT(Npoint), VelX(Npoint), VelY(Npoint), _
                VelXT(Npoint), VelYT(Npoint), Potent1(Npoint), _
                Potent2(Npoint), Press(Npoint), PressT(Npoint)
        '
        ' 円形領域設定
        '
        Call CircleSet()
        Dim AL As Single, ALX As Single
        ' AL is ThetaS turned from radians into degrees with its sign flipped, so ALX = Alpha in
        ' radians minus ThetaS.
        AL = -ThetaS * 180 / Pai
        ALX = (Alpha + AL) * Pai / 180

        ' Kutta-condition circulation 4πUa·sin(ALX) with a = RC2. For example, U = 1, RC2 = 1,
        ' Alpha = 5 and ThetaS = 0 give ALX ≈ 0.0873 and Γ ≈ 1.095.
        Ganma = 4 * Pai * Velocity * RC2 * Math.Sin(ALX)
    End Sub
    ''' <summary>
    ''' Applies the upper 2×2 block of TransMat plus its third column to each (x, y) pair in place.
    ''' When velocity pairs are passed, the third column must be zero, as it is in RotateBack.
    ''' </summary>
    Private Sub ModelTrans(ByVal nb As Integer, ByRef xbuf() As Single, ByRef ybuf() As Single)
        Dim i, j, k As Integer
        Dim s As Single
        Dim xsy() As Single

        ReDim xsy(2)
        '
        ' 平行移動
        '
        For i = 1 To nb
            ' The pair is copied first because xbuf(i) is overwritten at k = 1, before ybuf(i) is
            ' computed at k = 2.
            xsy(1) = xbuf(i)
            xsy(2) = ybuf(i)
            '
            ' 回転
            '
            For k = 1 To 2
                s = 0
                For j = 1 To 2
                    s = s + TransMat(k, j) * xsy(j)
                Next j
                s = s + TransMat(k, 3)
                Select Case k
                    Case 1
                        xbuf(i) = s
                    Case 2
                        ybuf(i) = s
                    Case Else
                End Select
            Next k
        Next i
    End Sub
    Private Sub PressCalc(ByRef pab As Single, ByRef vxb() As Single, ByRef vyb() As Single, ByRef prb() As Single)
        ' Fixes the total pressure so that node KPressSet has exactly PressStd. For example,
        ' PressStd = 0, Rou = 1.2 and a speed of 10 there give pab = 60, and a node moving at
        ' speed 5 then gets 60 - 15 = 45.
        pab = PressStd + 0.5 * Rou * (Math.Pow(vxb(KPressSet), 2) + Math.Pow(vyb(KPressSet), 2))

        Dim k As Integer
        For k = 1 To Npoint
            prb(k) = pab - 0.5 * Rou * (Math.Pow(vxb(k), 2) + Math.Pow(vyb(k), 2))
        Next k
    End Sub
    ''' <summary>
    ''' Reuses Pall, so PressCalc must run first.
    ''' </summary>
    Private Sub PressCalc2(ByVal nb As Integer, ByRef vxb() As Single, ByRef vyb() As Single, ByRef prb() As Single)
        Dim k As Integer
        For k = 1 To nb
            prb(k) = Pall - 0.5 * Rou * (Math.Pow(vxb(k), 2) + Math.Pow(vyb(k), 2))
        Next k
    End Sub
    Private Sub ReqTime(ByVal crate As Single, ByVal rmesh As Single, ByVal b1 As Single)
        '
        ' 残り時間の表示
        '
        Dim g2 As System.Drawing.Graphics = PictureBox2.CreateGraphics()
        Dim dd As String
        Dim tiis As String = ""
        ' A negative elapsed time is read as a pass through midnight and has one day added.
        If b1 < 0 Then
            b1 += 86400
        End If
        ' The estimate is the elapsed time scaled by rmesh/crate. The load handler passes 0.5 and
        ' 0.5, so the time shown equals the elapsed time.
        Dim rtim As Single = b1 * rmesh / crate
        Call TimConv(tiis, rtim)
        dd = "残り " + tiis
        g2.Clear(Color.White)
        g2.DrawString(dd, New System.Drawing.Font("ＭＳ ゴシック", 9), Brushes.Black, 1, 1)
        g2.Dispose()
    End Sub
    ''' <summary>
    ''' Opens file Fy on Kfile but leaves it open, so the caller can append the END line and close
    ''' it. CalcRes is rebuilt here from scratch for the closing message.
    ''' </summary>
    Private Sub ResFile()
        '
        ' 結果のファイル書き込み
        '

        Dim bfbuf1, bfbuf2 As String
        Dim ip, Kbuf1(), jj As Integer
        Dim zbuf, Kbuf2() As Single
        ReDim Kbuf1(10), Kbuf2(10)
        bfbuf1 = ""
        bfbuf2 = "------------------------------------------------------------"
        '
        ' ジューコフスキー計算でのデータ出力
        '
        Kfile = FreeFile()
        FileOpen(Kfile, Fy, OpenMode.Output)
        ' WriteLine quotes strings and separates the items with commas, while PrintLine writes the
        ' Str-built table rows as they are.
        WriteLine(Kfile, "＜＜ジューコフスキー解析の計算結果＞＞")
        WriteLine(Kfile, Title)
        WriteLine(Kfile, "［入力データファイル］", Fm)
        WriteLine(Kfile, "循環Γ", Ganma)
        WriteLine(Kfile, bfbuf2)
        WriteLine(Kfile, "物理空間の節点データ（節点番号、Ｘ座標、Ｙ座標）")
        For ip = 1 To Npoint
            bfbuf1 = Str(ip) + ",   " + Str(XT(ip)) + ",   " + Str(YT(ip))
            PrintLine(Kfile, bfbuf1)
        Next ip
        WriteLine(Kfile, bfbuf2)
        WriteLine(Kfile, "＜計算空間の結果出力＞")
        bfbuf1 = "節点番号、速度ポテンシャル、流れ関数、X方向速度、Y方向速度、圧力"
        WriteLine(Kfile, bfbuf1)
        '
        ' 出力
        '
        For ip = 1 To Npoint
            bfbuf1 = Str(ip) + ",   " + Str(Potent1(ip)) + ",   " + Str(Potent2(ip))
            bfbuf1 = bfbuf1 + ",  " + Str(VelX(ip)) + ",  " + Str(VelY(ip))
            bfbuf1 = bfbuf1 + ",  " + Str(Press(ip))
            PrintLine(Kfile, bfbuf1)
            '
            ' 各値の最大値、最小値の計算
            '
            For jj = 1 To 5
                Select Case jj
                    Case 1
                        zbuf = Potent1(ip)
                    Case 2
                        zbuf = Potent2(ip)
                    Case 3
                        zbuf = VelX(ip)
                    Case 4
                        zbuf = VelY(ip)
                    Case 5
                        zbuf = Press(ip)
                    Case Else
                End Select
                Dim jjb As Integer
                jjb = 2 * jj
                If (ip = 1) Then
                    Kbuf1(jjb - 1) = 1
                    Kbuf2(jjb - 1) = zbuf
                    Kbuf1(jjb) = 1
                    Kbuf2(jjb) = zbuf
                Else
                    If (zbuf > Kbuf2(jjb - 1)) Then
                        Kbuf1(jjb - 1) = ip
                        Kbuf2(jjb - 1) = zbuf
                    ElseIf (zbuf < Kbuf2(jjb)) Then
                        Kbuf1(jjb) = ip
                        Kbuf2(jjb) = zbuf
                    End If
                End If
            Next jj
        Next ip

        WriteLine(Kfile, bfbuf2)

        bfbuf1 = "＜計算空間の最大・最小値データ＞"
        WriteLine(Kfile, bfbuf1)
        ' Plain assignment, so the summary of any earlier run is dropped.
        CalcRes = bfbuf1
        bfbuf1 = "変数項目、    最大・最小値、        節点番号"
        WriteLine(Kfile, bfbuf1)
        CalcRes += vbCrLf + bfbuf1

        ' Odd slots hold maxima and even slots hold minima, matching the label order.
        For ip = 1 To 10
            Select Case ip
                Case 1
                    bfbuf1 = "速度ポテンシャルmax,  "
                Case 2
                    bfbuf1 = "速度ポテンシャルmin,  "
                Case 3
                    bfbuf1 = "流れ関数max,  "
                Case 4
                    bfbuf1 = "流れ関数min,  "
                Case 5
                    bfbuf1 = "X方向速度max,  "
                Case 6
                    bfbuf1 = "X方向速度min,  "
                Case 7
                    bfbuf1 = "Y方向速度max,  "
                Case 8
                    bfbuf1 = "Y方向速度min,  "
                Case 9
                    bfbuf1 = "圧力max,  "
                Case 10
                    bfbuf1 = "圧力min,  "
                Case Else
            End Select
            bfbuf1 = bfbuf1 + Str(Kbuf2(ip)) + ",  " + Str(Kbuf1(ip))
            PrintLine(Kfile, bfbuf1)
            CalcRes += vbCrLf + bfbuf1
        Next ip

        WriteLine(Kfile, bfbuf2)

        CalcRes += vbCrLf
        CalcRes += bfbuf2

        ' These circle-plane forces were already turned by Alpha in the load handler.
        bfbuf1 = "翼の揚力,  " + Str(ForceYI)
        PrintLine(Kfile, bfbuf1)
        CalcRes += vbCrLf
        CalcRes += bfbuf1

        bfbuf1 = "翼の抗力,  " + Str(ForceXI)
        PrintLine(Kfile, bfbuf1)
        CalcRes += vbCrLf
        CalcRes += bfbuf1

        bfbuf1 = "計算空間の理論揚力,  " + Str(ForceLiftI)
        PrintLine(Kfile, bfbuf1)
        CalcRes += vbCrLf
        CalcRes += bfbuf1

        WriteLine(Kfile, bfbuf2)

        CalcRes += vbCrLf
        CalcRes += bfbuf2

        WriteLine(Kfile, "＜物理空間の結果出力＞")
        bfbuf1 = "節点番号、速度ポテンシャル、流れ関数、X方向速度、Y方向速度、圧力"
        WriteLine(Kfile, bfbuf1)
        ' Potent1 and Potent2 are printed again unchanged, because potential and stream function
        ' keep their values at corresponding points under a conformal map. Only the velocities and
        ' pressures change, and the Kbuf slots are reseeded at ip = 1.
        For ip = 1 To Npoint
            bfbuf1 = Str(ip) + ",   " + Str(Potent1(ip)) + ",   " + Str(Potent2(ip))
            bfbuf1 = bfbuf1 + ",  " + Str(VelXT(ip)) + ",  " + Str(VelYT(ip))
            bfbuf1 = bfbuf1 + ",  " + Str(PressT(ip))
            PrintLine(Kfile, bfbuf1)
            For jj = 1 To 5
                Select Case jj
                    Case 1
                        zbuf = Potent1(ip)
                    Case 2
                        zbuf = Potent2(ip)
                    Case 3
                        zbuf = VelXT(ip)
                    Case 4
                        zbuf = VelYT(ip)
                    Case 5
                        zbuf = PressT(ip)
                    Case Else
                End Select
                Dim jjb As Integer
                jjb = 2 * jj
                If (ip = 1) Then
                    Kbuf1(jjb - 1) = 1
                    Kbuf2(jjb - 1) = zbuf
                    Kbuf1(jjb) = 1
                    Kbuf2(jjb) = zbuf
                Else
                    If (zbuf > Kbuf2(jjb - 1)) Then
                        Kbuf1(jjb - 1) = ip
                        Kbuf2(jjb - 1) = zbuf
                    ElseIf (zbuf < Kbuf2(jjb)) Then
                        Kbuf1(jjb) = ip
                        Kbuf2(jjb) = zbuf
                    End If
                End If
            Next jj
        Next ip

        WriteLine(Kfile, bfbuf2)

        bfbuf1 = "＜物理空間の最大・最小値データ＞"
        WriteLine(Kfile, bfbuf1)
        CalcRes += vbCrLf
        CalcRes += bfbuf1

        bfbuf1 = "変数項目、    最大・最小値、        節点番号"
        WriteLine(Kfile, bfbuf1)
        CalcRes += vbCrLf + bfbuf1

        For ip = 1 To 10
            Select Case ip
                Case 1
                    bfbuf1 = "速度ポテンシャルmax,  "
                Case 2
                    bfbuf1 = "速度ポテンシャルmin,  "
                Case 3
                    bfbuf1 = "流れ関数max,  "
                Case 4
                    bfbuf1 = "流れ関数min,  "
                Case 5
                    bfbuf1 = "X方向速度max,  "
                Case 6
                    bfbuf1 = "X方向速度min,  "
                Case 7
                    bfbuf1 = "Y方向速度max,  "
                Case 8
                    bfbuf1 = "Y方向速度min,  "
                Case 9
                    bfbuf1 = "圧力max,  "
                Case 10
                    bfbuf1 = "圧力min,  "
                Case Else
            End Select
            bfbuf1 = bfbuf1 + Str(Kbuf2(ip)) + ",  " + Str(Kbuf1(ip))
            PrintLine(Kfile, bfbuf1)
            CalcRes += vbCrLf + bfbuf1
        Next ip

        WriteLine(Kfile, bfbuf2)

        CalcRes += vbCrLf
        CalcRes += bfbuf2

        bfbuf1 = "翼の揚力,  " + Str(ForceY)
        PrintLine(Kfile, bfbuf1)
        CalcRes += vbCrLf
        CalcRes += bfbuf1

        bfbuf1 = "翼の抗力,  " + Str(ForceX)
        PrintLine(Kfile, bfbuf1)
        CalcRes += vbCrLf
        CalcRes += bfbuf1

    End Sub
    Private Sub RotateBack()
        ' Turns the wing-plane coordinates and velocities by -Alpha degrees about the origin, with
        ' no shift.
        TmatrixCalA(0, 0, -Alpha)
        '
        ' 移動
        '
        ModelTrans(Npoint, XT, YT)
        ModelTrans(Npoint, VelXT, VelYT)
    End Sub
    ''' <summary>
    ''' Builds TransMat as translation(xs,ys) times rotation(zr degrees) in 3×3 homogeneous form, so
    ''' a point is rotated first and then shifted. For example, zr = -5 sends (1,0) to about
    ''' (0.9962,-0.0872).
    ''' </summary>
    Private Sub TmatrixCalA(ByVal xs As Single, ByVal ys As Single, ByVal zr As Single)
        Dim pxx(,), ppxx(,) As Single
        Dim i, j, k As Integer
        Dim b, s, t, st As Single
        ReDim TransMat(3, 3)
        ReDim pxx(3, 3), ppxx(3, 3)
        s = Pai / 180
        t = zr * s
        '
        ' 平行移動の逆行列
        '
        For i = 1 To 3
            pxx(i, i) = 1
        Next i
        pxx(1, 3) = xs
        pxx(2, 3) = ys
        '
        ' 回転行列
        '
        b = Math.Cos(t)
        ' s held the degree-to-radian factor until now and holds the sine from here on.
        s = Math.Sin(t)
        ppxx(1, 1) = b
        ppxx(1, 2) = -s
        ppxx(2, 1) = s
        ppxx(2, 2) = b
        ppxx(3, 3) = 1
        For i = 1 To 3
            For j = 1 To 3
                st = 0
                For k = 1 To 3
                    st = st + pxx(i, k) * ppxx(k, j)
                Next k
                TransMat(i, j) = st
            Next j
        Next i

    End Sub
    Private Sub TimConv(ByRef tima As String, ByVal rsec As Single)
        '
        ' 秒から時間への変換
        '
        Dim h, ms As Single
        ' Seconds are rounded up before the split, so they roll over into minutes. E.g. 3725.3 s
        ' gives h = 1, ms = 2 and rsec = 6.
        rsec = Math.Ceiling(rsec)
        h = Int(rsec / 3600)
        rsec = rsec - h * 3600
        ms = Int(rsec / 60)
        rsec = rsec - ms * 60
        ' Str gives non-negative numbers a leading space, so the result reads " 1h 2min 6s".
        tima = Str(h) + "h" + Str(ms) + "min" + Str(rsec) + "s"
    End Sub
    ''' <summary>
    ''' Subtracts seconds-of-day. When the calendar dates differ, exactly one day is added whatever
    ''' the real gap. For example, 23:59:50.000 to 00:00:05.500 on the next day gives 86405.5 -
    ''' 86390 = 15.5 s.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As Date, ByVal date2 As Date) As Single
        '
        ' 時間差
        '
        Dim t2 As Single
        '
        ' 日付の境界を超えている場合の判定
        '
        Dim t1, tday As Single
        If date1.Date <> date2.Date Then
            tday = 1.0 * 24 * 3600
        End If
        t1 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        t1 = t1 + 0.001 * date1.Millisecond
        t2 = tday + 3600 * date2.Hour + 60 * date2.Minute + date2.Second
        t2 = t2 + 0.001 * date2.Millisecond
        Return t2 - t1
    End Function
    Private Sub JWingCal3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tiis, dd, outt As String
        Dim timx As Single
        Dim g1 As System.Drawing.Graphics = _
                PictureBox1.CreateGraphics()
        Dim fnt As New System.Drawing.Font( _
            "ＭＳ ゴシック", 9)
        Dim b As System.Drawing.Brush = New System.Drawing.SolidBrush(Color.Black)

        ' Shows and repaints the form first, so the start text and labels appear before the
        ' calculation holds the UI thread.
        Me.Show()
        tiis = ""
        Call TimCal(0, tiis)
        dd = "計算開始   " + tiis
        g1.Clear(Color.White)
        g1.DrawString(dd, fnt, b, 1, 1)
        Label1.Text = "計算実施中！"
        Label2.Text = "しばらくお待ちください。"
        Me.Refresh()
        Call InitialSet()
        Call CalcExe()
        Call CalcExeF()

        dd = "計算半分終了  "
        Call TimCal(1, tiis)
        dd = dd + tiis
        g1.Clear(Color.White)
        g1.DrawString(dd, fnt, b, 1, 1)
        Dim ttb As Date
        ttb = Now
        ' Elapsed time since Timst, which ReqTime shows as the estimated time still needed for the
        ' second half.
        timx = TimeLap(Timst, ttb)
        Call ReqTime(0.5, 0.5, timx)
        ' Fills Pall, which PressCalc2 needs below.
        Call PressCalc(Pall, VelX, VelY, Press)
        If (Alpha <> 0) Then
            Call RotateBack()
        End If
        Call PressCalc2(Npoint, VelXT, VelYT, PressT)
        ' Forces in the wing plane use the rotated XT and YT, while those in the circle plane use
        ' X, Y and Press.
        Call ForceCalc(ForceX, ForceY, NNelem, PressT, XT, YT)
        Call ForceCalc(ForceXI, ForceYI, NNelem, Press, X, Y)
        ' The circle-plane stream comes in at Alpha, so that force is turned back by Alpha, as
        ' RotateBack turns the wing, into drag along the stream and lift across it.
        Dim ca As Single = Math.Cos(Pai * Alpha / 180), sa As Single = Math.Sin(Pai * Alpha / 180)
        Dim fxi As Single = ForceXI
        ForceXI = fxi * ca + ForceYI * sa
        ForceYI = ForceYI * ca - fxi * sa
        ForceLiftI = ForceStD()
        Try
            Call ResFile()
        Catch ex As Exception
            ' Fy could not be written, e.g. before any data file was saved or in a read-only folder.
            FileClose(Kfile)
            MsgBox("計算結果をファイルへ出力できません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            g1.Dispose()
            Me.Close()
            Exit Sub
        End Try
        ' The file is still open after ResFile, so the END line goes in before it is closed.
        Call TimCal(1, tiis)
        outt = "END   " + tiis
        WriteLine(Kfile, outt)
        FileClose(Kfile)
        dd = "計算完了  "
        Call TimCal(1, tiis)
        dd = dd + tiis
        g1.Clear(Color.White)
        g1.DrawString(dd, fnt, b, 1, 1)
        Label1.Text = "計算終了！"
        Label2.Text = "計算結果をファイルへ出力しました。"
        Label3.Text = outt

        dd = "計算が終了しました。"
        ' The closing message repeats the summary that ResFile built in CalcRes.
        dd += vbCrLf + CalcRes

        Me.BringToFront()

        MsgBox(dd, MsgBoxStyle.OkOnly, "計算確認")
        g1.Dispose()
        Me.Close()
    End Sub
End Class
