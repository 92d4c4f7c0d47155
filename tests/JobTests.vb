''' <summary>
''' Covers the spec file (saved, read back, locked, too short, unwritable), the example mesh, and
''' the calculated circulation, lift and drag in both spaces. It also covers the drawing windows,
''' element picking, and refusing to exit.
''' </summary>
Public Class JobTests
    Inherits UiTest

    <Fact>
    Public Sub SpecFileSavedAndReadBackWithBackup()
        Title = "仕様" : RC = 1 : XC2 = -0.1 : YC2 = 0.1 : NCalS = 5 : NX = 20
        ' MenuFile3 saves the spec to Fspec.
        Run(AddressOf Menu.MenuFile3.PerformClick)
        Assert.True(File.Exists(Fspec))
        RC = 2 : XC2 = 0 : NX = 8 : Title = ""
        ' MenuFile1 reads Fspec back over the changed values, first backing it up as wing.bak.
        Run(AddressOf Menu.MenuFile1.PerformClick)
        Assert.Equal(New Object() {"仕様", 1.0F, -0.1F, 0.1F, 5, 20}, New Object() {Title, RC, XC2, YC2, NCalS, NX})
        Assert.True(File.Exists(Dir & "/wing.bak"))
    End Sub

    <Fact>
    Public Sub SpecFileThatCannotBeOpenedReadOrSavedIsReportedOnceAndNotRecorded()
        Title = "仕様" : RC = 1 : XC2 = -0.1 : YC2 = 0.1 : NCalS = 5 : NX = 20
        Run(AddressOf Menu.MenuFile3.PerformClick)
        KdataBackup = 0
        ' The exclusive lock makes the open fail, so only the open error shows.
        Using held As New FileStream(Fspec, FileMode.Open, FileAccess.Read, FileShare.None)
            Run(AddressOf Menu.MenuFile1.PerformClick)
        End Using
        Assert.Equal({"オープンエラー: 指定されたデータファイルが開けません！"}, Seen)
        ' A file holding only the title and one value must fail in reading.
        File.WriteAllLines(Dir & "/short.aus", {"""短い""", """基本円の半径a"",2"})
        Fspec = Dir & "/short.aus"
        Run(AddressOf Menu.MenuFile1.PerformClick)
        Assert.Equal({"ファイルエラー: 元データファイルを読み込めません！"}, Seen)
        ' The temp file still names the last file read or saved.
        Dim last = Function() File.ReadAllLines(Dir & "/JoukoWing.tmp")(0).Trim(""""c)
        Assert.Equal(Dir & "/wing.aus", last())
        ' A path under /proc cannot take a file, so the save must fail.
        Fspec = "/proc/wing.aus"
        KdataChange1 = 1
        Run(AddressOf Menu.MenuFile3.PerformClick)
        Assert.Contains("ファイルエラー: データをファイルへ保存できません！", Seen)
        ' The change flag stays raised because nothing was saved.
        Assert.Equal(1, KdataChange1)
        Assert.Equal(Dir & "/wing.aus", last())
    End Sub

    <Fact>
    Public Sub MeshOfTheExample()
        Mesh(Menu)
        Assert.Equal(880, Npoint)
        Assert.Equal(800, Nelem)
        ' The KPressSet node lies at (−5, 0) and node 1 at (RC, 0).
        Assert.Equal(-5.0F, X(KPressSet), 3)
        Assert.Equal(0.0F, Y(KPressSet), 3)
        Assert.Equal(RC, X(1), 3)
        Assert.Equal(0.0F, Y(1), 3)
    End Sub

    <Fact>
    Public Sub CalculationWritesCirculationAndLift()
        Calculate(Menu)
        ' With V = 10 and α = 5° (0.0873 rad), Γ = 40π·RC2·sin(0.0873 − ThetaS).
        Dim expected As Double = 4 * Math.PI * 10 * RC2 * Math.Sin(5 * Math.PI / 180 - ThetaS)
        Assert.Equal(expected, Ganma, 2)
        Dim lines As String() = File.ReadAllLines(Fy)
        ' The physical block follows the computation block. A search from its heading finds the
        ' physical lift, and a search from 0 finds the computation-space one.
        Dim phys As Integer = Array.FindIndex(lines, Function(s) s.Contains("＜物理空間の結果出力＞"))
        Dim lift As Double = ResultValue(lines, "翼の揚力", phys)
        Dim drag As Double = ResultValue(lines, "翼の抗力", phys)
        ' Lift must come within 1% of ρVΓ; with ρ = 1.2 and V = 10 that is 12Γ.
        Assert.InRange(lift, 0.99 * Rou * Velocity * Ganma, 1.01 * Rou * Velocity * Ganma)
        Assert.InRange(drag, -0.02 * lift, 0.02 * lift)
        ' The circle in the computation space meets the same stream at the same angle.
        lift = ResultValue(lines, "翼の揚力", 0)
        drag = ResultValue(lines, "翼の抗力", 0)
        Assert.InRange(lift, 0.99 * Rou * Velocity * Ganma, 1.01 * Rou * Velocity * Ganma)
        Assert.InRange(drag, -0.02 * lift, 0.02 * lift)
    End Sub

    <Fact>
    Public Sub CalculationBeforeAnyDataFileIsSavedSaysItCannotWriteTheResult()
        Mesh(Menu)
        ' With no result file name, the calculation must report it and open no result window.
        Fy = ""
        Velocity = 10 : Alpha = 5 : Rou = 1.2 : PressStd = 0
        Run(AddressOf Menu.MenuItem17.PerformClick)
        Assert.Equal({"ファイルエラー: 計算結果をファイルへ出力できません！"}, Seen)
        Assert.Empty(Opened(Of JWingCal3)())
    End Sub

    <Fact>
    Public Sub SpecAndMeshDrawingsDrawAndFindTheElementUnderAPoint()
        Mesh(Menu)
        ' Zeroing the scale first shows that each drawing window set it.
        XYscale = 0
        Menu.MenuFile4.PerformClick()
        Assert.True(XYscale > 0)
        XYscale = 0
        Menu.MenuDFile4.PerformClick()
        Assert.True(XYscale > 0)
        Dim draw As Elem2DDraw = Opened(Of Elem2DDraw)()(0)
        ' The centre of element 123 lies inside it and in no element before it.
        Dim xm, ym As Single
        ' The corner mean of element 123 serves as a point inside it.
        For i = 1 To 4
            xm += X(NNelem(123, i)) / 4 : ym += Y(NNelem(123, i)) / 4
        Next
        Dim kx As Integer
        ' The search runs over elements 1 to Nelem and returns the element found in kx.
        draw.MouseElemSearch(1, Nelem, kx, xm, ym)
        Assert.Equal(123, kx)
    End Sub

    <Fact>
    Public Sub ExitWithUnsavedDataAnsweredNoKeepsRunning()
        KdataChange = 1
        ' No to the exit question leaves the program open and the unsaved flag raised.
        Run(AddressOf Menu.MenuItem8.PerformClick, DialogResult.No)
        Assert.Single(Seen)
        Assert.Equal(1, KdataChange)
        Assert.True(Menu.Visible)
    End Sub
End Class
