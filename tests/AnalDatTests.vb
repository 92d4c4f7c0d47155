''' <summary>
''' Checks the analysis data file through the menu. It saves the meshed example and reads it back,
''' refuses a file of another kind, and keeps the recent-file list in order and in store.
''' </summary>
Public Class AnalDatTests
    Inherits UiTest

    <Fact>
    Public Sub MeshSavedThenReadBackFromTheMenu()
        Title = "例題" : RC = 1 : XC2 = -0.1 : YC2 = 0.1 : NCalS = 5 : NX = 20
        Velocity = 10 : Alpha = 5 : PressStd = 3 : Rou = 1.2
        ' MenuItem13 meshes the spec, and Yes to the save question writes Fm.
        Run(AddressOf Menu.MenuItem13.PerformClick, DialogResult.Yes)
        Assert.Equal(Dir & "/wing.dat", Fm)
        ' Copies are taken because the ReDim below replaces the arrays.
        Dim x0 As Single() = X.Clone(), y0 As Single() = Y.Clone(), nn0 As Integer(,) = NNelem.Clone()
        Dim kp As Integer = KPressSet
        ' Wipes the mesh and the flow values so that every later match must come from the file.
        ReDim X(1), Y(1), NNelem(1, 4)
        Npoint = 0 : Nelem = 0 : Velocity = 0 : Alpha = 0 : KPressSet = 0 : PressStd = 0 : Rou = 0 : Fy = ""
        ' Set to 1 so the test can show that a successful read resets it to 0.
        KdataChange = 1
        Run(AddressOf Menu.MenuDFile1.PerformClick, DialogResult.Yes)
        ' NX = 20 gives 80 radial lines of 11 nodes, so 880 nodes, and 80 × 10 = 800 elements.
        Assert.Equal(New Object() {880, 800, 10.0F, 5.0F, kp, 3.0F, 1.2F, 0}, New Object() {Npoint, Nelem, Velocity, Alpha, KPressSet, PressStd, Rou, KdataChange})
        Assert.Equal(nn0, NNelem)
        For i = 1 To Npoint
            Assert.Equal(x0(i), X(i), 0.0001)
            Assert.Equal(y0(i), Y(i), 0.0001)
        Next
        Assert.Equal(Dir & "/wing.res", Fy)
        ' Start sets KdataBackup to 1, so reading made wing.bak.
        Assert.True(File.Exists(Dir & "/wing.bak"))
    End Sub

    <Fact>
    Public Sub FileOfAnotherKindIsRefusedAndTheMeshStays()
        Mesh(Menu)
        Fm = Dir & "/other.dat"
        ' DfileOut2 writes the wing outline format, which the data reader must reject without
        ' touching the loaded mesh.
        Run(Sub() DfileOut2(Fm))
        Run(AddressOf Menu.MenuDFile1.PerformClick)
        Assert.Contains("データエラー: データファイルが違います！", Seen)
        Assert.Equal(880, Npoint)
        Assert.Equal(RC, X(1), 3)
    End Sub

    <Fact>
    Public Sub RecentFilesAreListedNewestFirstAndOpenFromBothMenus()
        Mesh(Menu)
        Dim names As String() = {Dir & "/a.dat", Dir & "/b.dat", Dir & "/c.dat"}
        For Each n In names
            Title = n : Fm = n
            Run(AddressOf Menu.MenuIDFile3.PerformClick)
        Next
        Fm = names(1)
        Run(AddressOf Menu.MenuDFile1.PerformClick)
        ' Saving a, b, c and then opening b leaves the order b, c, a.
        Assert.Equal({names(1), names(2), names(0), Nothing}, {UFileA(1), UFileA(2), UFileA(3), UFileA(4)})
        ' Clearing the array and calling UseFileAIn shows the list was kept in store, not only in
        ' memory.
        Array.Clear(UFileA, 0, 7)
        UseFileAIn()
        Assert.Equal({names(1), names(2), names(0), Nothing}, {UFileA(1), UFileA(2), UFileA(3), UFileA(4)})
        ' Both lists hold the analysis data files and refresh on popup.
        For Each list In {Menu.MenuItem1, Menu.MenuItem3}
            ' OnPopup is protected, so reflection raises it to rebuild the entries.
            list.GetType().GetMethod("OnPopup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
            Assert.Equal("1: " & names(1), list.MenuItems(0).Text)
            Assert.True(list.MenuItems(0).Enabled)
            Assert.Equal("", list.MenuItems(3).Text)
            Assert.False(list.MenuItems(3).Enabled)
        Next
        ' The third entry is a, whose saved title is its own path.
        Run(AddressOf Menu.UseFileA3.PerformClick)
        Assert.Equal(names(0), Title)
        ' Opening a moves it to the head: a, b, c.
        Run(AddressOf Menu.UseFileB3.PerformClick)
        Assert.Equal(names(2), Title)
    End Sub
End Class
