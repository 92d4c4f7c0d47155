''' <summary>
''' Fills the spec and flow dialogs from their menu items. It checks that valid entries are stored
''' and used, and that a non-numeric box stores nothing.
''' </summary>
Public Class InputTests
    Inherits UiTest

    ''' <summary>
    ''' Clicks the item, takes the first open form of type T, and types values into TextBox1,
    ''' TextBox2 and so on in order.
    ''' </summary>
    Private Function Entered(Of T As Form)(ByVal item As MenuItem, ParamArray values As String()) As T
        item.PerformClick()
        Dim f As T = Opened(Of T)()(0)
        For i = 0 To values.Length - 1
            f.Controls("TextBox" & (i + 1)).Text = values(i)
        Next
        Return f
    End Function

    <Fact>
    Public Sub TypedSpecIsStoredAndMeshed()
        Dim f As JWingAut1 = Entered(Of JWingAut1)(Menu.MenuFile2, "翼A", "2", "-0.2", "0.2", "4", "12")
        f.Button1.PerformClick()
        Assert.Equal(New Object() {"翼A", 2.0F, -0.2F, 0.2F, 4, 12, 1}, New Object() {Title, RC, XC2, YC2, NCalS, NX, KdataChange1})
        Run(AddressOf Menu.MenuItem13.PerformClick, DialogResult.No)
        ' NX = 12 gives 48 radial lines of 7 nodes, just as NX = 20 gives 80 lines of 11.
        Assert.Equal(7 * 48, Npoint)
        ' Node 1 lies at x = RC on the wing.
        Assert.Equal(2.0F, X(1), 3)
    End Sub

    <Fact>
    Public Sub BoxThatIsNotANumberIsRefused()
        RC = 1 : NX = 20
        Dim f As JWingAut1 = Entered(Of JWingAut1)(Menu.MenuFile2, "翼B", "3", "0", "0", "5", "abc")
        ' Run is needed here so the timer answers the message box.
        Run(AddressOf f.Button1.PerformClick)
        Assert.Equal({"入力エラー: 計算空間辺の分割数に数値を入力してください！"}, Seen)
        ' The dialog stays open, and the earlier values of RC, NX and the flag are untouched.
        Assert.True(f.Visible)
        Assert.Equal(1.0F, RC)
        Assert.Equal(20, NX)
        Assert.Equal(0, KdataChange1)
    End Sub

    <Fact>
    Public Sub TypedFlowConditionsReachTheCalculationAfterTheQuestion()
        Mesh(Menu)
        Dim f As JWingDat1 = Entered(Of JWingDat1)(Menu.MenuDFile2, "流れ", "10", "8", CStr(KPressSet), "0", "1.2")
        f.Button1.PerformClick()
        Assert.Equal(1, KdataChange)
        Fy = Dir & "/typed.res"
        ' Yes answers the warning that the data has changed, and the calculation then writes Fy.
        Run(AddressOf Menu.MenuItem17.PerformClick, DialogResult.Yes)
        Assert.StartsWith("データ変更の警告", Seen(0))
        ' With V = 10 and α = 8° (0.1396 rad), Γ = 40π·RC2·sin(0.1396 − ThetaS).
        Assert.Equal(4 * Math.PI * 10 * RC2 * Math.Sin(8 * Math.PI / 180 - ThetaS), Ganma, 2)
        Assert.True(File.Exists(Fy))
    End Sub
End Class
