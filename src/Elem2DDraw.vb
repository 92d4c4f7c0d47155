' Shows a 2D mesh of four-corner elements on a form. DrawExecute paints the element outlines,
' optional node and element numbers, a highlighted element and a red circle into the off-screen
' bitmap PicImage, which PictureBox1 displays. Zoom (wheel) and pan (middle drag) are applied only
' when that bitmap is copied to the screen, through DrawRatio, Xmove and Ymove. Every screen point
' is mapped back to bitmap pixels by (e - move) / DrawRatio before use: a left drag picks a region
' to enlarge, and a right click picks one element. DrawAreaSet and a bitmap sized to the box must
' exist before InitDrawExe, and InitFlag = 0 makes the next draw refit the axis range.
Option Strict Off
Option Explicit On 

Public Class Elem2DDraw

	''' <summary>
	''' Off-screen drawing target shown by PictureBox1; it is disposed and recreated whenever the
	''' box size changes.
	''' </summary>
	Dim PicImage As Bitmap
	''' <summary>
	''' 0 makes DrawExecute refit the axis range through AxisCheck; it is set to 1 after each full
	''' draw.
	''' </summary>
	Dim InitFlag As Integer
	''' <summary>
	''' Set only by KeyDown; when both keys are held, Control wins.
	''' </summary>
	Dim KeyAlt As Integer, KeyCtrl As Integer
	''' <summary>
	''' Left-drag state: 0 idle, 1 pressed with no frame on screen, 2 a reversible frame is showing
	''' and must be drawn once more to erase it.
	''' </summary>
	Dim KmouseDrag As Integer
	''' <summary>
	''' Screen zoom factor; it is reset to 1 by every full draw and multiplied by 1.1 or 0.9 per
	''' wheel step.
	''' </summary>
	Dim DrawRatio As Single
	''' <summary>
	''' Middle-button press point; the gap to Xm1, Ym1 is added to Xmove, Ymove on release.
	''' </summary>
	Dim Xm0 As Single, Ym0 As Single
	Dim Xm1 As Single, Ym1 As Single
	Dim Xmb As Single, Ymb As Single
	Dim Xms As Single, Yms As Single
	''' <summary>
	''' Screen position, in pixels, of the bitmap's top-left corner.
	''' </summary>
	Dim Xmove As Single, Ymove As Single
	Dim XYfocus As Rectangle

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		' Each page is produced by PrintDocument1_PrintPage.
		PrintDocument1.Print()
		System.Windows.Forms.Application.DoEvents()
	End Sub

	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		Me.Close()
	End Sub

	Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
		Dim i As Integer
		' Restores the full element range with every element visible; InitFlag 0 refits the axes
		' to the whole mesh.
		JWingCom.KE1 = 1
		JWingCom.KE2 = JWingCom.Nelem
		For i = 1 To JWingCom.Nelem
			JWingCom.KdrawElem(i) = 1
		Next
		InitFlag = 0
		InitDrawExe()
	End Sub

	Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
		' InitFlag is left as it is, so the current axis range is kept while font size and number
		' flags are reapplied and zoom and pan reset.
		InitDrawExe()
	End Sub

	Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
		If JWingCom.Kscreen = 0 Then
			JWingCom.Kscreen = 1
		Else
			JWingCom.Kscreen = 0
		End If
		' Called after the toggle, so it sees the new Kscreen value.
		OptFileOut()
		If JWingCom.Kscreen = 0 Then
			Me.DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
			PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 104)
		Else
			Me.SetDesktopBounds(0, 0, 792, 595)
			PictureBox1.Size = New Size(600, 450)
		End If
		DrawAreaSet()
		' The old bitmap is released before one matching the new box size replaces it.
		PicImage.Dispose()
		PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
		InitDrawExe()
	End Sub

	Private Sub DrawAreaSet()
		' Leaves a 40-pixel margin on every side, e.g. a 600x450 box gives X 40..560 and Y
		' 40..410.
		JWingCom.Xlower = 40
		JWingCom.Xupper = PictureBox1.Width - 40
		JWingCom.Ylower = 40
		JWingCom.Yupper = PictureBox1.Height - 40
	End Sub

	Private Sub DrawExecute(ByRef gr As System.Drawing.Graphics)
		' Val returns 0 for non-numeric text, so empty or bad input falls back to 8.
		JWingCom.KnumSize = Val(TextBox1.Text)
		If JWingCom.KnumSize < 1 Then
			JWingCom.KnumSize = 8
		End If
		' Element numbers are about 1.2 times the node-number size: 8 gives 10.1.
		JWingCom.KnumSb = JWingCom.KnumSize * 1.2 + 1 / 2
		Dim s, s1 As String
		Dim nn, ni, ne, ip As Integer
		Dim xm, ym, xxp, yyp, dw, dh As Single
		Dim xp, yp As Single
		Dim font1 As New System.Drawing.Font("ＭＳ ゴシック", JWingCom.KnumSize)
		Dim font2 As New System.Drawing.Font("ＭＳ ゴシック", _
		   JWingCom.KnumSb, FontStyle.Bold)
		Dim font3 As New System.Drawing.Font("ＭＳ ゴシック", 10)
		'文字列を描画するための黒ブラシ
		Dim myBrush As New SolidBrush(Color.Black)
		Dim DPIx, DPIy As Single
		DPIx = gr.DpiX
		DPIy = gr.DpiY
		dw = JWingCom.Xupper - JWingCom.Xlower
		dh = JWingCom.Yupper - JWingCom.Ylower
		If InitFlag = 0 Then
			AxisCheck(JWingCom.KE1, JWingCom.KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax, JWingCom.X, JWingCom.Y)
		End If
		DrawScale(DPIx, DPIy, dw, dh, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

		s = "X座標 " & Str(XaxisMin) & "～" & Str(XaxisMax)
		s = s & "    Y座標 " & Str(YaxisMin) & "～" & Str(YaxisMax)
		gr.DrawString(s, font3, myBrush, 10.0F, 10.0F)

		Dim xx1, yy1, xx2, yy2 As Single
		' Each element starts from its fourth node, so the four lines run 4-1, 1-2, 2-3, 3-4 and
		' close the outline.
		For nn = JWingCom.KE1 To JWingCom.KE2
			If JWingCom.KdrawElem(nn) > 0 Then
				xm = 0.0#
				ym = 0.0#
				ni = JWingCom.NNelem(nn, 4)
				xp = JWingCom.X(ni)
				yp = JWingCom.Y(ni)
				XYCalc2(xp, yp)
				For ip = 1 To 4
					ne = JWingCom.NNelem(nn, ip)
					' Corner sums are kept only when element numbers are shown; their average in
					' model coordinates becomes the label position.
					If JWingCom.KdispENum > 0 Then
						xm = xm + JWingCom.X(ne)
						ym = ym + JWingCom.Y(ne)
					End If
					xxp = JWingCom.X(ne)
					yyp = JWingCom.Y(ne)
					XYCalc2(xxp, yyp)

					If JWingCom.KdispPNum > 0 Then
						s1 = LTrim(Str(ne))
						gr.DrawString(s1, font1, myBrush, xxp, yyp)     '直線上に番号
					End If
					gr.DrawLine(Pens.Black, xp, yp, xxp, yyp)
					xp = xxp
					yp = yyp
				Next ip
				If JWingCom.KdispENum > 0 Then
					xm = xm / 4
					ym = ym / 4
					XYCalc2(xm, ym)
					s = LTrim(CStr(nn))
					gr.DrawString(s, font2, myBrush, xm, ym)     '重心位置に番号
				End If
			End If
		Next nn
		' The right-clicked element always gets its node and element numbers, whatever the check
		' boxes say.
		If JWingCom.KE1 <= JWingCom.KmouseElem And JWingCom.KmouseElem <= JWingCom.KE2 Then
			nn = JWingCom.KmouseElem
			If JWingCom.KdrawElem(nn) > 0 Then
				xm = 0.0#
				ym = 0.0#
				ni = JWingCom.NNelem(nn, 4)
				For ip = 1 To 4
					ne = JWingCom.NNelem(nn, ip)
					xm = xm + JWingCom.X(ne)
					ym = ym + JWingCom.Y(ne)
					xxp = JWingCom.X(ne)
					yyp = JWingCom.Y(ne)
					XYCalc2(xxp, yyp)
					s1 = LTrim(CStr(ne))
					gr.DrawString(s1, font1, myBrush, xxp, yyp)     '直線上に番号
				Next ip
				xm = xm / 4
				ym = ym / 4
				XYCalc2(xm, ym)
				s = LTrim(CStr(nn))
				gr.DrawString(s, font2, myBrush, xm, ym)     '重心位置に番号
			End If
		End If
		' The circle's bounding box comes from two opposite model corners, each mapped by XYCalc2.
		xx1 = JWingCom.XC2 - JWingCom.RC2
		yy1 = JWingCom.YC2 + JWingCom.RC2
		XYCalc2(xx1, yy1)
		xx2 = JWingCom.XC2 + JWingCom.RC2
		yy2 = JWingCom.YC2 - JWingCom.RC2
		XYCalc2(xx2, yy2)
		gr.DrawEllipse(Pens.Red, xx1, yy1, xx2 - xx1, yy2 - yy1)
		' Fonts and brush are created on every call, so they are released here.
		font1.Dispose() : font2.Dispose() : font3.Dispose() : myBrush.Dispose()
		System.Windows.Forms.Application.DoEvents()
	End Sub

	Private Sub DrawFocusRect2()
		Dim ptUL As Point, ptDR As Point
		Dim r As Rectangle

		' Corners are ordered so the frame has a non-negative width and height.
		If JWingCom.Xmouse(1) <= JWingCom.Xmouse(2) Then
			ptUL.X = JWingCom.Xmouse(1)
			ptDR.X = JWingCom.Xmouse(2)
		Else
			ptUL.X = JWingCom.Xmouse(2)
			ptDR.X = JWingCom.Xmouse(1)
		End If
		If JWingCom.Ymouse(1) <= JWingCom.Ymouse(2) Then
			ptUL.Y = JWingCom.Ymouse(1)
			ptDR.Y = JWingCom.Ymouse(2)
		Else
			ptUL.Y = JWingCom.Ymouse(2)
			ptDR.Y = JWingCom.Ymouse(1)
		End If
		' DrawReversibleFrame works in screen coordinates, so both corners are converted from the
		' box's client space.
		ptUL = PictureBox1.PointToScreen(ptUL)
		ptDR = PictureBox1.PointToScreen(ptDR)
		r.X = ptUL.X
		r.Y = ptUL.Y
		r.Width = ptDR.X - ptUL.X
		r.Height = ptDR.Y - ptUL.Y
		' A reversible frame drawn twice in the same place disappears, which is how the drag
		' erases the previous frame.
		ControlPaint.DrawReversibleFrame(r, Color.DarkGray, FrameStyle.Dashed)
	End Sub

	Private Sub InitDrawExe()
		Dim gr As System.Drawing.Graphics
		' The box shows PicImage itself, so drawing into its Image updates the bitmap.
		PictureBox1.Image = PicImage

		gr = Graphics.FromImage(PictureBox1.Image)
		gr.Clear(Color.White)
		DrawExecute(gr)
		' A full draw always resets zoom and pan.
		DrawRatio = 1
		InitFlag = 1
		Xmove = 0 : Ymove = 0
		gr.Dispose()
		System.Windows.Forms.Application.DoEvents()
	End Sub

	''' <summary>
	''' Finds the first visible element in k1..k2 containing (xb, yb) and returns its number in kx,
	''' or 0 if there is none.
	''' </summary>
	Sub MouseElemSearch(ByVal k1 As Integer, ByVal k2 As Integer, ByRef kx As Integer, _
	   ByVal xb As Single, ByVal yb As Single)
		Dim n, n0, ne, ip As Integer
		Dim x1, y1, x2, y2 As Single
		Dim area As Single
		kx = 0
		For n = k1 To k2
			If KdrawElem(n) > 0 Then
				n0 = 0
				ne = NNelem(n, 4)
				x2 = X(ne) : y2 = Y(ne)
				For ip = 1 To 4
					x1 = x2 : y1 = y2
					ne = NNelem(n, ip)
					x2 = X(ne) : y2 = Y(ne)
					' Each edge is tested in node order; a negative value from AreaCalc puts the
					' point outside, so a point on an edge (value 0) counts as inside.
					AreaCalc(area, x1, y1, x2, y2, xb, yb)
					If area < 0 Then
						n0 = -1
						Exit For
					End If
				Next ip
				' The search stops at the first match, so on a shared edge the lower element
				' number wins.
				If n0 = 0 Then
					kx = n
					Exit Sub
				End If
			End If
		Next n
	End Sub

	Private Sub ReDrawExe()
		Dim wg, hg As Integer
		Dim gr As System.Drawing.Graphics
		' The bitmap is redrawn first, then copied to the screen at the current zoom and pan, so
		' the view is kept.
		gr = Graphics.FromImage(PictureBox1.Image)
		gr.Clear(Color.White)
		DrawExecute(gr)
		gr.Dispose()
		gr = PictureBox1.CreateGraphics
		wg = CInt(DrawRatio * PicImage.Width)
		hg = CInt(DrawRatio * PicImage.Height)
		gr.Clear(Color.White)
		gr.DrawImage(PicImage, Xmove, Ymove, wg, hg)
		gr.Dispose()
		System.Windows.Forms.Application.DoEvents()
	End Sub

	''' <summary>
	''' Fills shapeb(1..8) with the eight-node quadratic serendipity shape functions: corners at odd
	''' indices, counter-clockwise from (-1,-1), midside nodes at even indices.
	''' </summary>
	Private Sub ShapeFuncS(ByVal s As Single, ByVal t As Single, ByRef shapeb() As Single)
		'(-1<=s<=1,-1<=t<=1)に対する形状関数
		Dim ss, tt, st As Single
		Dim sst, sts As Single
		ss = s * s
		tt = t * t
		st = s * t
		sst = ss * t
		sts = s * tt
		' At s = t = 0 the corners give -1/4 and the midsides 1/2, which sum to 1.
		shapeb(1) = (-1 + st + ss + tt - sst - sts) / 4
		shapeb(2) = (1 - t - ss + sst) / 2
		shapeb(3) = (-1 - st + ss + tt - sst + sts) / 4
		shapeb(4) = (1 + s - tt - sts) / 2
		shapeb(5) = (-1 + st + ss + tt + sst + sts) / 4
		shapeb(6) = (1 + t - ss - sst) / 2
		shapeb(7) = (-1 - st + ss + tt + sst - sts) / 4
		shapeb(8) = (1 - s - tt + sts) / 2
	End Sub

	Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				If (e.X > 0 And e.Y > 0) And (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
					Xmb = e.X
					Ymb = e.Y
					' Xms, Yms keep the press point; both corners start there, so a click without a
					' drag selects nothing.
					Xms = Xmb : Yms = Ymb
					JWingCom.Xmouse(1) = Xmb
					JWingCom.Ymouse(1) = Ymb
					JWingCom.Xmouse(2) = Xmb : JWingCom.Ymouse(2) = Ymb
					KmouseDrag = 1
				End If
			Case Windows.Forms.MouseButtons.Middle
				If (e.X > 0 And e.Y > 0) And (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
					Xm0 = e.X
					Ym0 = e.Y
					' A release without a move then adds nothing to the pan.
					Xm1 = Xm0 : Ym1 = Ym0
				End If
			Case Windows.Forms.MouseButtons.Right
				' Undoes pan and zoom to get bitmap pixels; MouseCalc then yields the model point
				' xm, ym used in the search.
				Dim xw As Single = (e.X - Xmove) / DrawRatio
				Dim yw As Single = (e.Y - Ymove) / DrawRatio
				Dim xm As Single, ym As Single
				MouseCalc(xw, xm, yw, ym)
				Dim kx As Integer
				MouseElemSearch(KE1, KE2, kx, xm, ym)
				' A click outside every element keeps the previous selection.
				If kx <> 0 Then
					KmouseElem = kx
					ReDrawExe()
				End If
		End Select
    End Sub

	Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
		' Focus on the box lets wheel events reach it.
		PictureBox1.Select()
	End Sub

	Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
		Dim k As Integer
		If e.Button = Windows.Forms.MouseButtons.Left Then
			' With the button held still, no new frame is drawn.
			If e.X <> Xmb Or e.Y <> Ymb Then
				If (e.X > 0 And e.Y > 0) And (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
					' Erases the frame from the previous move before the new one is drawn.
					If KmouseDrag > 1 Then DrawFocusRect2() : KmouseDrag = 1
					Xmb = e.X
					Ymb = e.Y
					JWingCom.Xmouse(2) = Xmb
					JWingCom.Ymouse(2) = Ymb
					' The corners are sorted from the press point each time, so it is never lost.
					JWingCom.Xmouse(1) = Xms : JWingCom.Ymouse(1) = Yms
					' The swap goes through the Integer k, so the stored corner is a whole pixel.
					If JWingCom.Xmouse(1) > JWingCom.Xmouse(2) Then
						k = JWingCom.Xmouse(1)
						JWingCom.Xmouse(1) = JWingCom.Xmouse(2)
						JWingCom.Xmouse(2) = k
					End If
					If JWingCom.Ymouse(1) > JWingCom.Ymouse(2) Then
						k = JWingCom.Ymouse(1)
						JWingCom.Ymouse(1) = JWingCom.Ymouse(2)
						JWingCom.Ymouse(2) = k
					End If
					XYfocus.X = JWingCom.Xmouse(1)
					XYfocus.Y = JWingCom.Ymouse(1)
					XYfocus.Width = JWingCom.Xmouse(2) - JWingCom.Xmouse(1)
					XYfocus.Height = JWingCom.Ymouse(2) - JWingCom.Ymouse(1)
					DrawFocusRect2()
					KmouseDrag = 2
				End If
			End If
		ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
			' Redraws only after the cursor moves more than 5 pixels from both the press point and
			' the last drawn point.
			k = 5
			If (Math.Abs(e.X - Xm0) > k Or Math.Abs(e.Y - Ym0) > k) And _
			  (Math.Abs(e.X - Xm1) > k Or Math.Abs(e.Y - Ym1) > k) Then
				If (e.X > 0 And e.Y > 0) And (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
					Dim wg, hg As Integer
					Dim xg1, yg1 As Single
					Dim gr As System.Drawing.Graphics
					Xm1 = e.X : Ym1 = e.Y
					' Shows the pan on screen only; Xmove and Ymove change on release.
					xg1 = Xmove + Xm1 - Xm0 : yg1 = Ymove + Ym1 - Ym0
					gr = PictureBox1.CreateGraphics
					wg = CInt(DrawRatio * PicImage.Width)
					hg = CInt(DrawRatio * PicImage.Height)
					gr.Clear(Color.White)
					gr.DrawImage(PicImage, xg1, yg1, wg, hg)
					gr.Dispose()
				End If
			End If
		End If
	End Sub

	Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
		Dim gr As System.Drawing.Graphics
		Dim i, n1, n2, k1 As Integer
		Dim xh1, yh1, xh2, yh2 As Single
		If e.Button = Windows.Forms.MouseButtons.Left Then
			gr = PictureBox1.CreateGraphics
			k1 = 0
			DrawFocusRect(gr)
			xh1 = JWingCom.Xmouse(1) : yh1 = JWingCom.Ymouse(1)
			xh2 = JWingCom.Xmouse(2) : yh2 = JWingCom.Ymouse(2)
			' The sorted screen corners are turned into bitmap pixels by undoing pan and zoom
			' before MouseCalc2.
			JWingCom.Xmouse(1) = (xh1 - Xmove) / DrawRatio
			JWingCom.Ymouse(1) = (yh1 - Ymove) / DrawRatio
			JWingCom.Xmouse(2) = (xh2 - Xmove) / DrawRatio
			JWingCom.Ymouse(2) = (yh2 - Ymove) / DrawRatio
			MouseCalc2()
			n1 = JWingCom.KE1 : n2 = JWingCom.KE2
			' Saves the visibility flags so they can be restored if ElemSearch2 finds nothing.
			Dim kn(JWingCom.Nelem) As Integer
			For i = n1 To n2
				kn(i) = JWingCom.KdrawElem(i)
			Next i
			If MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大") = MsgBoxResult.Yes Then
				ElemSearch2(JWingCom.KE1, JWingCom.KE2, JWingCom.X, JWingCom.Y)
				' KE1 below 1 means no element lies in the region, so the previous range and flags
				' come back.
				If JWingCom.KE1 < 1 Then
					MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
					JWingCom.KE1 = n1 : JWingCom.KE2 = n2
					For i = n1 To n2
						JWingCom.KdrawElem(i) = kn(i)
					Next
				Else
					k1 = 1
				End If
			End If
			' Without an enlargement the view is only repainted at the current zoom; otherwise a
			' full draw refits the axes.
			If k1 = 0 Then
				ReDrawExe()
			Else
				InitFlag = 0
				PicImage.Dispose()
				PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
				InitDrawExe()
			End If
			KmouseDrag = 0
			gr.Dispose()
		ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
			' The offset shown during the drag becomes permanent; a release without a move adds 0.
			Xmove = Xmove + Xm1 - Xm0 : Ymove = Ymove + Ym1 - Ym0
		End If
	End Sub

	Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
		If e.Delta = 0 Then Exit Sub
		Dim wg, hg As Integer
		Dim gr As System.Drawing.Graphics
		Dim xw0, yw0 As Integer
		Dim ratio As Single
		' The bitmap point under the cursor, relative to the current offset.
		xw0 = e.X - Xmove : yw0 = e.Y - Ymove
		gr = PictureBox1.CreateGraphics
		If e.Delta > 0 Then
			ratio = 1.1
		Else
			ratio = 0.9
		End If
		DrawRatio = ratio * DrawRatio
		' Keeps that point under the cursor: with Xmove 0, e.X 100 and ratio 1.1, Xmove becomes
		' -10 and pixel 100 lands at -10 + 110 = 100.
		Xmove = e.X - ratio * xw0 : Ymove = e.Y - ratio * yw0
		wg = CInt(DrawRatio * PicImage.Width)
		hg = CInt(DrawRatio * PicImage.Height)
		gr.Clear(Color.White)
		gr.DrawImage(PicImage, Xmove, Ymove, wg, hg)
		gr.Dispose()
	End Sub

	Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
		Dim gr As Graphics = e.Graphics
		Dim font1 As New Font("ＭＳ ゴシック", 12)

		'文字列を描画するための黒ブラシ
		Dim myBrush As New SolidBrush(Color.Black)

		gr.DrawString(Title, font1, myBrush, 20, 20)
		' Prints the whole bitmap at a fixed size, not the zoomed or panned view.
		gr.DrawImage(PictureBox1.Image, 20, 60, 600, 450)
		font1.Dispose() : myBrush.Dispose()
	End Sub

	Private Sub Elem2DDraw_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		If (e.Modifiers And Keys.Control) = Keys.Control Then
			KeyCtrl = 1
		ElseIf (e.Modifiers And Keys.Alt) = Keys.Alt Then
			KeyAlt = 1
		End If
	End Sub

	Private Sub Elem2DDraw_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
		' Esc clears the right-click selection only when one exists.
		If e.KeyChar = Chr(Keys.Escape) And KmouseElem > 0 Then
			KmouseElem = 0 : ReDrawExe()
		End If
	End Sub

	Private Sub Elem2DDraw_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Only indices 1 and 2 are used.
		Xmouse = New Single(2) {}
		Ymouse = New Single(2) {}
		If JWingCom.Kscreen = 0 Then
			Me.DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
			' Full working area, with 176 pixels of width and 104 of height left for the controls;
			' otherwise a fixed 792x595 window with a 600x450 box.
			PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 104)
		Else
			Me.SetDesktopBounds(0, 0, 792, 595)
			PictureBox1.Size = New Size(600, 450)
		End If
		Label1.Text = JWingCom.Title
		TextBox1.Text = Str(JWingCom.KnumSize)
		JWingCom.KdispENum = 0
		JWingCom.KdispPNum = 0
		JWingCom.KmouseElem = 0
		KmouseDrag = 0
		InitFlag = 0
		' The margins must be set before the first DrawExecute, which reads them.
		DrawAreaSet()
		PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
		InitDrawExe()
	End Sub

	Private Sub CheckBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.Click
		' Only sets the flag; it takes effect at the next draw.
		If CheckBox1.Checked Then
			JWingCom.KdispENum = 1
		Else
			JWingCom.KdispENum = 0
		End If
	End Sub

	Private Sub CheckBox2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.Click
		If CheckBox2.Checked Then
			JWingCom.KdispPNum = 1
		Else
			JWingCom.KdispPNum = 0
		End If
	End Sub

	Private Sub Elem2DDraw_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
		Dim gr As System.Drawing.Graphics
		' Skipped until the first draw has finished, and when the window was only moved. InitFlag 0
		' during the redraw makes the range fit the new size.
		If InitFlag > 0 And PictureBox1.Size <> New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 104) Then
			' Keeps the window at least 792x595.
			If Me.Width < 792 Then Me.Width = 792
			If Me.Height < 595 Then Me.Height = 595
			PictureBox1.Size = New Size(Me.ClientSize.Width - 176, Me.ClientSize.Height - 104)
			InitFlag = 0
			PicImage.Dispose()
			PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
			PictureBox1.Image = PicImage
			gr = Graphics.FromImage(PictureBox1.Image)
			DrawAreaSet()
			gr.Clear(Color.White)
			DrawExecute(gr)
			' Like InitDrawExe, the new draw resets zoom and pan.
			DrawRatio = 1 : Xmove = 0 : Ymove = 0
			gr.Dispose()
			InitFlag = 1
		End If
	End Sub
End Class
