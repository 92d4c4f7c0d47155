''' <summary>
''' Opens the post-processing form on the calculated example. It checks vectors, pressure contours
''' and their range, the main-values text, the wing outline file and drawing, a missing result file,
''' and that the mesh arrays come back afterwards.
''' </summary>
Public Class PostTests
    Inherits UiTest

    ''' <summary>
    ''' Calculates the example, clicks the menu item and returns the JWingPost it opened.
    ''' </summary>
    Private Function Post(ByVal item As MenuItem) As JWingPost
        Calculate(Menu)
        item.PerformClick()
        Return Opened(Of JWingPost)()(0)
    End Function

    <Fact>
    Public Sub VectorsOfThePhysicalSpaceShowTheLargestSpeed()
        Dim f As JWingPost = Post(Menu.MenuItem10)
        ' RadioButton2 picks the physical space.
        f.RadioButton2.PerformClick()
        f.Button1.PerformClick()
        Dim v As JWingPos6 = Opened(Of JWingPos6)()(0)
        Dim fastest As Double = 0
        For Each r In Rows("＜物理空間の結果出力＞")
            ' Rows keeps the node number in column 0, so u and v are columns 3 and 4.
            fastest = Math.Max(fastest, Math.Sqrt(r(3) * r(3) + r(4) * r(4)))
        Next
        ' The number after 作画範囲の最大速度＝ in the label.
        Dim shown As Double = Val(Split(v.Label1.Text, "作画範囲の最大速度＝")(1))
        Assert.Equal(fastest, shown, 0.001)
        Assert.Equal(2, KindSpace)
    End Sub

    <Fact>
    Public Sub ContoursOfPressureTakeFyAndRefuseAnEmptyRange()
        Dim f As JWingPost = Post(Menu.MenuItem11)
        f.RadioButton2.PerformClick()
        ' Choosing pressure makes RangeSet read Tfp and fill the minimum and maximum boxes.
        f.RadioButton6.PerformClick()
        Dim p As Double() = Array.ConvertAll(Rows("＜物理空間の結果出力＞"), Function(r) r(5))
        For i = 1 To Npoint
            ' Tfp starts at 1, so node i is compared with row i − 1.
            Assert.Equal(p(i - 1), Tfp(i), 0.001)
        Next
        Assert.Equal(p.Min(), Val(f.TextBox1.Text), 0.001)
        Assert.Equal(p.Max(), Val(f.TextBox2.Text), 0.001)
        ' A minimum above the maximum must be refused, and no contour window may open.
        f.TextBox1.Text = "100" : f.TextBox2.Text = "-100"
        Run(AddressOf f.Button1.PerformClick)
        Assert.StartsWith("入力エラー", Seen.Single())
        Assert.Empty(Opened(Of JWingPos3)())
        f.TextBox1.Text = "-100" : f.TextBox2.Text = "50"
        f.Button1.PerformClick()
        Assert.Single(Opened(Of JWingPos3)())
        ' 4 is pressure and 2 the physical space, and 10 is the division count already in
        ' TextBox3.
        Assert.Equal(New Object() {4, 2, -100.0F, 50.0F, 10}, New Object() {Kvalue, KindSpace, VdispMin, VdispMax, NDisp})
    End Sub

    <Fact>
    Public Sub MainValuesHoldTheLiftAndNoNodeRow()
        Dim f As JWingPost = Post(Menu.MenuItem12)
        Dim lines As String() = f.TextBox4.Lines
        ' One lift line for each space, with every per-node row filtered out.
        Assert.Equal(2, lines.Count(Function(s) s.StartsWith("翼の揚力")))
        Assert.Contains(lines, Function(s) s.StartsWith("END"))
        Assert.DoesNotContain(lines, Function(s) IsNumeric(Split(s, ",")(0)))
    End Sub

    <Fact>
    Public Sub WingDataFileHoldsTheSurfaceAndTheMeshIsBack()
        Calculate(Menu)
        Dim x0 As Single() = X
        ' MenuItem4 saves the wing outline to wing_wing.dat, taking the default name from the
        ' dialog.
        Run(AddressOf Menu.MenuItem4.PerformClick)
        Dim lines As String() = File.ReadAllLines(Dir & "/wing_wing.dat")
        ' The file declares 80 nodes, one for each radial line.
        Assert.Equal("""節点数"",80", lines(2))
        ' The surface is the first node of each of the 80 radial lines of 11 nodes.
        Dim xs As New List(Of Single)
        For i = 0 To 79
            xs.Add(XT(11 * i + 1))
        Next
        ' The value read from this line must equal the x extent of the surface nodes.
        Assert.Equal(xs.Max() - xs.Min(), Val(Split(lines(84), ",")(1)), 0.0001)
        ' X must be the very array the mesh had before, not a copy.
        Assert.Same(x0, X)
        Assert.Equal(880, Npoint)
        ' A place that cannot take the file gets a message instead of an error.
        Run(Sub() DfileOut2("/proc/wing_wing.dat"))
        Assert.Equal({"ファイルエラー: データをファイルへ保存できません！"}, Seen)
    End Sub

    <Fact>
    Public Sub WingShapeOpensOnTheOutlineAndTheMeshIsBack()
        Calculate(Menu)
        Dim drawn As Integer = 0
        Run(Sub()
                ' While JWingSDraw is open, Npoint must hold the 80 surface nodes.
                Ui.Other = Sub(f)
                               If TypeOf f Is JWingSDraw Then drawn = Npoint : f.Close()
                           End Sub
                Menu.MenuItem5.PerformClick()
            End Sub)
        Assert.Equal(80, drawn)
        Assert.Equal(1, KindSDraw)
        ' Once the drawing closes, the mesh count is 880 again.
        Assert.Equal(880, Npoint)
    End Sub

    <Fact>
    Public Sub MissingResultFileOpensNoView()
        Mesh(Menu)
        ' A result file that does not exist gives one message and opens no post or vector form.
        Fy = Dir & "/none.res"
        Run(AddressOf Menu.MenuItem10.PerformClick)
        Assert.Equal({"ファイルエラー: 計算結果ファイルがありません！"}, Seen)
        Assert.Empty(Opened(Of JWingPost)())
        Assert.Empty(Opened(Of JWingPos6)())
    End Sub
End Class
