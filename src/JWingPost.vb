Public Class JWingPost
    Dim KfileOK As Integer
    Dim Xmesh(), Ymesh() As Single
    Dim Nmesh As Integer
    ''' <summary>
    ''' Reads value kv (1 potential, 2 stream function, 3 speed, 4 pressure) of every node from the
    ''' block of Fy that KindSpace chooses into Tfp(1..Npoint); Tfp(0) is left for JWingPos3.
    ''' </summary>
    Private Sub ResultRead(ByVal kv As Integer)
        Dim s As String = ""
        Dim v(6) As Single
        Dim nf As Integer = FreeFile()

        ReDim Tfp(Npoint)
        FileOpen(nf, Fy, OpenMode.Input)
        Dim head As String = If(KindSpace = 1, "＜計算空間の結果出力＞", "＜物理空間の結果出力＞")
        Do : Input(nf, s) : Loop While s <> head
        Input(nf, s)
        ' Each row is node, potential, stream function, u, v, pressure.
        For ip = 1 To Npoint
            For j = 1 To 6
                Input(nf, v(j))
            Next j
            Select Case kv
                Case 3
                    Tfp(ip) = Math.Sqrt(v(4) * v(4) + v(5) * v(5))
                Case 4
                    Tfp(ip) = v(6)
                Case Else
                    Tfp(ip) = v(kv + 1)
            End Select
        Next ip
        FileClose(nf)
    End Sub

    ''' <summary>
    ''' Takes the space and the value from the radio buttons; for contours it reads the value and
    ''' shows its range in the minimum and maximum boxes.
    ''' </summary>
    Private Sub RangeSet()
        If RadioButton1.Checked Then KindSpace = 1 Else KindSpace = 2
        If RadioButton3.Checked Then Kvalue = 1
        If RadioButton4.Checked Then Kvalue = 2
        If RadioButton5.Checked Then Kvalue = 3
        If RadioButton6.Checked Then Kvalue = 4
        If KindPost <> 1 Then Exit Sub
        ResultRead(Kvalue)
        Dim zmin As Single = Tfp(1), zmax As Single = Tfp(1)
        For ip = 2 To Npoint
            If Tfp(ip) < zmin Then zmin = Tfp(ip)
            If Tfp(ip) > zmax Then zmax = Tfp(ip)
        Next ip
        TextBox1.Text = CStr(zmin)
        TextBox2.Text = CStr(zmax)
    End Sub

    ''' <summary>
    ''' Puts the wing surface, the first node of each radial line of XT, YT, into X, Y and Npoint
    ''' after keeping the mesh in Xmesh, Ymesh and Nmesh; sets the axis limits to its extent and WingLen.
    ''' </summary>
    Private Sub WingOutline()
        Dim n1, nb As Integer

        KindSpace = 2
        CfileIn1(Fy)
        n1 = NX / 2
        nb = 8 * n1
        Dim xo(nb), yo(nb) As Single
        CircleMesh2(n1, nb, ThetaS, XC2, YC2, RC2, xo, yo)
        Xmesh = X : Ymesh = Y : Nmesh = Npoint
        X = xo : Y = yo : Npoint = nb
        XaxisMin = X(1) : XaxisMax = X(1)
        YaxisMin = Y(1) : YaxisMax = Y(1)
        For ip = 2 To nb
            XaxisMin = Math.Min(XaxisMin, X(ip)) : XaxisMax = Math.Max(XaxisMax, X(ip))
            YaxisMin = Math.Min(YaxisMin, Y(ip)) : YaxisMax = Math.Max(YaxisMax, Y(ip))
        Next ip
        WingLen = XaxisMax - XaxisMin
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub JWingPost_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s As String, Pban As String = ""

        Label1.Text = Title
        If Not System.IO.File.Exists(Fy) Then
            MsgBox("計算結果ファイルがありません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Me.Close()
            Exit Sub
        End If
        Select Case KindPost
            Case 0, 1
                ' Vectors need only the space; contours also take the value and its levels.
                Panel1.Visible = (KindPost = 1)
                RangeSet()
            Case 2
                ' Main values: every line of Fy but the per-node rows, which start with a number.
                GroupBox1.Visible = False
                Panel1.Visible = False
                Button1.Visible = False
                TextBox4.Visible = True
                Dim nf As Integer = FreeFile()
                FileOpen(nf, Fy, OpenMode.Input)
                Do Until EOF(nf)
                    s = LineInput(nf)
                    If Not IsNumeric(Split(s, ",")(0)) Then
                        TextBox4.AppendText(s.Replace("""", "") + vbCrLf)
                    End If
                Loop
                FileClose(nf)
            Case 3
                WingOutline()
                KfileOK = 0
                FileName(Fy, Pban)
                SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
                SaveFileDialog1.FilterIndex = 2
                SaveFileDialog1.FileName = Pban + "_wing.dat"
                SaveFileDialog1.ShowDialog()
                If KfileOK > 0 Then
                    DfileOut2(SaveFileDialog1.FileName)
                End If
                X = Xmesh : Y = Ymesh : Npoint = Nmesh
                Me.Close()
            Case 4
                WingOutline()
                KindSDraw = 1
                Dim JWingSDraw As New JWingSDraw
                JWingSDraw.ShowDialog()
                X = Xmesh : Y = Ymesh : Npoint = Nmesh
                Me.Close()
        End Select
    End Sub

    Private Sub RadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click, RadioButton2.Click, RadioButton3.Click, RadioButton4.Click, RadioButton5.Click, RadioButton6.Click
        RangeSet()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' 作画: KindSpace and Kvalue already follow the radio buttons.
        If KindPost = 1 Then
            If Not (NumCheck(TextBox1, Label2) AndAlso NumCheck(TextBox2, Label3) AndAlso NumCheck(TextBox3, Label4)) Then
                Exit Sub
            End If
            VdispMin = CSng(TextBox1.Text)
            VdispMax = CSng(TextBox2.Text)
            NDisp = CInt(TextBox3.Text)
            If VdispMin >= VdispMax Or NDisp < 1 Then
                MsgBox("最小値は最大値より小さく、分割数は1以上にしてください！", MsgBoxStyle.OkOnly, "入力エラー")
                Exit Sub
            End If
            If CheckBox1.Checked Then Kcolorfill = 1 Else Kcolorfill = 0
            If CheckBox2.Checked Then KcontourPoint = 1 Else KcontourPoint = 0
            ResultRead(Kvalue)
        End If
        Elem2DPrep()
        CfileIn1(Fy)
        If KindPost = 0 Then
            Dim JWingPos6 As New JWingPos6
            JWingPos6.Show()
        Else
            Dim JWingPos3 As New JWingPos3
            JWingPos3.Show()
        End If
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
