''' <summary>The mouse in the drawing windows: middle-button pan and left-button zoom of an area.</summary>
Public Class DrawTests
    Inherits UiTest

    <Fact>
    Public Sub EachWindowPansByTheMiddleDragAndNotByAClick()
        For Each w In DrawingWindows(Menu)
            Dim pb As Control = w.Controls("PictureBox1")
            Drag(pb, MouseButtons.Middle, 100, 100, 140, 120)
            Drag(pb, MouseButtons.Middle, 300, 300, 300, 300)
            Dim pan = Function(name As String) w.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(w)
            Assert.Equal(New Object() {40.0F, 20.0F}, {pan("Xmove"), pan("Ymove")})
        Next
    End Sub

    <Fact>
    Public Sub ZoomTakesTheAreaFromThePressPointAndAClickFindsNoElement()
        Calculate(Menu)
        ' One window at a time, as they share the scale and the values drawn.
        For Each item In {Menu.MenuDFile4, Menu.MenuItem10, Menu.MenuItem11}
            item.PerformClick()
            If item IsNot Menu.MenuDFile4 Then Opened(Of JWingPost)()(0).Button1.PerformClick()
            Dim w As Form = Opened(Of Form)().Last()
            Dim pb As Control = w.Controls("PictureBox1")
            Dim all As Button = w.Controls("Button3")
            Run(Sub() Drag(pb, MouseButtons.Left, 150, 120, 250, 200, 350, 300), DialogResult.Yes)
            Dim down As Integer() = KdrawElem.Clone()
            Assert.InRange(down.Sum(), 1, Nelem - 1)
            ' Up and left past the first corner, then back to it: the same area.
            all.PerformClick()
            Run(Sub() Drag(pb, MouseButtons.Left, 350, 300, 100, 80, 150, 120), DialogResult.Yes)
            Assert.Equal(down, KdrawElem)
            ' A drag not taken, then a click above and left of it: that click alone is the area.
            all.PerformClick()
            Run(Sub() Drag(pb, MouseButtons.Left, 150, 120, 350, 300), DialogResult.No)
            Run(Sub() Drag(pb, MouseButtons.Left, 100, 80, 100, 80), DialogResult.Yes)
            Assert.Equal({"画像の拡大: 選択領域を拡大しますか？", "操作エラー: 拡大する要素がありません！"}, Seen)
            Assert.Equal(Nelem, KdrawElem.Sum())
            w.Close()
        Next
    End Sub
End Class
