' Holds the shared state and routines for a two-dimensional mesh program: mesh nodes in X and Y,
' the element table NNelem with counts Npoint and Nelem, and view, mouse and file settings, all
' module-level globals that the routines read or rewrite directly. Mesh building works through
' caller-sized buffers: PointGene and PointGene2 lay points out in rows of ms+1, ElemGene and
' ElemGene2 number four-node quadrilaterals over those rows, and ElemMidPoint or ElemMidPoint2
' then turn them into eight-node elements with corners at positions 1, 3, 5 and 7, the form
' AreaCheck, ElemAdjust and ElemDelete2D work on. Drawing needs DrawScale or DrawScaleS first to
' set XYscale and Cfix; after that XYCalc2 maps world points to pixels and MouseCalc and
' MouseCalc2 map pixels back. Mesh data, options and the recent-file list go to text files through
' the VB runtime file calls, and DataFilePrint fills ArrText for PDoc_PrintPage, which pages
' through it with Kindex.
Option Explicit On

Module JWingCom

    ''' <summary>
    ''' Slot 0 holds the name UFileAddA is adding; slots 1 to 6 hold the list, most recent first,
    ''' that UseFileAIn and UseFileAOut read and write.
    ''' </summary>
    Public UFileA(6) As String
    Public UFileB(6) As String

    ''' <summary>
    ''' DirOpen is the folder prefix for the settings, list and debug files, joined with a
    ''' backslash.
    ''' </summary>
    Public DirOpen, CalcRes, Fspec As String
    Public Fm, Fy, Title As String
    Public Timst As Date
    ''' <summary>
    ''' Single, so angle steps built from it, such as 2*Pai/nb, carry Single precision only.
    ''' </summary>
    Public Const Pai As Single = 3.141593
    ''' <summary>
    ''' Lines waiting to be printed; DataFilePrint fills it and PDoc_PrintPage reads it page by
    ''' page.
    ''' </summary>
    Public ArrText As New ArrayList()

    Public TransMat(4, 4) As Single

    ''' <summary>
    ''' XYCalc2 maps world (XaxisMin, YaxisMin) to pixel (Xlower, Yupper); MouseCalc uses the same
    ''' two anchors to map back.
    ''' </summary>
    Public Xupper, Yupper As Single
    Public Xlower, Ylower As Single
    ''' <summary>
    ''' World range on screen; XaxisMax, YaxisMax and the minimums also bound the outer points
    ''' placed by PointGene3 and SideMesh2.
    ''' </summary>
    Public XaxisMin, YaxisMin As Single
    Public XaxisMax, YaxisMax As Single
    ''' <summary>
    ''' Pixels per world unit from DrawScale, applied together with Cfix by XYCalc2 and divided out
    ''' again by MouseCalc.
    ''' </summary>
    Public XYscale As Single
    ''' <summary>
    ''' One flag per element, above zero when the element is drawn and searched; Elem2DPrep sets all
    ''' to 1 and ElemSearch2 narrows them.
    ''' </summary>
    Public KdrawElem() As Integer
    Public VdispMax, VdispMin As Single
    Public VecMaxb As Single
    ''' <summary>
    ''' Xdraw and Ydraw hold polygon vertices 1 to 8 in pixels for PaintExe; XE and YE hold the
    ''' eight node coordinates of the element AreaCheck is testing.
    ''' </summary>
    Public Xdraw(8), Ydraw(8) As Single
    Public XE(8), YE(8) As Single
    Public KnumDisp, KE1, KE2, KnumSize As Integer
    Public KdispENum, KdispPNum As Integer

    ''' <summary>
    ''' Vertical to horizontal resolution ratio set by DrawScale; the Cfix &lt; 1 branch in
    ''' DrawScale, XYCalc2 and MouseCalc must stay matched so the mappings undo each other.
    ''' </summary>
    Public Cfix As Single
    Public Xlen As Single
    Public WingLen As Single
    Public InOut As Integer
    Public NCalS, NDisp As Integer
    Public KmouseElem, KmousePoint, KcomSide As Integer
    Public KdataChange, KdataBackup As Integer
    Public KdataChange1 As Integer
    ''' <summary>
    ''' KEInside(ie, np) is 1 when the side from position np to the next position of ie is shared
    ''' with another drawn element; OutSideCheck rebuilds it.
    ''' </summary>
    Public KEInside(,) As Integer
    Public KnewUFileA, KnewUFileB, KindPost As Integer
    ''' <summary>
    ''' Kindex is the next ArrText index to print, reset by DataFilePrint and advanced across pages
    ''' by PDoc_PrintPage.
    ''' </summary>
    Public Kfile, Kindex As Integer

    '翼型計算用
    Public X() As Single
    ''' <summary>
    ''' X and Y hold node coordinates 1 to Npoint; the loops here start at 1, so index 0 is not
    ''' used.
    ''' </summary>
    Public Y() As Single
    ''' <summary>
    ''' RC and the second circle's centre (XC2, YC2) come from the data file; CircleSet derives RC2
    ''' and ThetaS from them.
    ''' </summary>
    Public XC2, YC2, RC, RC2, ThetaS As Single
    Public Velocity, Alpha, Ganma, Rou As Single
    ''' <summary>
    ''' NNelem(ie, k) is the node at position k of element ie: four columns after DfileInput,
    ''' ElemGene or ElemGene2, eight after ElemMidPoint or ElemMidPoint2, with corners at 1, 3, 5, 7
    ''' and side midpoints between. KindSpace 2 makes CfileIn1 read XT and YT.
    ''' </summary>
    Public NX, KindSpace, Npoint, Nelem, NNelem(,) As Integer
    Public Potent1() As Single
    Public Potent2() As Single
    Public VelX() As Single
    Public VelY() As Single
    Public Press() As Single
    Public PressT() As Single
    Public VelXT() As Single
    Public VelYT() As Single
    ''' <summary>
    ''' Points read by CfileIn1; CircleMesh2, WingMesh and WingMesh2 read them in rows of ms+1 and
    ''' use the first point of each row.
    ''' </summary>
    Public XT() As Single
    Public YT() As Single
    ''' <summary>
    ''' Indices 1 and 2 hold the two drag corners in pixels until MouseCalc2 converts them in place
    ''' to world values, so DrawFocusRect must use them before that call and ElemSearch2 after it.
    ''' </summary>
    Public Xmouse() As Single
    Public Ymouse() As Single
    Public Tfp() As Single
    ''' <summary>
    ''' Nline is the number of lines held in ArrText.
    ''' </summary>
    Public Kvalue, Nline, KindSDraw As Integer
    Public Kscreen, KcontourPoint As Integer
    Public KnumSb As Integer
    ''' <summary>
    ''' Node number computed by SideMesh and SideMesh2 and carried in the data file.
    ''' </summary>
    Public KPressSet As Integer
    Public PressStd As Single
    Public Kcolorfill As Integer

    ''' <summary>
    ''' area receives twice the signed area of the triangle, positive when the three points run
    ''' counterclockwise; for (0,0), (1,0), (0,1) only x2*yb is non-zero, giving 1.
    ''' </summary>
    Public Sub AreaCalc(ByRef area As Single, x1 As Single, y1 As Single, x2 As Single, y2 As Single, xb As Single, yb As Single)
        area = x1 * y2 - y1 * x2 + x2 * yb - y2 * xb + xb * y1 - yb * x1
    End Sub

    ''' <summary>
    ''' Finds concave eight-node elements and reshapes them. For each element the four triangles of
    ''' three consecutive corners are tested in turn; the first clearly negative one gives the bent
    ''' corner k1 and the next corner k2. If the triangle n3, k1, k2 is clearly positive, the
    ''' element is split along the diagonal from k1; otherwise it is re-formed with the neighbour
    ''' holding corners k2 and n3, through ElemSearchS and ElemAdjust.
    ''' </summary>
    Public Sub AreaCheck()

        Dim newp(2) As Integer
        Dim newe(2) As Integer
        Dim ie2, ie3, k1, k2, ipl, ich, n3 As Integer
        Dim areaS3, areaS4, area As Single
        Dim Nelems, Npoints As Integer
        Dim s1, dstnc As Single

        Npoints = Npoint

        ' The end value Nelem is read once when the loop starts, so elements appended by a split
        ' are not checked again in this pass.
        For ie = 1 To Nelem
            For np = 1 To 8
                n3 = NNelem(ie, np)
                XE(np) = X(n3)
                YE(np) = Y(n3)
            Next np
            '上下の要素内の３角形の面積
            AreaCalc(areaS3, XE(1), YE(1), XE(3), YE(3), XE(5), YE(5))
            AreaCalc(areaS4, XE(5), YE(5), XE(7), YE(7), XE(1), YE(1))

            ' dstnc is 1% of the two triangles' absolute total, so only corners that turn the
            ' wrong way by more than that count as concave; for a unit square areaS3 = areaS4 = 1
            ' and dstnc = 0.02.
            s1 = Math.Abs(areaS3) + Math.Abs(areaS4)
            dstnc = 0.01 * s1
            ich = 0
            ' ip = 1, 3, 5, 7 give the triangles 1-3-5, 3-5-7, 5-7-1 and 7-1-3, wrapping past 7
            ' back to 1; the first and third reuse areaS3 and areaS4. The scan stops at the first
            ' negative one, with k1 its middle corner and k2 the corner after.
            For ip = 1 To 7 Step 2
                ie2 = ip + 2
                If ie2 > 7 Then
                    ie2 = 1
                End If
                ie3 = ie2 + 2
                If ie3 > 7 Then
                    ie3 = 1
                End If
                If ip = 1 Then
                    area = areaS3
                ElseIf ip = 5 Then
                    area = areaS4
                Else
                    AreaCalc(area, XE(ip), YE(ip), XE(ie2), YE(ie2), XE(ie3), YE(ie3))
                End If
                If area < -dstnc Then
                    ich = ich - 1
                    k1 = ie2
                    k2 = ie3
                    Exit For
                End If
            Next ip
            If ich < 0 Then
                '新しい３角形要素の作成
                n3 = k2 + 2
                If n3 > 8 Then
                    n3 = 1
                End If
                AreaCalc(area, XE(n3), YE(n3), XE(k1), YE(k1), XE(k2), YE(k2))
                If area > dstnc Then
                    ' ipl is the corner opposite k1, four positions further on with wrapping.
                    Select Case k1
                        Case 1
                            ipl = 5
                        Case 3
                            ipl = 7
                        Case 5
                            ipl = 1
                        Case 7
                            ipl = 3
                    End Select
                    Dim XP(3) As Single
                    Dim YP(3) As Single
                    ' The three new points lie at 1/4, 1/2 and 3/4 of the diagonal from k1 to ipl;
                    ' with k1 at (0,0) and ipl at (4,0) they are x = 1, 2 and 3.
                    XP(2) = 0.5 * (XE(k1) + XE(ipl))
                    YP(2) = 0.5 * (YE(k1) + YE(ipl))
                    XP(1) = 0.5 * (XE(k1) + XP(2))
                    YP(1) = 0.5 * (YE(k1) + YP(2))
                    XP(3) = 0.5 * (XE(ipl) + XP(2))
                    YP(3) = 0.5 * (YE(ipl) + YP(2))
                    Npoints = Npoint
                    Nelems = Nelem
                    ' ArraySpaceInc adds three point slots and one element row and raises Npoint
                    ' and Nelem, so Npoints and Nelems, taken just before, index the new slots:
                    ' points Npoints+1 to Npoints+3 and element Nelem.
                    ArraySpaceInc(Npoint, Nelem, NNelem, X, Y)
                    For i = 1 To 3
                        X(Npoints + i) = XP(i)
                        Y(Npoints + i) = YP(i)
                    Next i
                    ' The new element starts as a copy of ie. Below, ie's three positions after k1
                    ' take the diagonal points from the k1 end, and the copy's three positions
                    ' after ipl take them in reverse, so the two share the diagonal with its
                    ' midpoint as a corner. Example k1 = 3, ipl = 7: ie's positions 4, 5, 6 get
                    ' Npoints+1, +2, +3 and the copy's positions 8, 1, 2 get Npoints+3, +2, +1.
                    For ip = 1 To 8
                        NNelem(Nelem, ip) = NNelem(ie, ip)
                    Next
                    n3 = k1
                    For i = 1 To 3
                        n3 = n3 + 1
                        If n3 > 8 Then
                            n3 = 1
                        End If
                        NNelem(ie, n3) = Npoints + i
                    Next i
                    n3 = ipl
                    For i = 1 To 3
                        n3 = n3 + 1
                        If n3 > 8 Then
                            n3 = 1
                        End If
                        NNelem(Nelem, n3) = Npoints + 4 - i
                    Next i
                Else
                    ' Otherwise the corner positions k2 and n3 of ie are passed on, and
                    ' ElemSearchS looks up the other element that holds both of those nodes as corners.
                    newp(1) = k2
                    newp(2) = n3
                    ElemSearchS(ie, newp, Nelems, newe)
                    ' ElemAdjust relies on the neighbour number in Nelems and the positions in
                    ' newe that ElemSearchS just filled in, so the two calls stay in this order.
                    ElemAdjust(ie, newp, Nelems, newe)
                End If
            End If
        Next ie

    End Sub

    ''' <summary>
    ''' ReDim without Preserve clears an array, and ReDim Preserve can change only the last
    ''' dimension, so the table whose row count grows is copied out and back by hand. The counts
    ''' rise through ByRef, and the three new point slots and the new row start at zero.
    ''' </summary>
    Private Sub ArraySpaceInc(ByRef npb As Integer, ByRef neb As Integer, ByRef nnbuf(,) As Integer, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim mnb(,) As Integer
        Dim xbf(), ybf() As Single

        ReDim mnb(neb, 8)
        ReDim xbf(npb)
        ReDim ybf(npb)
        For ie = 1 To neb
            For np = 1 To 8
                mnb(ie, np) = nnbuf(ie, np)
            Next np
        Next ie
        For ip = 1 To npb
            xbf(ip) = xbuf(ip)
            ybf(ip) = ybuf(ip)
        Next ip
        ReDim nnbuf(neb + 1, 8)
        ReDim xbuf(npb + 3)
        ReDim ybuf(npb + 3)
        For ie = 1 To neb
            For np = 1 To 8
                nnbuf(ie, np) = mnb(ie, np)
            Next np
        Next ie
        For ip = 1 To npb
            xbuf(ip) = xbf(ip)
            ybuf(ip) = ybf(ip)
        Next ip
        npb = npb + 3
        neb = neb + 1

    End Sub

    ''' <summary>
    ''' Appends the midpoint of nodes i1 and i2 as node Npoint+1 and raises Npoint; X and Y must
    ''' already have that slot.
    ''' </summary>
    Private Sub AvePoint(ByVal i1 As Integer, ByVal i2 As Integer)
        Npoint = Npoint + 1
        X(Npoint) = 0.5 * (X(i1) + X(i2))
        Y(Npoint) = 0.5 * (Y(i1) + Y(i2))
    End Sub

    ''' <summary>
    ''' Bounding box of positions 1 to 4 of the drawn elements from k1 to k2. The first node found
    ''' seeds all four bounds, so when no element in range is drawn the ByRef bounds come back
    ''' unchanged.
    ''' </summary>
    Public Sub AxisCheck(ByVal k1 As Integer, k2 As Integer, ByRef xmin As Single, ByRef xmax As Single, ByRef ymin As Single, ByRef ymax As Single, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim kc As Integer
        Dim ipa As Integer

        kc = 0
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For np = 1 To 4
                    ipa = NNelem(ie, np)
                    If kc = 0 Then
                        kc = 1
                        xmin = xbuf(ipa)
                        xmax = xmin
                        ymin = ybuf(ipa)
                        ymax = ymin
                    Else
                        If xbuf(ipa) < xmin Then
                            xmin = xbuf(ipa)
                        ElseIf xbuf(ipa) > xmax Then
                            xmax = xbuf(ipa)
                        End If
                        If ybuf(ipa) < ymin Then
                            ymin = ybuf(ipa)
                        ElseIf ybuf(ipa) > ymax Then
                            ymax = ybuf(ipa)
                        End If
                    End If
                Next np
            End If
        Next ie

    End Sub

    ''' <summary>
    ''' Reads a result file: five string fields skipped, then Ganma, and when KindSpace is 2 two
    ''' more fields and Npoint lines of index, x, y into XT and YT, with the index ignored. Npoint
    ''' must already be set, since it sizes XT and YT and counts the loop.
    ''' </summary>
    Public Sub CfileIn1(ByVal fxx As String)

        Dim ss, s, s1, s2 As String

        ss = "" : s = ""
        s1 = "" : s2 = ""

        Dim nf As Integer = FreeFile()
        FileOpen(nf, fxx, OpenMode.Input)

        Input(nf, ss)
        Input(nf, s)
        Input(nf, s1)
        Input(nf, s2)
        Input(nf, ss)
        Input(nf, Ganma)

        If KindSpace = 2 Then
            Dim nn As Integer
            ReDim XT(Npoint)
            ReDim YT(Npoint)
            Input(nf, ss)
            Input(nf, ss)
            For ip = 1 To Npoint
                Input(nf, nn)
                Input(nf, XT(ip))
                Input(nf, YT(ip))
            Next ip
        End If
        FileClose(nf)

    End Sub

    ''' <summary>
    ''' Places nb points evenly on the circle, point ip at angle tb + (ip-1)*2*Pai/nb. n1 returns
    ''' -tb in steps, rounded by the assignment to Integer: nb = 32 and tb = -0.3 give a step of
    ''' 0.19635 and n1 = 1.53, so 2.
    ''' </summary>
    Public Sub CircleMesh(ByRef n1 As Integer, ByVal nb As Integer, ByVal tb As Single, ByVal xc As Single, ByVal yc As Single, ByVal rcb As Single, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim tdelta, t As Single

        tdelta = 2 * Pai / nb
        n1 = -tb / tdelta
        For ip = 1 To nb
            t = tb + (ip - 1) * tdelta
            xbuf(ip) = xc + rcb * Math.Cos(t)
            ybuf(ip) = yc + rcb * Math.Sin(t)
        Next ip

    End Sub

    ''' <summary>
    ''' Takes point ip from XT and YT at index (ms+1)*(ip-1)+1 instead of computing a circle, with
    ''' ms = nb/8 rounded; nb = 32 gives ms = 4 and indices 1, 6, 11 up to 156, which XT must hold.
    ''' n1 is set as in CircleMesh.
    ''' </summary>
    Public Sub CircleMesh2(ByRef n1 As Integer, ByVal nb As Integer, ByVal tb As Single, ByVal xc As Single, ByVal yc As Single, ByVal rcb As Single, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim ms, iss As Integer
        Dim tdelta As Single

        ms = nb / 8
        tdelta = 2 * Pai / nb
        n1 = -tb / tdelta
        For ip = 1 To nb
            iss = (ms + 1) * (ip - 1) + 1
            xbuf(ip) = XT(iss)
            ybuf(ip) = YT(iss)
        Next ip

    End Sub

    ''' <summary>
    ''' RC2 is the distance from (XC2, YC2) to (RC, 0), and ThetaS that point's angle seen from the
    ''' centre, taken by Atan and so within plus or minus Pai/2. Example RC = 1, XC2 = -0.1, YC2 =
    ''' 0.1: xx = 1.1, RC2 = 1.1045, ThetaS = -0.0907.
    ''' </summary>
    Public Sub CircleSet()

        Dim xx As Single

        xx = RC - XC2
        RC2 = Math.Sqrt(xx * xx + YC2 * YC2)
        ThetaS = Math.Atan(-YC2 / xx)

    End Sub

    ''' <summary>
    ''' Divides buf(3) + i*buf(4) by buf(1) + i*buf(2) into rbuf(1) + i*rbuf(2); (1+2i)/(1+i) gives
    ''' (1+2)/2 = 1.5 and (2-1)/2 = 0.5. On a zero denominator it zeroes the result, shows a message
    ''' and End stops the whole program, so the caller never continues.
    ''' </summary>
    Public Sub CompDiv(ByRef buf() As Single, ByRef rbuf() As Single)

        Dim bunbo As Single

        bunbo = buf(1) ^ 2 + buf(2) ^ 2

        If bunbo <> 0 Then
            rbuf(1) = (buf(1) * buf(3) + buf(2) * buf(4)) / bunbo
            rbuf(2) = (buf(1) * buf(4) - buf(2) * buf(3)) / bunbo
        Else
            rbuf(1) = 0.0 : rbuf(2) = 0.0
            Dim ss As String = "複素数の割り算で分母が0になりました！" + vbCrLf + _
                           "計算は中止します。"
            MsgBox(ss, MsgBoxStyle.OkOnly, "計算エラー")
            End
        End If

    End Sub

    Public Sub DataFilePrint(ByVal aa As String, fxx As String)

        ArrText.Clear()

        Try

            Kindex = 0
            Dim s As String
            Dim nf As Integer = FreeFile()

            FileOpen(nf, fxx, OpenMode.Input)

            Nline = 1
            ArrText.Add(aa)

            While Not EOF(nf)
                s = LineInput(nf)
                Nline = Nline + 1
                ArrText.Add(s)
            End While

            FileClose(nf)

            Dim PDoc As New System.Drawing.Printing.PrintDocument()
            AddHandler PDoc.PrintPage, AddressOf PDoc_PrintPage

            PDoc.Print()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' ix stays 0 when nothing changed; otherwise it holds the MsgBox result, and Yes also clears
    ''' KdataChange.
    ''' </summary>
    Public Sub DataStoreCheck(ByRef ix As Integer)

        ix = 0
        If KdataChange > 0 Then
            Dim ss As String = Fm + "ファイルが変更されていますが、保存なしでよいですか？"
            ix = MsgBox(ss, MsgBoxStyle.YesNo, "データ変更の警告")
            If ix = MsgBoxResult.Yes Then
                KdataChange = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Overwrites a fixed file in DirOpen with one line per index 1 to nx holding the index, buf1
    ''' and buf2, then calls Debugger.Break.
    ''' </summary>
    Public Sub Debug(ByVal nx As Integer, ByRef buf1() As Single, ByRef buf2() As Single)

        Dim nf, ix As Integer
        Dim fxx As String
        Dim ss As String

        fxx = DirOpen + "\JoukoWingDebug.dat"
        nf = FreeFile()
        FileOpen(nf, fxx, OpenMode.Output)

        ss = "変数番号、変数１、変数２"
        For ix = 1 To nx
            ss = Str(ix) + ",  " + Str(buf1(ix))
            ss = ss + ",  " + Str(buf2(ix))
            PrintLine(nf, ss)
        Next ix

        FileClose(nf)
        Debugger.Break()

    End Sub

    ''' <summary>
    ''' Reads the layout DfileOut writes, in which every value follows a label field that is read
    ''' into s and dropped. If the second field is not the expected tag, it shows a message, closes
    ''' the file and returns before any global is set. ii returns the file number. Element and node
    ''' lines start with their index, read into n1 and ignored, so rows are taken in file order.
    ''' </summary>
    Public Sub DfileInput(ByVal fxx As String, ByRef ii As Integer)

        Dim s As String = ""
        Dim ie, ip, n1 As Integer

        ii = FreeFile()
        FileOpen(ii, fxx, OpenMode.Input)

        Input(ii, s)
        Input(ii, s)
        If s <> "JoukoWing" Then
            s = "データファイルが違います！"
            MsgBox(s, MsgBoxStyle.OkOnly, "データエラー")
            FileClose(ii)
            Exit Sub
        End If
        Input(ii, Title)

        Input(ii, s)
        Input(ii, RC)
        Input(ii, s)
        Input(ii, XC2)
        Input(ii, s)
        Input(ii, YC2)

        Input(ii, s)
        Input(ii, NCalS)
        Input(ii, s)
        Input(ii, NX)
        Input(ii, s)
        Input(ii, Velocity)
        Input(ii, s)
        Input(ii, Alpha)
        Input(ii, s)
        Input(ii, KPressSet)
        Input(ii, s)
        Input(ii, PressStd)
        Input(ii, s)
        Input(ii, Rou)

        ' Two fields here: the section heading DfileOut writes alone on its line, and the label
        ' before the node count.
        Input(ii, s)
        Input(ii, s)
        Input(ii, Npoint)
        Input(ii, s)
        Input(ii, Nelem)

        ReDim X(Npoint)
        ReDim Y(Npoint)
        ' ReDim drops the previous mesh and gives only four columns, so code reading positions 5
        ' to 8 needs ElemMidPoint or ElemMidPoint2 to run first.
        ReDim NNelem(Nelem, 4)
        Input(ii, s)
        For ie = 1 To Nelem
            Input(ii, n1)
            For i = 1 To 4
                Input(ii, NNelem(ie, i))
            Next i
        Next ie

        Input(ii, s)
        For ip = 1 To Npoint
            Input(ii, n1)
            Input(ii, X(ip))
            Input(ii, Y(ip))
        Next ip

        FileClose(ii)

    End Sub

    ''' <summary>
    ''' WriteLine puts each label and value on one line with strings quoted, while element and node
    ''' lines built with Str and PrintLine are bare comma-separated numbers that Input in DfileInput
    ''' reads field by field. The order must match DfileInput, and only columns 1 to 4 of NNelem are
    ''' written.
    ''' </summary>
    Public Sub DfileOut(ByVal fxx As String)

        Dim ip, ie, nf As Integer
        Dim ss As String

        nf = FreeFile()
        FileOpen(nf, fxx, OpenMode.Output)

        WriteLine(nf, "プログラム名", "JoukoWing")
        WriteLine(nf, Title)
        WriteLine(nf, "基本円の半径a", RC)
        WriteLine(nf, "第２円中心のX座標", XC2)
        WriteLine(nf, "第２円中心のY座標", YC2)
        WriteLine(nf, "計算空間辺の長さ倍率", NCalS)
        WriteLine(nf, "計算空間辺の分割数", NX)
        WriteLine(nf, "一様流速", Velocity)
        WriteLine(nf, "流れ角度（°）", Alpha)
        WriteLine(nf, "入口中央の節点番号", KPressSet)
        WriteLine(nf, "入口中央の圧力", PressStd)
        WriteLine(nf, "密度", Rou)
        WriteLine(nf, "＜計算空間＞")
        WriteLine(nf, "節点数", Npoint)
        WriteLine(nf, "要素数", Nelem)
        WriteLine(nf, "要素データ (要素番号､4節点番号)")
        For ie = 1 To Nelem
            ss = Str(ie)
            For i = 1 To 4
                ss = ss + ",   " + Str(NNelem(ie, i))
            Next i
            PrintLine(nf, ss)
        Next ie

        WriteLine(nf, "節点データ（節点番号、Ｘ座標、Ｙ座標）")
        For ip = 1 To Npoint
            ss = Str(ip) + ",   " + Str(X(ip)) + ",   " + Str(Y(ip))
            PrintLine(nf, ss)
        Next ip

        FileClose(nf)

        ss = "データをファイルへ保存しました。"
        MsgBox(ss, , "ファイル保存完了")

    End Sub

    ''' <summary>
    ''' Writes a different tag, the node list and WingLen; DfileInput compares against its own tag
    ''' and so rejects this file.
    ''' </summary>
    Public Sub DfileOut2(ByVal fxx As String)

        Dim ip, nf As Integer
        Dim ss As String

        Try
            nf = FreeFile()
            FileOpen(nf, fxx, OpenMode.Output)

            WriteLine(nf, "プログラム名", "JoukoWingData")
            WriteLine(nf, Title)
            WriteLine(nf, "節点数", Npoint)

            ss = "節点データ（節点番号、Ｘ座標、Ｙ座標）"
            WriteLine(nf, ss)
            For ip = 1 To Npoint
                ss = Str(ip) + ",   " + Str(X(ip)) + ",   " + Str(Y(ip))
                PrintLine(nf, ss)
            Next ip

            WriteLine(nf, "翼弦長", WingLen)

            FileClose(nf)
        Catch ex As Exception
            ' The caller goes on to put the mesh back, so a file that cannot be written only
            ' gets a message.
            FileClose(nf)
            MsgBox("データをファイルへ保存できません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End Try

        ss = "データをファイルへ保存しました。"
        MsgBox(ss, , "ファイル保存完了")

    End Sub

    ''' <summary>
    ''' Orders the two corners so width and height are never negative, whatever the drag direction.
    ''' The values are still pixels here, so this draws before MouseCalc2 converts them; Single to
    ''' Integer conversion rounds.
    ''' </summary>
    Public Sub DrawFocusRect(ByRef gr As Graphics)

        Dim rc1 As Rectangle
        Dim p1, p2 As System.Drawing.Point

        If Xmouse(1) <= Xmouse(2) Then
            p1.X = Xmouse(1)
            p2.X = Xmouse(2)
        Else
            p1.X = Xmouse(2)
            p2.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            p1.Y = Ymouse(1)
            p2.Y = Ymouse(2)
        Else
            p1.Y = Ymouse(2)
            p2.Y = Ymouse(1)
        End If

        rc1.X = p1.X
        rc1.Y = p1.Y
        rc1.Width = p2.X - p1.X
        rc1.Height = p2.Y - p1.Y

        gr.DrawRectangle(Drawing.Pens.DarkGray, rc1)

    End Sub

    ''' <summary>
    ''' Draws the text in white one pixel left, right, up and down, then in purple at (xb, yb),
    ''' giving an outline that stands out on any fill. The font is created and disposed on each
    ''' call.
    ''' </summary>
    Public Sub DrawNodeVar(ByRef gr As Graphics, ByVal aa As String, ByVal xb As Single, ByVal yb As Single)

        Dim x1, y1 As Single
        Dim fn As New System.Drawing.Font("ＭＳ ゴシック", 10, System.Drawing.FontStyle.Bold)

        x1 = xb - 1 : y1 = yb
        gr.DrawString(aa, fn, Brushes.White, x1, y1)
        x1 = xb + 1
        gr.DrawString(aa, fn, Brushes.White, x1, y1)

        x1 = xb : y1 = yb - 1
        gr.DrawString(aa, fn, Brushes.White, x1, y1)
        y1 = yb + 1
        gr.DrawString(aa, fn, Brushes.White, x1, y1)

        gr.DrawString(aa, fn, Brushes.Purple, xb, yb)
        fn.Dispose()

    End Sub

    ''' <summary>
    ''' Starts from the square plus or minus 2*RC and widens it to cover the box of the circle of
    ''' radius RC2 about (XC2, YC2), so CircleSet must run first. With RC = 1 and that circle at
    ''' radius 1.1045 about (-0.1, 0.1), every bound stays inside 2 and the range is unchanged.
    ''' </summary>
    Public Sub DrawPrep1(ByRef xmin As Single, ByRef xmax As Single, ByRef ymin As Single, ByRef ymax As Single)

        Dim xss, yss As Single

        xmax = 2.0 * RC : xmin = -2.0 * RC
        ymax = xmax : ymin = xmin

        xss = XC2 + RC2 : yss = XC2 - RC2
        If xss > xmax Then
            xmax = xss
        End If
        If yss < xmin Then
            xmin = yss
        End If

        xss = YC2 + RC2 : yss = YC2 - RC2
        If xss > ymax Then
            ymax = xss
        End If
        If yss < ymin Then
            ymin = yss
        End If

    End Sub

    ''' <summary>
    ''' XYscale is the smaller of the x and y fits, so the whole range fits in xlen by ylen pixels.
    ''' Cfix divides the y fit when below 1 and multiplies the x fit otherwise, matching XYCalc2.
    ''' Example xlen 400, ylen 300, both spans 4, Cfix 1: zx = 100, zy = 75, XYscale = 75. A zero
    ''' span takes the other axis's fit, and two zero spans leave 0.
    ''' </summary>
    Public Sub DrawScale(ByVal dpixb As Single, ByVal dpiyb As Single, ByVal xlen As Single, ByVal ylen As Single, ByVal xmin As Single, ByVal xmax As Single, ByVal ymin As Single, ByVal ymax As Single)

        Dim zx, zy, xx, xy As Single

        Cfix = dpiyb / dpixb

        xx = xmax - xmin
        xy = ymax - ymin
        If Cfix < 1 Then
            If xx <> 0.0 Then
                zx = xlen / xx
            End If
            If xy <> 0.0 Then
                zy = ylen / xy / Cfix
            End If
        Else
            If xx <> 0.0 Then
                zx = Cfix * xlen / xx
            End If
            If xy <> 0.0 Then
                zy = ylen / xy
            End If
        End If

        If xx = 0.0 Then
            XYscale = zy : Exit Sub
        ElseIf xy = 0.0 Then
            XYscale = zx : Exit Sub
        End If


        If zy < zx Then
            XYscale = zy
        Else
            XYscale = zx
        End If

    End Sub

    ''' <summary>
    ''' Same steps as DrawScale, writing the same Cfix and XYscale, so both give equal results for
    ''' equal input.
    ''' </summary>
    Public Sub DrawScaleS(ByVal dpixb As Single, ByVal dpiyb As Single, ByVal xlen As Single, ByVal ylen As Single, ByVal xmin As Single, ByVal xmax As Single, ByVal ymin As Single, ByVal ymax As Single)

        Dim zx, zy, xx, xy As Single

        Cfix = dpiyb / dpixb

        xx = xmax - xmin
        xy = ymax - ymin
        If Cfix < 1 Then
            If xx <> 0.0 Then
                zx = xlen / xx
            End If
            If xy <> 0.0 Then
                zy = ylen / xy / Cfix
            End If
        Else
            If xx <> 0.0 Then
                zx = Cfix * xlen / xx
            End If
            If xy <> 0.0 Then
                zy = ylen / xy
            End If
        End If

        If xx = 0.0 Then
            XYscale = zy : Exit Sub
        ElseIf xy = 0.0 Then
            XYscale = zx : Exit Sub
        End If


        If zy < zx Then
            XYscale = zy
        Else
            XYscale = zx
        End If

    End Sub

    ''' <summary>
    ''' Marks every element as drawn, with range 1 to Nelem, numbering on and size 8. It must run
    ''' after Nelem is final, since KdrawElem is sized here and ElemSearch2, OutSideCheck and the
    ''' draw routines index it.
    ''' </summary>
    Public Sub Elem2DPrep()

        ReDim KdrawElem(Nelem)
        KE1 = 1 : KE2 = Nelem
        KnumDisp = 1 : KnumSize = 8
        For ie = KE1 To KE2
            KdrawElem(ie) = 1
        Next ie

    End Sub

    ''' <summary>
    ''' Re-forms ie and its neighbour neb, which hold the same two corner nodes at positions
    ''' k1buf(1), k1buf(2) of ie and k2buf(1), k2buf(2) of neb, by moving node numbers between slots
    ''' and then moving one reused midside node onto its new side. Corner positions are odd, midside
    ''' positions even, and each wrap check keeps an offset within 1 to 8.
    ''' </summary>
    Private Sub ElemAdjust(ByVal ie As Integer, ByRef k1buf() As Integer, ByVal neb As Integer, ByRef k2buf() As Integer)

        Dim np(2) As Integer
        Dim n1, n2 As Integer
        Dim np1, nc1, nc2, nc3 As Integer

        For i = 1 To 2
            np(i) = NNelem(ie, k1buf(i))
        Next i
        ' np1 is the corner two positions before k2buf(2) in neb, with 1 wrapping back to 7; ie's
        ' corner k1buf(1) takes that node.
        np1 = k2buf(2) - 2
        If np1 < 1 Then
            np1 = 7
        End If
        NNelem(ie, k1buf(1)) = NNelem(neb, np1)

        ' ie's midside after k1buf(1) takes neb's midside after that corner; its old node nc2 is
        ' kept for reuse below.
        n2 = NNelem(neb, np1 + 1)
        nc2 = NNelem(ie, k1buf(1) + 1)
        NNelem(ie, k1buf(1) + 1) = n2

        ' Position before k1buf(1), with 1 wrapping to 8: its old midside nc1 is saved and
        ' replaced by nc2, and the corner before it gives nc3.
        np1 = k1buf(1) - 1
        If np1 < 1 Then
            np1 = 8
        End If
        nc1 = NNelem(ie, np1)
        NNelem(ie, np1) = nc2

        np1 = np1 - 1
        nc3 = NNelem(ie, np1)

        ' neb's slot k2buf(2) and the one after take nc3 and nc1 from ie, and the midside before
        ' k2buf(2) takes nc2, so nc2 is now listed in both elements.
        NNelem(neb, k2buf(2)) = nc3
        NNelem(neb, k2buf(2) + 1) = nc1

        np1 = k2buf(2) - 1
        If np1 < 1 Then
            np1 = 8
        End If
        NNelem(neb, np1) = nc2

        ' n1 is the corner before nc2 in neb and nc3 the corner after, so nc2 moves to halfway
        ' along its new side.
        n1 = NNelem(neb, np1 - 1)
        X(nc2) = 0.5 * (X(n1) + X(nc3))
        Y(nc2) = 0.5 * (Y(n1) + Y(nc3))

    End Sub

    ''' <summary>
    ''' Removes element keb and every point no other element uses, then renumbers. ipd first marks
    ''' used points and is then reused to list old numbers in new order, which works because ick
    ''' never exceeds ip, so no entry is overwritten before it is read; ipd2 maps old to new.
    ''' Example: five points with point 3 used only by keb give 1, 2, 4, 5 becoming 1, 2, 3, 4. The
    ''' arrays keep their length; only Npoint and Nelem shrink.
    ''' </summary>
    Private Sub ElemDelete2D(ByVal keb As Integer)

        Dim ipd(), ipd2(), ied(), ick As Integer
        Dim xbuf(), ybuf() As Single
        Dim n1 As Integer

        ReDim ipd(Npoint)
        ReDim ipd2(Npoint)
        ReDim ied(Nelem)
        ReDim xbuf(Npoint)
        ReDim ybuf(Npoint)

        For ip = 1 To Npoint
            xbuf(ip) = X(ip)
            ybuf(ip) = Y(ip)
        Next ip

        For ie = 1 To Nelem
            If ie <> keb Then
                For np2 = 1 To 8
                    n1 = NNelem(ie, np2)
                    ipd(n1) = 1
                Next np2
            End If
        Next ie

        ick = 0
        For ip = 1 To Npoint
            If ipd(ip) > 0 Then
                ick = ick + 1
                ipd2(ip) = ick
                ipd(ick) = ip
            End If
        Next ip
        Npoint = ick

        For ip = 1 To Npoint
            X(ip) = xbuf(ipd(ip))
            Y(ip) = ybuf(ipd(ip))
        Next ip

        ick = 0
        For ie = 1 To Nelem
            If ie <> keb Then
                ick = ick + 1
                For np2 = 1 To 8
                    n1 = NNelem(ie, np2)
                    NNelem(ick, np2) = ipd2(n1)
                Next np2
            End If
        Next ie
        Nelem = ick

    End Sub

    ''' <summary>
    ''' Numbers nb*ms quadrilaterals over nb rows of ms+1 points, row i holding (i-1)*(ms+1)+1 to
    ''' i*(ms+1) as PointGene lays them out; element (i, j) is number (i-1)*ms+j. Each takes points
    ''' j and j+1 of row i, then j+1 and j of the next row, so all turn the same way, and the last
    ''' row pairs with row 1 through j2 = 0. Example nb = 3, ms = 2: the first element is 1, 2, 5, 4
    ''' and the last 8, 9, 3, 2.
    ''' </summary>
    Public Sub ElemGene(ByVal nb As Integer, ByVal ms As Integer, ByRef nnbuf(,) As Integer)

        Dim j1, j2 As Integer
        Dim ipc As Integer

        ipc = 0
        For i = 1 To nb
            j1 = (i - 1) * (ms + 1) : If i < nb Then
                j2 = j1 + ms + 1
            Else
                j2 = 0
            End If
            For j = 1 To ms
                ipc = ipc + 1
                nnbuf(ipc, 1) = j1 + j
                nnbuf(ipc, 2) = j1 + j + 1
                nnbuf(ipc, 3) = j2 + j + 1
                nnbuf(ipc, 4) = j2 + j
            Next j
        Next i

    End Sub

    ''' <summary>
    ''' Builds three blocks of four-node elements: n = 3*NX-2*meshR rows by ms over the n+1 rows of
    ''' PointGene2, without closing the ring, and then two groups of ms strips of meshR elements on
    ''' the points PointGene3 appends, joined to the first and the last grid row. Example NX = 8,
    ''' meshR = 2, ms = 4: n = 20 gives 80 grid elements on points 1 to 105, then 8 and 8 more on
    ''' points from 106.
    ''' </summary>
    Public Sub ElemGene2(ByVal meshR As Integer, ByVal ms As Integer, ByRef nnbuf(,) As Integer)

        Dim i, j1, j2, j As Integer
        Dim n, n2, ipc As Integer

        n = 3 * NX - 2 * meshR
        ipc = 0
        For i = 1 To n
            j1 = (i - 1) * (ms + 1)
            j2 = j1 + ms + 1
            For j = 1 To ms
                ipc = ipc + 1
                nnbuf(ipc, 1) = j1 + j
                nnbuf(ipc, 2) = j1 + j + 1
                nnbuf(ipc, 3) = j2 + j + 1
                nnbuf(ipc, 4) = j2 + j
            Next j
        Next i

        ' j1 is the number before the first appended point. In strip i the first element's inner
        ' side is points i and i+1 of grid row 1, and the rest use appended rows i and i+1 of
        ' meshR points each; in the example strip 1, k = 1 gives 1, 106, 108, 2.
        j1 = (ms + 1) * (n + 1)
        For i = 1 To ms
            j2 = j1 + (i - 1) * meshR
            j = j2 + meshR
            For k = 1 To meshR
                ipc = ipc + 1
                If k = 1 Then
                    nnbuf(ipc, 1) = i
                Else
                    nnbuf(ipc, 1) = j2 + k - 1
                End If
                nnbuf(ipc, 2) = j2 + k
                nnbuf(ipc, 3) = j + k
                If k = 1 Then
                    nnbuf(ipc, 4) = i + 1
                Else
                    nnbuf(ipc, 4) = j + k - 1
                End If
            Next k
        Next i

        ' n2 is the number before the second appended group and j1 now the number before the last
        ' grid row. Strip 1 closes onto the first appended row rather than a row of its own group:
        ' in the example strip 1, k = 1 gives 102, 116, 106, 101.
        n2 = j1 + (ms + 1) * meshR
        j1 = (ms + 1) * n
        For i = 1 To ms
            j2 = n2 + (i - 1) * meshR
            j = j2 - meshR
            For k = 1 To meshR
                ipc = ipc + 1
                If k = 1 Then
                    nnbuf(ipc, 1) = j1 + i + 1
                Else
                    nnbuf(ipc, 1) = j2 + k - 1
                End If
                nnbuf(ipc, 2) = j2 + k
                If i = 1 Then
                    nnbuf(ipc, 3) = j1 + ms + k + 1
                    If k = 1 Then
                        nnbuf(ipc, 4) = j1 + 1
                    Else
                        nnbuf(ipc, 4) = j1 + ms + k
                    End If
                Else
                    nnbuf(ipc, 3) = j + k
                    If k = 1 Then
                        nnbuf(ipc, 4) = j1 + i
                    Else
                        nnbuf(ipc, 4) = j + k - 1
                    End If
                End If
            Next k
        Next i

    End Sub

    ''' <summary>
    ''' Gives ElemGene's ring mesh eight-node form. Old corners move to positions 1, 3, 5, 7, and
    ''' side midpoints are appended after npb, 2*ms+1 per row: ms along the row, ms across to the
    ''' next row, and one for the last element's far side. Position 6 reads the next row's along-row
    ''' points, and the last row wraps to row 1's through jp2 = npb. Example ms = 2: row 1's new
    ''' points are npb+1 to npb+5.
    ''' </summary>
    Public Sub ElemMidPoint(ByVal nb As Integer, ByVal ms As Integer, ByRef npb As Integer, ByVal neb As Integer, ByRef nnbuf(,) As Integer, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim n1, ns, ip1, ie, jp1, jps, jp2, np1 As Integer
        Dim ips(2), ipc As Integer
        Dim xb(2), yb(2) As Single
        Dim mnb(,) As Integer
        Dim xbf(), ybf() As Single
        Dim ms1, k2 As Integer

        ReDim mnb(neb, 4)
        ReDim xbf(npb)
        ReDim ybf(npb)
        For ie = 1 To neb
            For np = 1 To 4
                mnb(ie, np) = nnbuf(ie, np)
            Next np
        Next ie
        For ip = 1 To npb
            xbf(ip) = xbuf(ip)
            ybf(ip) = ybuf(ip)
        Next ip

        ReDim nnbuf(neb, 8)
        For ie = 1 To neb
            For np = 1 To 4
                np1 = 2 * np - 1
                nnbuf(ie, np1) = mnb(ie, np)
            Next np
        Next ie

        ' k2 is nb*(ms+1) old points plus nb*(2*ms+1) new ones, so the arrays fit exactly when npb
        ' is nb*(ms+1) on entry.
        k2 = nb * (2 * ms + 1 + (ms + 1))
        ReDim xbuf(k2)
        ReDim ybuf(k2)
        For ip = 1 To npb
            xbuf(ip) = xbf(ip)
            ybuf(ip) = ybf(ip)
        Next ip

        ms1 = ms + ms + 1

        jp1 = npb
        For i = 1 To nb
            n1 = ms * (i - 1)
            jps = npb + ms1 * (i - 1)
            ipc = jps + ms
            If i < nb Then
                jp2 = ipc + ms + 1
            Else
                jp2 = npb
            End If
            'Ｘ方向
            For j = 1 To ms
                ns = n1 + j
                For np = 1 To 2
                    ip1 = mnb(ns, np)
                    xb(np) = xbf(ip1)
                    yb(np) = ybf(ip1)
                Next np
                jp1 = jp1 + 1
                xbuf(jp1) = 0.5 * (xb(1) + xb(2))
                ybuf(jp1) = 0.5 * (yb(1) + yb(2))
            Next j
            'Ａ軸方向
            For j = 1 To ms
                ns = n1 + j
                For np = 1 To 2
                    If np = 1 Then
                        ip1 = mnb(ns, 1)
                    Else
                        ip1 = mnb(ns, 4)
                    End If
                    xb(np) = xbf(ip1)
                    yb(np) = ybf(ip1)
                Next np
                jp1 = jp1 + 1
                xbuf(jp1) = 0.5 * (xb(1) + xb(2))
                ybuf(jp1) = 0.5 * (yb(1) + yb(2))
            Next j

            For np = 1 To 2
                If np = 1 Then
                    ip1 = mnb(ns, 2)
                Else
                    ip1 = mnb(ns, 3)
                End If
                xb(np) = xbf(ip1)
                yb(np) = ybf(ip1)
            Next np
            jp1 = jp1 + 1
            xbuf(jp1) = 0.5 * (xb(1) + xb(2))
            ybuf(jp1) = 0.5 * (yb(1) + yb(2))

            For j = 1 To ms
                ns = n1 + j
                nnbuf(ns, 2) = jps + j
                nnbuf(ns, 4) = ipc + j + 1
                nnbuf(ns, 6) = jp2 + j
                nnbuf(ns, 8) = ipc + j
            Next j

        Next i

        npb = jp1

    End Sub

    ''' <summary>
    ''' Gives any four-node mesh eight-node form. Each element appends the midpoints of its four
    ''' sides at positions 2, 4, 6, 8, so a side shared by two elements first gets two copies; their
    ''' coordinates are bitwise equal, since 0.5*(a+b) and 0.5*(b+a) give the same float. The
    ''' pairwise scan records for a later point the first earlier index with identical coordinates,
    ''' unrecorded points are renumbered in order through ipc, and references to a recorded point go
    ''' to its earlier match's new number. The cost grows with the square of the point count.
    ''' </summary>
    Public Sub ElemMidPoint2(ByRef npb As Integer, ByVal neb As Integer, ByRef nnbuf(,) As Integer, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim jp1, np1, ie, ip1, ip2 As Integer
        Dim np, nc, n1 As Integer
        Dim xb(), yb() As Single
        Dim ick() As Integer
        Dim ipc() As Integer
        Dim mnb(,) As Integer

        ReDim mnb(neb, 4)
        For ie = 1 To neb
            For np = 1 To 4
                mnb(ie, np) = nnbuf(ie, np)
            Next np
        Next ie

        ReDim nnbuf(neb, 8)
        For ie = 1 To neb
            For np = 1 To 4
                nc = 2 * np - 1
                nnbuf(ie, nc) = mnb(ie, np) : Next np
        Next ie

        n1 = npb + neb * 4
        ReDim xb(n1)
        ReDim yb(n1)
        For ip = 1 To npb
            xb(ip) = xbuf(ip) : yb(ip) = ybuf(ip)
        Next ip

        np1 = npb
        For ie = 1 To neb
            For np = 1 To 4
                ip1 = nnbuf(ie, 2 * np - 1)
                nc = 2 * np + 1
                If nc > 8 Then
                    nc = 1
                End If
                ip2 = nnbuf(ie, nc)
                np1 = np1 + 1
                xb(np1) = 0.5 * (xb(ip1) + xb(ip2))
                yb(np1) = 0.5 * (yb(ip1) + yb(ip2))
                nnbuf(ie, 2 * np) = np1
            Next
        Next ie

        ReDim ick(np1)
        ReDim ipc(np1)

        For i = 1 To np1 - 1
            For n1 = i + 1 To np1
                If xb(i) = xb(n1) And yb(i) = yb(n1) Then
                    ick(n1) = i : Exit For
                End If
            Next
        Next

        jp1 = 0
        For i = 1 To np1
            If ick(i) = 0 Then
                jp1 = jp1 + 1
                ipc(i) = jp1
                xb(jp1) = xb(i) : yb(jp1) = yb(i)
            End If
        Next

        npb = jp1
        ReDim xbuf(npb)
        ReDim ybuf(npb)
        For ip = 1 To npb
            xbuf(ip) = xb(ip) : ybuf(ip) = yb(ip)
        Next

        For ie = 1 To neb
            For np = 1 To 8
                n1 = nnbuf(ie, np)
                If ick(n1) > 0 Then
                    nnbuf(ie, np) = ipc(ick(n1))
                Else
                    nnbuf(ie, np) = ipc(n1)
                End If
            Next np
        Next ie

    End Sub

    ''' <summary>
    ''' Narrows the drawn set to elements whose positions 1 to 4 all lie in the dragged box, after
    ''' MouseCalc2 has made the corners world values: Xmouse(1) &lt;= x &lt;= Xmouse(2) and
    ''' Ymouse(2) &lt;= y &lt;= Ymouse(1), the order a drag from upper left to lower right gives,
    ''' since screen y grows downward. Elements not drawn before stay hidden. k1 and k2 return the
    ''' lowest and highest kept element; if none is kept k1 is 0 and the flags come back from the
    ''' copy in neb.
    ''' </summary>
    Public Sub ElemSearch2(ByRef k1 As Integer, ByRef k2 As Integer, ByRef xdb() As Single, ByRef ydb() As Single)

        Dim ipa As Integer
        Dim ib As Integer
        Dim kb1, kb2 As Integer
        Dim xa, ya As Single
        Dim neb() As Integer

        ReDim neb(Nelem)
        ib = 0
        For ie = 1 To Nelem
            neb(ie) = KdrawElem(ie)
            If KdrawElem(ie) > 0 Then
                For np = 1 To 4
                    ipa = NNelem(ie, np)
                    xa = xdb(ipa) - Xmouse(1)
                    ya = xdb(ipa) - Xmouse(2)
                    If xa >= 0.0 And ya <= 0.0 Then
                        xa = ydb(ipa) - Ymouse(2)
                        ya = ydb(ipa) - Ymouse(1)
                    Else
                        KdrawElem(ie) = 0
                        GoTo LL1
                    End If
                    If xa >= 0.0 And ya <= 0.0 Then
                    Else
                        KdrawElem(ie) = 0
                        GoTo LL1
                    End If
                Next np
                KdrawElem(ie) = 1
                If ib = 0 Then
                    ib = 1 : kb1 = ie : kb2 = ie
                Else
                    If ie < kb1 Then
                        kb1 = ie
                    Else
                        If ie > kb2 Then
                            kb2 = ie
                        End If
                    End If
                End If
            End If
' Reached by GoTo as soon as one node lies outside the box, so that element is dropped and the
' range is not updated.
LL1:
        Next ie

        k1 = kb1
        k2 = kb2
        If k1 = 0 Then
            For ie = 1 To Nelem
                KdrawElem(ie) = neb(ie)
            Next ie
        End If

    End Sub

    ''' <summary>
    ''' Finds the first element other than ie, scanning from 1, whose corner positions 1, 3, 5, 7
    ''' hold both nodes at positions k1buf(1) and k1buf(2) of element ie. It returns that element
    ''' in neb and their corner positions within it in k2buf. If nothing matches, neb and k2buf
    ''' keep their incoming values.
    ''' </summary>
    Private Sub ElemSearchS(ByVal ie As Integer, ByRef k1buf() As Integer, ByRef neb As Integer, ByRef k2buf() As Integer)

        Dim ipe(2) As Integer
        Dim ick, n1 As Integer

        For i = 1 To 2
            ipe(i) = NNelem(ie, k1buf(i))
        Next i

        For ie1 = 1 To Nelem
            ick = 0
            For np = 1 To 7 Step 2
                n1 = NNelem(ie1, np)
                For i = 1 To 2
                    If n1 = ipe(i) Then : ick = ick + 1 : End If
                Next i
            Next np
            ' ie1 <> ie keeps ie itself from matching, as it always holds both nodes.
            If ick = 2 And ie1 <> ie Then
                neb = ie1 : Exit For
            End If
        Next ie1

        For np = 1 To 7 Step 2
            n1 = NNelem(neb, np)
            For i = 1 To 2
                If n1 = ipe(i) Then
                    k2buf(i) = np
                End If
            Next i
        Next np

    End Sub

    ''' <summary>
    ''' Cuts at the first period after the last folder separator, so a.b.dat gives a, and a period
    ''' in a folder name is kept.
    ''' </summary>
    Public Sub FileName(ByVal fxx As String, ByRef fxb As String)

        Dim i As Integer

        ' Replace turns each backslash into a slash without moving any character, so InStrRev
        ' finds the last separator of either kind, or 0 when there is none, and the period search
        ' starts just after it.
        i = InStr(InStrRev(Replace(fxx, "\", "/"), "/") + 1, fxx, ".")
        If i > 0 Then
            fxb = Left(fxx, i - 1)
        Else
            fxb = fxx
        End If

    End Sub

    ''' <summary>
    ''' Inverts XYCalc2 for one point, turning pixel (xa, ya) into world (xb, yb) with the same Cfix
    ''' branch so the scale lands on the same axis. Example XYscale 75, Cfix 1, Xlower 10, XaxisMin
    ''' -2: xa = 160 gives 150/75 - 2 = 0.
    ''' </summary>
    Public Sub MouseCalc(ByVal xa As Single, ByRef xb As Single, ByVal ya As Single, ByRef yb As Single)

        Dim xx, yy As Single
        Dim x1, y1 As Single

        If Cfix < 1 Then
            xx = xa - Xlower
            x1 = xx / XYscale + XaxisMin
            yy = Yupper - ya
            y1 = yy / XYscale / Cfix + YaxisMin
        Else
            xx = xa - Xlower
            x1 = Cfix * xx / XYscale + XaxisMin
            yy = Yupper - ya
            y1 = yy / XYscale + YaxisMin
        End If

        xb = x1
        yb = y1

    End Sub

    ''' <summary>
    ''' Applies the MouseCalc formula to both drag corners in place, so Xmouse and Ymouse hold world
    ''' values afterwards; a second call would convert them again.
    ''' </summary>
    Public Sub MouseCalc2()

        Dim xa, ya, xb, yb, xx, yy As Single

        For i = 1 To 2
            xa = Xmouse(i)
            ya = Ymouse(i)
            If Cfix < 1 Then
                xx = xa - Xlower
                xb = xx / XYscale + XaxisMin
                yy = Yupper - ya
                yb = yy / XYscale / Cfix + YaxisMin
            Else
                xx = xa - Xlower
                xb = Cfix * xx / XYscale + XaxisMin
                yy = Yupper - ya
                yb = yy / XYscale + YaxisMin
            End If
            Xmouse(i) = xb
            Ymouse(i) = yb
        Next i

    End Sub

    ''' <summary>
    ''' kp returns the node nearest (xb, yb) among positions 1 to 4 of the drawn elements k1 to k2,
    ''' by squared distance; ich keeps a node shared by several elements from being tested twice. kp
    ''' = 0 in the test seeds xchk with the first distance, a tie keeps the node found first, and kp
    ''' stays 0 when no element in range is drawn.
    ''' </summary>
    Public Sub MousePointSearch(ByVal k1 As Integer, ByVal k2 As Integer, ByRef kp As Integer, ByVal xb As Single, ByVal yb As Single, ByRef xdb() As Single, ByRef ydb() As Single)

        Dim ipc As Integer
        Dim xa, ya, dd, xchk As Single
        Dim ich() As Integer

        ReDim ich(Npoint)
        kp = 0
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For np = 1 To 4
                    ipc = NNelem(ie, np)
                    If ich(ipc) = 0 Then
                        ich(ipc) = 1
                        xa = xdb(ipc) - xb
                        ya = ydb(ipc) - yb
                        dd = xa * xa + ya * ya
                        If kp = 0 Or dd < xchk Then
                            kp = ipc : xchk = dd
                        End If
                    End If
                Next np
            End If
        Next ie

    End Sub

    ''' <summary>
    ''' True when the box holds a number; otherwise a message names the field by its label.
    ''' </summary>
    Public Function NumCheck(ByVal tb As TextBox, ByVal lb As Label) As Boolean
        If IsNumeric(tb.Text) Then Return True
        MsgBox(lb.Text + "に数値を入力してください！", MsgBoxStyle.OkOnly, "入力エラー")
        Return False
    End Function

    ''' <summary>
    ''' Reads the three option values in the order OptFileOut writes them. A missing or short file
    ''' is passed over by the empty Catch, leaving values not yet read as they were; n1 becomes 1
    ''' only once FileOpen succeeds, so the file is closed only when it was opened.
    ''' </summary>
    Public Sub OptFileIn()

        Dim n1 As Integer
        Dim nf As Integer
        Dim fxx As String

        Try
            nf = FreeFile()
            fxx = DirOpen + "\JWingMenu.tmp"

            FileOpen(nf, fxx, OpenMode.Input)
            n1 = 1

            Input(nf, KdataBackup)
            Input(nf, Kscreen)
            Input(nf, KcomSide)

        Catch
        End Try

        If n1 > 0 Then FileClose(nf)

    End Sub

    ''' <summary>
    ''' Overwrites the option file with the three values, one per line, in the order OptFileIn reads
    ''' them.
    ''' </summary>
    Public Sub OptFileOut()

        Dim nf As Integer
        Dim fxx As String

        nf = FreeFile()
        fxx = DirOpen + "\JWingMenu.tmp"
        FileOpen(nf, fxx, OpenMode.Output)

        WriteLine(nf, KdataBackup)
        WriteLine(nf, Kscreen)
        WriteLine(nf, KcomSide)

        FileClose(nf)

    End Sub

    ''' <summary>
    ''' Draws only the outer sides of the drawn elements in range: OutSideCheck first marks each
    ''' side two drawn elements share, and every unmarked side from position ipp to the next, 4
    ''' wrapping to 1, is drawn in black once XYCalc2 has turned both ends into pixels.
    ''' </summary>
    Public Sub OutlineDraw(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer, ByRef xdb() As Single, ByRef ydb() As Single)

        Dim xa, ya, xb, yb As Single
        Dim ip, ipp2 As Integer

        OutSideCheck()

        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For ipp = 1 To 4
                    If KEInside(ie, ipp) = 0 Then
                        ip = NNelem(ie, ipp)
                        xa = xdb(ip) : ya = ydb(ip)
                        XYCalc2(xa, ya)

                        ipp2 = ipp + 1
                        If ipp2 > 4 Then
                            ipp2 = 1
                        End If
                        ip = NNelem(ie, ipp2)
                        xb = xdb(ip) : yb = ydb(ip)
                        XYCalc2(xb, yb)
                        gr.DrawLine(Pens.Black, xa, ya, xb, yb)
                    End If
                Next ipp
            End If
        Next ie

    End Sub

    ''' <summary>
    ''' Side np of ie runs from position np to np+1, 4 wrapping to 1, and counts as inner when
    ''' another drawn element holds the same two nodes in the opposite order, which is how two
    ''' neighbours turning the same way list a shared side. Each pair is tested once with iee &gt;
    ''' ie and both sides are marked. The ReDim clears earlier marks, and the cost grows with the
    ''' square of Nelem.
    ''' </summary>
    Public Sub OutSideCheck()

        Dim ip1, ip2, ip3, ip4 As Integer

        ReDim KEInside(Nelem, 4)
        For ie = 1 To Nelem - 1
            If KdrawElem(ie) > 0 Then
                For np = 1 To 4
                    ip1 = NNelem(ie, np)
                    If np < 4 Then
                        ip2 = NNelem(ie, np + 1)
                    Else
                        ip2 = NNelem(ie, 1)
                    End If
                    For iee = ie + 1 To Nelem
                        If KdrawElem(iee) > 0 Then
                            For npee = 1 To 4
                                ip3 = NNelem(iee, npee)
                                If npee < 4 Then
                                    ip4 = NNelem(iee, npee + 1)
                                Else
                                    ip4 = NNelem(iee, 1)
                                End If
                                If ip1 = ip4 And ip2 = ip3 Then
                                    KEInside(ie, np) = 1
                                    KEInside(iee, npee) = 1
                                End If
                            Next npee
                        End If
                    Next iee
                Next np
            End If
        Next ie

    End Sub

    ''' <summary>
    ''' Fills the polygon of the first ncount entries of Xdraw and Ydraw with colorx and outlines it
    ''' in black when kind &gt; 0. Assigning a Single to a Point coordinate rounds half to even; the
    ''' added 0.001 makes an exact half round up, so 2.5 gives 3 rather than 2.
    ''' </summary>
    Public Sub PaintExe(ByRef gr As System.Drawing.Graphics, ByVal ncount As Integer, colorx As Color, kind As Integer)

        Dim pts(ncount - 1) As System.Drawing.Point
        Dim br As New System.Drawing.SolidBrush(colorx)
        For ip = 1 To ncount
            pts(ip - 1).X = Xdraw(ip) + 0.001
            pts(ip - 1).Y = Ydraw(ip) + 0.001
        Next ip

        gr.FillPolygon(br, pts)
        br.Dispose()
        If kind > 0 Then
            gr.DrawPolygon(Drawing.Pens.Black, pts)
        End If

    End Sub

    ''' <summary>
    ''' Prints one page of ArrText per PrintPage event, continuing from Kindex, which keeps its
    ''' value between events. Lines per page is the margin height over the font height. HasMorePages
    ''' is true only when the page filled and lines remain, so 130 lines at 60 per page print as 60,
    ''' 60 and 10.
    ''' </summary>
    Public Sub PDoc_PrintPage(ByVal sender As Object, _
            ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim s As String
        Dim font As New System.Drawing.Font("ＭＳ ゴシック", 10)

        Dim tx, ty, py As Single
        Dim idx, idx_e As Integer

        ' 印刷可能な行数を計算
        Dim lines As Integer = e.MarginBounds.Height / font.GetHeight(e.Graphics)

        py = 0.0
        idx = 0

        tx = e.MarginBounds.Left
        ty = e.MarginBounds.Top
        idx_e = 0
        While idx < lines
            If Kindex < Nline Then
                s = ArrText.Item(Kindex)
                Kindex = Kindex + 1
            Else
                idx_e = 1 : Exit While
            End If
            py = ty + idx * font.GetHeight(e.Graphics)
            e.Graphics.DrawString(s, font, Brushes.Black, _
                  tx, py, New StringFormat())
            idx = idx + 1
        End While

        ' 印刷対象の行がまだある場合は、
        ' PropertyのHasMorePagesプロパティにtrueを指定する
        If idx_e = 0 And Kindex < Nline Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If

    End Sub

    ''' <summary>
    ''' Lays out nb rows, row i running from (xleft(i), yleft(i)) to (xright(i), yright(i)) in ms
    ''' equal steps with both ends included, so row i is points (i-1)*(ms+1)+1 to i*(ms+1), the
    ''' numbering ElemGene uses. Example ms = 4: row 2 is points 6 to 10, and xbuf and ybuf need
    ''' nb*(ms+1) slots.
    ''' </summary>
    Public Sub PointGene(ByVal nb As Integer, ByVal ms As Integer, ByRef xleft() As Single, ByRef yleft() As Single, ByRef xright() As Single, ByRef yright() As Single, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim xx, yy As Single
        Dim ig As Integer

        ig = 0
        For i = 1 To nb
            xx = (xright(i) - xleft(i)) / ms
            yy = (yright(i) - yleft(i)) / ms
            For j = 0 To ms
                ig = ig + 1
                xbuf(ig) = xleft(i) + j * xx
                ybuf(ig) = yleft(i) + j * yy
            Next j
        Next i

    End Sub

    ''' <summary>
    ''' Same layout as PointGene over nb+1 rows, matching ElemGene2, whose unclosed grid needs one
    ''' point row more than its element rows; the end arrays need nb+1 entries.
    ''' </summary>
    Public Sub PointGene2(ByVal nb As Integer, ByVal ms As Integer, ByRef xleft() As Single, ByRef yleft() As Single, ByRef xright() As Single, ByRef yright() As Single, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim xx, yy As Single
        Dim ig As Integer

        ig = 0
        For i = 1 To nb + 1
            xx = (xright(i) - xleft(i)) / ms
            yy = (yright(i) - yleft(i)) / ms
            For j = 0 To ms
                ig = ig + 1
                xbuf(ig) = xleft(i) + j * xx
                ybuf(ig) = yleft(i) + j * yy
            Next j
        Next i

    End Sub

    ''' <summary>
    ''' Appends after npb the points ElemGene2's extra blocks use: ms+1 rows going up from Y(1) to
    ''' YaxisMax, then ms rows from one step below Y(1) down to YaxisMin, each of meshR points
    ''' stepping from X(1) to XaxisMax with X(1) itself left out. npb returns npb + (2*ms+1)*meshR;
    ''' with ms = 4, meshR = 2 after 105 points the new ones are 106 to 123.
    ''' </summary>
    Public Sub PointGene3(ByVal meshR As Integer, ByVal ms As Integer, ByRef npb As Integer, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim ig As Integer
        Dim xx, yy, yb As Single

        ig = npb
        xx = (XaxisMax - X(1)) / meshR
        yy = (YaxisMax - Y(1)) / ms
        For j = 1 To ms + 1
            yb = Y(1) + (j - 1) * yy
            For i = 1 To meshR
                ig = ig + 1
                xbuf(ig) = X(1) + i * xx
                ybuf(ig) = yb
            Next i
        Next j

        yy = (Y(1) - YaxisMin) / ms
        For j = ms To 1 Step -1
            yb = YaxisMin + (j - 1) * yy
            For i = 1 To meshR
                ig = ig + 1
                xbuf(ig) = X(1) + i * xx
                ybuf(ig) = yb
            Next i
        Next j

        npb = ig

    End Sub

    ''' <summary>
    ''' Finds how many powers of ten separate zb from a single leading digit, for RoundTreat. For zb
    ''' &gt;= 1 (kind 0) it divides while CInt(z) &gt;= 10: 345, 34.5, 3.45 gives nb = 2. Otherwise
    ''' (kind 1) it multiplies while CInt(z) &lt;= 0: 0.0042 to 4.2 gives nb = 3, and since CInt
    ''' rounds, 0.06 stops at 0.6 with nb = 1. zb must be above zero, as zero or a negative value
    ''' never passes the test and that loop does not end.
    ''' </summary>
    Public Sub RoundPrep(ByRef kind As Integer, ByRef nb As Integer, ByVal zb As Single)

        nb = 0
        Dim z As Single
        z = zb
        If CInt(Int(z)) > 0 Then
            kind = 0
            Do While (CInt(z) >= 10)
                nb = nb + 1 : z = z * 0.1
            Loop
        Else
            kind = 1
            Do While (CInt(z) <= 0)
                nb = nb + 1 : z = z * 10.0
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Rounds zb to one significant digit with RoundPrep's kind and nb: scale by ten to the minus
    ''' nb (kind 0) or to the nb (kind 1), round to an integer on assignment to n1, then scale back.
    ''' Examples: 345 with nb 2 gives 3.45, 3, 300; 0.0042 with nb 3 gives 4.2, 4, 0.004.
    ''' </summary>
    Public Sub RoundTreat(ByVal kind As Integer, ByVal nb As Integer, ByRef zb As Single)

        Dim n1 As Integer
        Dim zz As Single

        If kind = 0 Then
            n1 = CSng(zb * 10.0 ^ -nb)
            zz = n1 * 10.0 ^ nb
        Else
            n1 = CSng(zb * 10.0 ^ nb)
            zz = n1 * 10.0 ^ -nb
        End If
        zb = zz

    End Sub

    ''' <summary>
    ''' Places nb = 8*ms points counterclockwise around the rectangle, 2*ms per side, starting n1
    ''' steps from a fixed point. For n1 &lt;= ms (js = 1) the start lies on the xmax side, n1+ms
    ''' steps below ymax; otherwise (js = 0) on the ymin side, n1-ms steps left of the xmax corner.
    ''' The first and last pieces share one side, so the counts always sum to 8*ms. Example nb = 32,
    ''' n1 = 2: ms = 4, start a quarter of the way up, pieces 6, 8, 8, 8, 2.
    ''' </summary>
    Public Sub SideMesh(ByVal n1 As Integer, ByVal nb As Integer, ByVal xmin As Single, ByVal xmax As Single, ByVal ymin As Single, ByVal ymax As Single, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim i, j, js As Integer
        Dim ms, iss, isp, k1, k2 As Integer
        Dim xa, ya, dx, dy, yy, xm, xa2, ya1, ya2 As Single

        ms = nb / 8
        If n1 > ms Then
            js = 0
        Else
            js = 1
        End If

        iss = 0
        isp = 0
        If js = 1 Then
            ya = 0.5 * (n1 + ms) / ms
            dy = 1.0 - ya
            yy = dy * ymax + ya * ymin

            For i = 1 To 5
                Select Case i
                    Case 1
                        xa = xmax
                        ya1 = yy
                        xa2 = xa
                        ya2 = ymax
                        k1 = n1 + ms
                        isp = isp + k1
                    Case 2
                        xa = xa2
                        ya1 = ya2
                        xa2 = xmin
                        k1 = 2 * ms
                        isp = isp + k1
                    Case 3
                        xa = xa2
                        ya1 = ya2
                        ya2 = ymin
                        isp = isp + ms + 1
                    Case 4
                        xa = xa2
                        ya1 = ya2
                        xa2 = xmax
                    Case 5
                        xa = xa2
                        ya1 = ya2
                        ya2 = yy
                        k1 = ms - n1
                End Select
                dx = (xa2 - xa) / k1
                dy = (ya2 - ya1) / k1
                For j = 1 To k1
                    iss = iss + 1
                    xbuf(iss) = xa + (j - 1) * dx
                    ybuf(iss) = ya1 + (j - 1) * dy
                Next j
            Next i
        Else
            k2 = n1 - ms
            ya = 0.5 * k2 / ms
            dy = 1.0 - ya
            xm = dy * xmax + ya * xmin
            For i = 1 To 5
                Select Case i
                    Case 1
                        xa = xm
                        ya1 = ymin
                        xa2 = xmax
                        ya2 = ya1
                        k1 = k2
                        isp = isp + k1
                    Case 2
                        xa = xa2
                        ya1 = ya2
                        ya2 = ymax
                        k1 = 2 * ms
                        isp = isp + k1
                    Case 3
                        xa = xa2
                        ya1 = ya2
                        xa2 = xmin
                        isp = isp + k1

                    Case 4
                        xa = xa2
                        ya1 = ya2
                        ya2 = ymin
                        isp = isp + ms + 1
                    Case 5
                        xa = xa2
                        ya1 = ya2
                        xa2 = xm
                        k1 = 2 * ms - k2
                End Select
                dx = (xa2 - xa) / k1
                dy = (ya2 - ya1) / k1
                For j = 1 To k1
                    iss = iss + 1
                    xbuf(iss) = xa + (j - 1) * dx
                    ybuf(iss) = ya1 + (j - 1) * dy
                Next j
            Next i

        End If

        ' isp ends as the position of the middle point of the xmin side, the pieces before that
        ' side plus ms+1: n1+4*ms+1 for js = 1, which is 19 in the example. Multiplying by ms+1
        ' gives 95, that point's number when each boundary point ends a row of ms+1 points.
        KPressSet = isp * (ms + 1)

    End Sub

    ''' <summary>
    ''' Places the outer points for ElemGene2's open grid: ic1 = NX-meshR along YaxisMax from xs to
    ''' XaxisMin, NX down the XaxisMin side, then ic1+1 along YaxisMin ending on xs, 3*NX-2*meshR+1
    ''' in all, one per PointGene2 row. Example NX = 8, meshR = 2: 6 + 8 + 7 = 21.
    ''' </summary>
    Public Sub SideMesh2(ByVal meshR As Integer, ByVal xs As Single, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim i, knum As Integer
        Dim ic1, ic2, k1 As Integer
        Dim dx, dy, xa1, xa2, ya1, ya2 As Single


        ic1 = NX - meshR
        ic2 = 0
        For i = 1 To 3
            Select Case i
                Case 1
                    xa1 = xs
                    ya1 = YaxisMax
                    xa2 = XaxisMin
                    ya2 = YaxisMax
                    k1 = ic1
                    knum = k1
                Case 2
                    xa1 = xa2
                    ya1 = ya2
                    ya2 = YaxisMin
                    k1 = NX
                    knum = k1
                Case 3
                    xa1 = xa2
                    ya1 = ya2
                    xa2 = xs
                    k1 = ic1 + 1
                    knum = ic1
            End Select

            dx = (xa2 - xa1) / knum
            dy = (ya2 - ya1) / knum
            For j = 1 To k1
                ic2 = ic2 + 1
                xbuf(ic2) = xa1 + (j - 1) * dx
                ybuf(ic2) = ya1 + (j - 1) * dy
            Next j
        Next i

        ' k1 = NX/2, rounded, is the step count to the middle of the XaxisMin side, whose point is
        ' number ic1+k1+1 in the list; KPressSet multiplies that by k1+1, taking rows of NX/2+1
        ' points. Example NX = 8, meshR = 2: 11 * 5 = 55.
        k1 = NX / 2
        ic1 = ic1 + k1 + 1
        KPressSet = ic1 * (k1 + 1)

    End Sub

    ''' <summary>
    ''' ktim &lt;= 0 stores the current time in Timst; ktim &gt; 0 formats the whole seconds since
    ''' Timst as hours, minutes and seconds, so 3725 s gives " 1h 2min 5s", Str putting a space
    ''' before each number.
    ''' </summary>
    Public Sub TimCal(ByVal ktim As Integer, ByRef timn As String)

        Dim timen As Date
        Dim kt As Integer
        Dim timh, timm, times, timef As Single

        timen = Now()

        kt = ktim
        If kt > 0 Then
            timef = DateDiff(DateInterval.Second, Timst, timen)

            timh = Int(timef / 3600)
            timef = timef - timh * 3600
            timm = Int(timef / 60)
            times = Int(timef - timm * 60)

            timn = Str(timh) + "h" + Str(timm) + "min" + Str(times) + "s"
        Else
            Timst = timen
        End If

    End Sub

    ''' <summary>
    ''' Reads Fspec, Fm and Fy in TmpFileOut's order, with the same handling of a missing file as
    ''' OptFileIn.
    ''' </summary>
    Public Sub TmpFileIn()

        Dim n1 As Integer
        Dim nf As Integer
        Dim fxx As String

        Try
            nf = FreeFile()
            fxx = DirOpen + "\JoukoWing.tmp"

            FileOpen(nf, fxx, OpenMode.Input)
            n1 = 1

            Input(nf, Fspec)
            Input(nf, Fm)
            Input(nf, Fy)

        Catch
        End Try

        If n1 > 0 Then FileClose(nf)

    End Sub

    ''' <summary>
    ''' Overwrites the settings file with Fspec, Fm and Fy in the order TmpFileIn reads them.
    ''' </summary>
    Public Sub TmpFileOut()

        Dim nf As Integer
        Dim fxx As String
        nf = FreeFile()
        fxx = DirOpen + "\JoukoWing.tmp"

        FileOpen(nf, fxx, OpenMode.Output)
        WriteLine(nf, Fspec)
        WriteLine(nf, Fm)
        WriteLine(nf, Fy)
        FileClose(nf)

    End Sub

    ''' <summary>
    ''' Moves the name in UFileA(0) to the head of slots 1 to 6 and saves. If it is in slots 1 to 6,
    ''' the entries before it shift down over it, so A, B, C plus B gives B, A, C. Otherwise
    ''' everything shifts and slot 6 drops off.
    ''' </summary>
    Public Sub UFileAddA()

        Dim ic As Integer
        Dim ick As Integer

        ick = 0

        For ic = 1 To 6
            If UFileA(ic) = UFileA(0) Then
                ' Moving slots 0 to ic-1 up by one overwrites the old copy at ic and puts the new
                ' name in slot 1.
                For i = ic - 1 To 0 Step -1
                    UFileA(i + 1) = UFileA(i)
                Next
                ick = 1 : Exit For
            End If
        Next

        If ick = 0 Then
            For i = 5 To 0 Step -1
                UFileA(i + 1) = UFileA(i)
            Next
        End If

        UseFileAOut()

    End Sub

    ''' <summary>
    ''' Fills UFileA from slot 1 in file order until end of file. A missing file leaves the list as
    ''' it was; a seventh entry would index past slot 6 and end the read through the empty Catch.
    ''' </summary>
    Public Sub UseFileAIn()

        Dim n1, i As Integer
        Dim nf As Integer
        Dim fxx As String

        Try
            nf = FreeFile()
            fxx = DirOpen + "\JWingUFileA.tmp"
            FileOpen(nf, fxx, OpenMode.Input)
            n1 = 1

            i = 1
            Do Until EOF(nf)
                Input(nf, UFileA(i))
                i = i + 1
            Loop

        Catch
        End Try

        If n1 > 0 Then FileClose(nf)

    End Sub

    ''' <summary>
    ''' Writes slots 1 to 6 up to the first empty one, so the file holds only the leading filled
    ''' entries and UseFileAIn reads them back into the same slots.
    ''' </summary>
    Public Sub UseFileAOut()

        Dim nf, ic As Integer
        Dim fxx As String

        nf = FreeFile()
        fxx = DirOpen + "\JWingUFileA.tmp"
        FileOpen(nf, fxx, OpenMode.Output)
        For ic = 1 To 6
            If UFileA(ic) = "" Then
                Exit For
            End If
            WriteLine(nf, UFileA(ic))
        Next

        FileClose(nf)

    End Sub

    ''' <summary>
    ''' Draws black world axes through the origin across the visible range, then a green line from
    ''' position 1 to position 4 of every ms-th element from element 1, with ms = NX/2. In
    ''' ElemGene's numbering these are the first elements of the rows, so each line joins the first
    ''' points of two neighbouring rows.
    ''' </summary>
    Public Sub WingAxisDraw(ByRef gr As Graphics, ByRef nnbuf(,) As Integer, ByRef xdb() As Single, ByRef ydb() As Single)

        Dim ip1, ip2 As Integer
        Dim ms As Integer
        Dim xa, ya, xb, yb As Single
        Dim ks As Integer
        Dim pn As New System.Drawing.Pen(Color.Green, 2)

        xa = XaxisMin : ya = 0
        XYCalc2(xa, ya)
        xb = XaxisMax : yb = 0
        XYCalc2(xb, yb)
        gr.DrawLine(Pens.Black, xa, ya, xb, yb)

        xa = 0 : ya = YaxisMin
        XYCalc2(xa, ya)
        xb = 0 : yb = YaxisMax
        XYCalc2(xb, yb)
        gr.DrawLine(Pens.Black, xa, ya, xb, yb)

        ms = NX / 2
        ks = Nelem - ms + 1
        For ie = 1 To ks Step ms
            ip1 = nnbuf(ie, 1)
            ip2 = nnbuf(ie, 4)
            xa = xdb(ip1) : ya = ydb(ip1)
            xb = xdb(ip2) : yb = ydb(ip2)
            XYCalc2(xa, ya)
            XYCalc2(xb, yb)
            gr.DrawLine(pn, xa, ya, xb, yb)
        Next ie

    End Sub

    ''' <summary>
    ''' Resamples a closed outline at equal arc length. The outline is the first point of each row
    ''' of ms+1 in XT and YT, with ms = nb/8, closed back to XT(1); xtmpx holds segment lengths and
    ''' ytmpx running totals, ytmpx(0) being 0 from ReDim. Point i sits at total*(i-1)/nb,
    ''' interpolated in the first segment whose total exceeds it; ipind resumes the search there.
    ''' Example lengths 1, 3, 1, 3: points 2 to 4 fall 1/3 into segment 2, at segment 3's start, and
    ''' 1/3 into segment 4.
    ''' </summary>
    Public Sub WingMesh(ByRef n1 As Integer, ByVal nb As Integer, ByVal tb As Single, ByVal xc As Single, _
                        ByVal yc As Single, ByVal rcb As Single, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim ms, iss, ip, ipc, ipind As Integer
        Dim x1, y1, x2, y2, xx, xa, ya As Single
        Dim tlength, tdelta, tem1 As Single
        Dim xtmpx(), ytmpx() As Single

        ReDim xtmpx(nb)
        ReDim ytmpx(nb)

        ms = nb / 8
        tdelta = 2 * Pai / nb
        n1 = -tb / tdelta
        tlength = 0.0

        xa = XT(1) : ya = YT(1)
        For ip = 1 To nb
            iss = (ms + 1) * ip + 1
            If ip < nb Then
                x1 = XT(iss) : y1 = YT(iss)
            Else
                x1 = XT(1) : y1 = YT(1)
            End If

            xtmpx(ip) = Math.Sqrt((x1 - xa) ^ 2 + (y1 - ya) ^ 2)
            tlength = tlength + xtmpx(ip)
            ytmpx(ip) = tlength
            xa = x1 : ya = y1

        Next ip


        xbuf(1) = XT(1)
        ybuf(1) = YT(1)

        ipind = 1

        For i = 2 To nb

            tem1 = tlength * (i - 1) / nb

            For j = ipind To nb

                If tem1 < ytmpx(j) Then

                    xx = (tem1 - ytmpx(j - 1)) / xtmpx(j)
                    xa = 1 - xx

                    ip = (ms + 1) * (j - 1) + 1
                    x1 = XT(ip) : y1 = YT(ip)
                    If j < nb Then
                        ip = (ms + 1) * j + 1
                        x2 = XT(ip) : y2 = YT(ip)
                    Else
                        x2 = XT(1) : y2 = YT(1)
                    End If

                    xbuf(i) = xx * x2 + xa * x1
                    ybuf(i) = xx * y2 + xa * y1

                    ipc = j

                    Exit For

                End If

            Next j

            ipind = ipc

        Next i

        xbuf(nb + 1) = XT(1)
        ybuf(nb + 1) = YT(1)

    End Sub

    ''' <summary>
    ''' Same equal-length resampling as WingMesh with the row length msb+1 passed in, and without
    ''' returning n1; xbuf and ybuf need nb+1 slots.
    ''' </summary>
    Public Sub WingMesh2(ByVal msb As Integer, ByVal nb As Integer, ByRef xbuf() As Single, ByRef ybuf() As Single)

        Dim iss, ip, ipc, ipind As Integer
        Dim x1, y1, x2, y2, xx, xa, ya As Single
        Dim tlength, tem1 As Single
        Dim xtmpx(), ytmpx() As Single

        ReDim xtmpx(nb)
        ReDim ytmpx(nb)

        tlength = 0.0

        xa = XT(1) : ya = YT(1)
        For ip = 1 To nb
            iss = (msb + 1) * ip + 1
            If ip < nb Then
                x1 = XT(iss) : y1 = YT(iss)
            Else
                x1 = XT(1) : y1 = YT(1)
            End If
            xtmpx(ip) = Math.Sqrt((x1 - xa) ^ 2 + (y1 - ya) ^ 2)
            tlength = tlength + xtmpx(ip)
            ytmpx(ip) = tlength
            xa = x1 : ya = y1
        Next ip

        xbuf(1) = XT(1)
        ybuf(1) = YT(1)

        ipind = 1

        For i = 2 To nb

            tem1 = tlength * (i - 1) / nb

            For j = ipind To nb

                If tem1 < ytmpx(j) Then

                    xx = (tem1 - ytmpx(j - 1)) / xtmpx(j)
                    xa = 1 - xx

                    ip = (msb + 1) * (j - 1) + 1
                    x1 = XT(ip) : y1 = YT(ip)
                    If j < nb Then
                        ip = (msb + 1) * j + 1
                        x2 = XT(ip) : y2 = YT(ip)
                    Else
                        x2 = XT(1) : y2 = YT(1)
                    End If

                    xbuf(i) = xx * x2 + xa * x1
                    ybuf(i) = xx * y2 + xa * y1

                    ipc = j

                    Exit For

                End If

            Next j

            ipind = ipc

        Next i

        xbuf(nb + 1) = XT(1)
        ybuf(nb + 1) = YT(1)

    End Sub

    ''' <summary>
    ''' World to pixel in place: XaxisMin goes to Xlower and YaxisMin to Yupper, with y flipped so a
    ''' larger world y gives a smaller pixel row. Cfix shrinks y when below 1 and x otherwise, the
    ''' inverse of MouseCalc. Example XYscale 75, Cfix 1, Xlower 10, XaxisMin -2: x = 0 gives 160.
    ''' </summary>
    Public Sub XYCalc2(ByRef xb As Single, ByRef yb As Single)

        Dim x1, y1 As Single

        x1 = xb - XaxisMin
        y1 = yb - YaxisMin
        If Cfix < 1 Then
            xb = x1 * XYscale + Xlower
            yb = Yupper - y1 * XYscale * Cfix
        Else
            xb = x1 * XYscale / Cfix + Xlower
            yb = Yupper - y1 * XYscale
        End If

    End Sub

End Module
