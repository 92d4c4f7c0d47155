<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program's main window in a temporary folder and answers its dialogs: a timer ticks
''' inside the modal loops and acts on the innermost open form only.
''' </summary>
Friend Module Ui
    ''' <summary>Answers for the coming message boxes, in order; OK once they run out.</summary>
    Friend Answers As New Queue(Of DialogResult)
    ''' <summary>Caption and text of every message box answered.</summary>
    Friend Seen As New List(Of String)
    Friend Dir As String
    ''' <summary>Called on a tick for an innermost form that is neither a message box nor a file dialog.</summary>
    Friend Other As Action(Of Form)
    Private Done As Form

    ''' <summary>
    ''' Shows the main window, then points DirOpen and the file names at a new folder, whose name
    ''' holds a period as many users' folders do.
    ''' </summary>
    Friend Function Start() As JWingMenu
        Dim menu As New JWingMenu
        menu.Show()
        Dir = Path.Combine(Path.GetTempPath(), "jw." & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        DirOpen = Dir
        Fspec = Dir & "/wing.aus" : Fm = Dir & "/wing.dat" : Fy = Dir & "/wing.res"
        KdataChange = 0 : KdataChange1 = 0 : KdataBackup = 1
        Array.Clear(UFileA, 0, 7)
        Return menu
    End Function

    ''' <summary>Runs act while the timer answers, with the given answers queued first.</summary>
    Friend Sub Run(ByVal act As Action, ParamArray answers As DialogResult())
        Ui.Answers = New Queue(Of DialogResult)(answers)
        Other = Nothing
        Seen.Clear()
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, AddressOf OnTick
        t.Start()
        Try
            act()
        Finally
            t.Stop()
            t.Dispose()
        End Try
    End Sub

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs)
        Dim open As New List(Of Form)
        For Each f As Form In Application.OpenForms
            If Not f.IsDisposed Then open.Add(f)
        Next
        If open.Count = 0 Then Exit Sub
        Dim top As Form = open(open.Count - 1)
        If top Is Done Then Exit Sub
        If top.GetType().Name = "MessageBoxForm" Then
            Done = top
            Seen.Add(top.Text & ": " & CStr(top.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(top)))
            top.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
        ElseIf top.Text = "Open" Or top.Text = "Save As" Then
            Dim b As Button = FindButton(top, If(top.Text = "Open", "Open", "Save"))
            If b IsNot Nothing Then
                Done = top
                top.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick))
            End If
        ElseIf Other IsNot Nothing Then
            Other(top)
        End If
    End Sub

    Private Function FindButton(ByVal c As Control, ByVal text As String) As Button
        For Each child As Control In c.Controls
            If TypeOf child Is Button AndAlso child.Text = text Then Return CType(child, Button)
            Dim b As Button = FindButton(child, text)
            If b IsNot Nothing Then Return b
        Next
        Return Nothing
    End Function

    ''' <summary>The example: sets the spec and meshes it from the menu, answering No to saving.</summary>
    Friend Sub Mesh(ByVal menu As JWingMenu)
        Title = "例題" : RC = 1 : XC2 = -0.1 : YC2 = 0.1 : NCalS = 5 : NX = 20
        Run(AddressOf menu.MenuItem13.PerformClick, DialogResult.No)
    End Sub

    ''' <summary>Meshes the example and runs the calculation from the menu, writing Fy.</summary>
    Friend Sub Calculate(ByVal menu As JWingMenu)
        Mesh(menu)
        Velocity = 10 : Alpha = 5 : Rou = 1.2 : PressStd = 0
        Run(AddressOf menu.MenuItem17.PerformClick)
    End Sub

    ''' <summary>The number on the first line from line start on that begins with label.</summary>
    Friend Function ResultValue(ByVal lines As String(), ByVal label As String, ByVal start As Integer) As Double
        Return Val(Split(lines(Array.FindIndex(lines, start, Function(s) s.StartsWith(label))), ",")(1))
    End Function

    ''' <summary>The per-node rows (node, potential, stream function, u, v, pressure) of a block of Fy.</summary>
    Friend Function Rows(ByVal heading As String) As Double()()
        Dim lines As String() = File.ReadAllLines(Fy)
        Dim first As Integer = Array.FindIndex(lines, Function(s) s.Contains(heading)) + 2
        Dim r(Npoint - 1)() As Double
        For i = 0 To Npoint - 1
            r(i) = Array.ConvertAll(Split(lines(first + i), ","), Function(v) Val(v))
        Next
        Return r
    End Function

    ''' <summary>The four drawing windows of the calculated example: spec, mesh, vectors, contours.</summary>
    Friend Function DrawingWindows(ByVal menu As JWingMenu) As List(Of Form)
        Calculate(menu)
        menu.MenuFile4.PerformClick()
        menu.MenuDFile4.PerformClick()
        menu.MenuItem10.PerformClick()
        Opened(Of JWingPost)()(0).Button1.PerformClick()
        menu.MenuItem11.PerformClick()
        Opened(Of JWingPost)()(0).Button1.PerformClick()
        Return New List(Of Form) From {Opened(Of JWingSDraw)()(0), Opened(Of Elem2DDraw)()(0), Opened(Of JWingPos6)()(0), Opened(Of JWingPos3)()(0)}
    End Function

    ''' <summary>Presses the button at the first point, moves through the others and releases at the last.</summary>
    Friend Sub Drag(ByVal c As Control, ByVal button As MouseButtons, ParamArray xy As Integer())
        Dim raise = Sub(name As String, i As Integer) GetType(Control).GetMethod("OnMouse" & name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New MouseEventArgs(button, 1, xy(i), xy(i + 1), 0)})
        raise("Down", 0)
        For i = 2 To xy.Length - 2 Step 2
            raise("Move", i)
        Next
        raise("Up", xy.Length - 2)
    End Sub

    ''' <summary>The forms of type T that are open now (Mono keeps a form that closed in its Load in OpenForms).</summary>
    Friend Function Opened(Of T As Form)() As List(Of T)
        Dim l As New List(Of T)
        For Each f As Form In Application.OpenForms
            If TypeOf f Is T AndAlso Not f.IsDisposed Then l.Add(CType(f, T))
        Next
        Return l
    End Function
End Module

''' <summary>Each test starts the main window in a new folder and closes every window afterwards.</summary>
Public MustInherit Class UiTest
    Implements IDisposable
    Friend ReadOnly Menu As JWingMenu = Ui.Start()

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Ui.Opened(Of Form)()
            f.Close()
        Next
        Directory.Delete(Ui.Dir, True)
    End Sub
End Class
