''' <summary>
''' Main menu form. Almost every handler first writes module-level values that it shares with the
''' other forms, such as InOut, KindPost, KindSDraw, Fm, the axis limits and the mesh arrays, and
''' only then shows a new instance of another form, so any new handler must set those values before
''' calling Show. Handlers that start analysis or post-processing, or end the process, go through
''' DataStoreCheck first and stop when it reports No. Two six-entry recent-file menus are rebuilt
''' from UFileA and UFileB, but only when the KnewUFileA or KnewUFileB flag is set. The backup
''' option is read at load time by OptFileIn and written by OptFileOut whenever it is toggled.
''' </summary>
Public Class JWingMenu
    ''' <summary>
    ''' Set to 1 only by the OpenFileDialog1.FileOk handler. DataPrint resets it to 0 before each
    ''' dialog, so a value above 0 afterwards means the user accepted a file rather than cancelling.
    ''' </summary>
    Dim KfileOK As Integer
    ' Data print sub 
    Private Sub DataPrint()
        ' When Fm is empty, TmpFileIn is called before Fm is used as the dialog's initial file
        ' name.
        If Fm = "" Then
            TmpFileIn()
        End If
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        ' FilterIndex is 1-based, so 2 selects the second filter pair, the *.dat one.
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        ' The result of ShowDialog is ignored. Acceptance is detected through KfileOK instead, and
        ' the file must also exist before it is printed.
        OpenFileDialog1.ShowDialog()
        Dim Filename As String
        Filename = OpenFileDialog1.FileName
        If KfileOK > 0 And System.IO.File.Exists(Filename) = True Then
            DataFilePrint("入力データファイル名＝" + Filename, Filename)
        End If
    End Sub
    Private Sub MeshGenerate()
        ' CircleSet runs before RC and the circle values XC2, YC2, RC2 and ThetaS are read below.
        CircleSet()
        ' The plot window is a square centred on the origin with half-width NCalS*RC. For example,
        ' NCalS=5 and RC=1 give -5..5 on both axes.
        XaxisMin = -NCalS * RC
        XaxisMax = NCalS * RC
        YaxisMin = -NCalS * RC
        YaxisMax = NCalS * RC
        Dim n1, k1 As Integer
        Dim NNC As Integer
        ' Assigning the result of "/" to an Integer rounds to the nearest even number. NX=20 gives
        ' n1=10, NX=7 gives 4 and NX=5 gives 2.
        n1 = NX / 2
        ' NNC is the number of points around one ring, 8 per unit of n1. For example, n1=10 gives
        ' NNC=80.
        NNC = 8 * n1
        ' Each array is dimensioned to NNC, so it holds NNC+1 elements, indexed 0..NNC.
        Dim XC1(NNC), YC1(NNC), XS1(NNC), YS1(NNC) As Single
        CircleMesh(k1, NNC, ThetaS, XC2, YC2, RC2, XC1, YC1)
        SideMesh(k1, NNC, XaxisMin, XaxisMax, YaxisMin, YaxisMax, XS1, YS1)
        ' There are n1+1 rings of NNC points and n1 bands of NNC quadrilateral elements. For
        ' example, n1=10 and NNC=80 give Npoint=880 and Nelem=800.
        Npoint = (n1 + 1) * NNC
        ' ReDim without Preserve replaces any earlier mesh held in the shared X and Y arrays.
        ReDim X(Npoint), Y(Npoint)
        PointGene(NNC, n1, XC1, YC1, XS1, YS1, X, Y)
        Nelem = n1 * NNC
        ' NNelem holds the four node numbers of each element.
        ReDim NNelem(Nelem, 4)
        ElemGene(NNC, n1, NNelem)
    End Sub
    Private Sub UFileAOpen(ByVal i As Integer)
        ' Fm is set to the chosen recent entry and InOut to 0 before the form is shown, because
        ' both values are shared state.
        Fm = UFileA(i)
        InOut = 0
        Dim AnalDat6 As New AnalDat6
        AnalDat6.Show()
    End Sub
    Private Sub UFileAtreat()
        ' Slots 1..6 are handled the same way: a non-empty entry enables its menu item and shows a
        ' numbered caption, and an empty entry disables the item and clears its text.
        If UFileA(1) <> "" Then
            UseFileA1.Enabled = True
            UseFileA1.Text = "1: " & UFileA(1)
        Else
            UseFileA1.Enabled = False
            UseFileA1.Text = ""
        End If
        If UFileA(2) <> "" Then
            UseFileA2.Enabled = True
            UseFileA2.Text = "2: " & UFileA(2)
        Else
            UseFileA2.Enabled = False
            UseFileA2.Text = ""
        End If
        If UFileA(3) <> "" Then
            UseFileA3.Enabled = True
            UseFileA3.Text = "3: " & UFileA(3)
        Else
            UseFileA3.Enabled = False
            UseFileA3.Text = ""
        End If
        If UFileA(4) <> "" Then
            UseFileA4.Enabled = True
            UseFileA4.Text = "4: " & UFileA(4)
        Else
            UseFileA4.Enabled = False
            UseFileA4.Text = ""
        End If
        If UFileA(5) <> "" Then
            UseFileA5.Enabled = True
            UseFileA5.Text = "5: " & UFileA(5)
        Else
            UseFileA5.Enabled = False
            UseFileA5.Text = ""
        End If
        If UFileA(6) <> "" Then
            UseFileA6.Enabled = True
            UseFileA6.Text = "6: " & UFileA(6)
        Else
            UseFileA6.Enabled = False
            UseFileA6.Text = ""
        End If
        ' Clearing the flag makes the popup handler skip rebuilding until KnewUFileA is set again.
        KnewUFileA = 0
    End Sub
    Private Sub UFileBOpen(ByVal i As Integer)
        Fm = UFileB(i)
        InOut = 0
        Dim AnalDat6 As New AnalDat6
        AnalDat6.Show()
    End Sub
    Private Sub UFileBtreat()
        If UFileB(1) <> "" Then
            UseFileB1.Enabled = True
            UseFileB1.Text = "1: " & UFileB(1)
        Else
            UseFileB1.Enabled = False
            UseFileB1.Text = ""
        End If
        If UFileB(2) <> "" Then
            UseFileB2.Enabled = True
            UseFileB2.Text = "2: " & UFileB(2)
        Else
            UseFileB2.Enabled = False
            UseFileB2.Text = ""
        End If
        If UFileB(3) <> "" Then
            UseFileB3.Enabled = True
            UseFileB3.Text = "3: " & UFileB(3)
        Else
            UseFileB3.Enabled = False
            UseFileB3.Text = ""
        End If
        If UFileB(4) <> "" Then
            UseFileB4.Enabled = True
            UseFileB4.Text = "4: " & UFileB(4)
        Else
            UseFileB4.Enabled = False
            UseFileB4.Text = ""
        End If
        If UFileB(5) <> "" Then
            UseFileB5.Enabled = True
            UseFileB5.Text = "5: " & UFileB(5)
        Else
            UseFileB5.Enabled = False
            UseFileB5.Text = ""
        End If
        If UFileB(6) <> "" Then
            UseFileB6.Enabled = True
            UseFileB6.Text = "6: " & UFileB(6)
        Else
            UseFileB6.Enabled = False
            UseFileB6.Text = ""
        End If
        ' Clearing the flag makes the popup handler skip rebuilding until KnewUFileB is set again.
        KnewUFileB = 0

    End Sub
    Private Sub MenuFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile1.Click
        ' When KdataChange1 shows unsaved specification changes, Yes discards them by clearing the
        ' flag and continues, and No leaves the menu without opening anything.
        If KdataChange1 > 0 Then
            Dim Res As String
            Res = Fspec + "仕様ータファイルが変更されていますが、保存なしでよいですか？"
            Dim Ans As MsgBoxResult
            Ans = MsgBox(Res, MsgBoxStyle.YesNo, "仕様データ変更の警告")
            If Ans = MsgBoxResult.Yes Then
                KdataChange1 = 0
            Else
                Exit Sub
            End If
        End If
        ' InOut is 0 here and 1 in MenuFile3_Click. Otherwise both handlers open the same form.
        InOut = 0
        Dim JWingAut6 As New JWingAut6
        JWingAut6.Show()
    End Sub
    Private Sub MenuFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile2.Click
        Dim JWingAut1 As New JWingAut1
        JWingAut1.Show()
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' FileOk is raised only when the user accepts a file name, not when the dialog is
        ' cancelled.
        KfileOK = 1
    End Sub

    Private Sub JWingMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' DirOpen starts at the folder the application was started from.
        DirOpen = Application.StartupPath '起動時ディレクトリを開く
        Dim Str, Str1, Str2, Str3 As String
        Str1 = "ジューコフスキー翼の流れを解析"
        Str2 = "写像前（計算空間）のデータを入力設定"
        Str3 = "写像後（物理空間）と一緒にファイル出力"
        ' A CR+LF pair is placed twice between the three strings, so the label shows a blank line
        ' between them.
        Dim Ender As String = Chr(13) + Chr(10)
        Str = Str1 + Ender + Ender + Str2 + Ender + Ender + Str3
        Label1.Text = Str
        ' KdataBackup defaults to 1 before OptFileIn runs. The menu check is set only if the value
        ' is still above 0 afterwards.
        KdataBackup = 1
        OptFileIn()
        If KdataBackup > 0 Then
            MenuItem14.Checked = True
        End If
        ' UseFileAIn must run before UFileAtreat, which builds the menu captions from UFileA.
        UseFileAIn()
        UFileAtreat()
        ' Both recent lists are the analysis data files, so UFileB is UFileA's list.
        UFileB = UFileA
        UFileBtreat()
    End Sub
    Private Sub UseFileA1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA1.Click
        UFileAOpen(1)
    End Sub

    Private Sub UseFileA2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA2.Click
        UFileAOpen(2)
    End Sub

    Private Sub UseFileA3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA3.Click
        UFileAOpen(3)
    End Sub

    Private Sub UseFileA4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA4.Click
        UFileAOpen(4)
    End Sub

    Private Sub UseFileA5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA5.Click
        UFileAOpen(5)
    End Sub

    Private Sub UseFileA6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA6.Click
        UFileAOpen(6)
    End Sub

    Private Sub UseFileA_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Popup
        ' The recent-file items are rebuilt only when the flag shows the list has changed since
        ' the last rebuild.
        If KnewUFileA > 0 Then
            UFileAtreat()
        End If
    End Sub

    Private Sub UseFileB_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Popup
        If KnewUFileB > 0 Then
            UFileBtreat()
        End If
    End Sub

    Private Sub MenuDFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDFile1.Click
        Dim Kreq As Integer
        ' DataStoreCheck returning No in Kreq cancels the action. Every other value proceeds.
        DataStoreCheck(Kreq)
        If Kreq = MsgBoxResult.No Then
            Exit Sub
        End If
        InOut = 0
        Dim AnalDat6 As New AnalDat6
        AnalDat6.Show()
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MenuItem2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        ' The check mark and KdataBackup are toggled together and then saved at once by
        ' OptFileOut, so the choice persists without any other save step.
        If MenuItem14.Checked = True Then
            MenuItem14.Checked = False
            KdataBackup = 0
        Else
            MenuItem14.Checked = True
            KdataBackup = 1
        End If
        OptFileOut()
    End Sub

    Private Sub MenuFile3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile3.Click
        ' InOut=1 here and InOut=0 in MenuFile1_Click select different uses of the same JWingAut6
        ' form.
        InOut = 1
        Dim JWingAut6 As New JWingAut6
        JWingAut6.Show()
    End Sub

    Private Sub MenuFile4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile4.Click
        ' The axis limits are computed the same way as in MeshGenerate, and KindSDraw is set to 0
        ' before the drawing form is shown.
        CircleSet()
        XaxisMin = -NCalS * RC
        XaxisMax = NCalS * RC
        YaxisMin = -NCalS * RC
        YaxisMax = NCalS * RC
        KindSDraw = 0
        Dim JWingSDraw As New JWingSDraw
        JWingSDraw.Show()
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        Dim Kreq As Integer
        DataStoreCheck(Kreq)
        If Kreq = MsgBoxResult.No Then
            Exit Sub
        End If
        ' KindPost tells the new JWingPost which view to use. MenuItem10 sets 0, MenuItem11 sets
        ' 1, MenuItem7 and MenuItem12 set 2, MenuItem4 sets 3 and MenuItem5 sets 4.
        KindPost = 2
        Dim JWingPost As New JWingPost
        JWingPost.Show()
    End Sub
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Dim Kreq As Integer
        ' End terminates the process at once. It is reached only after DataStoreCheck has not
        ' returned No.
        DataStoreCheck(Kreq)
        If Kreq = MsgBoxResult.No Then
            Exit Sub
        End If
        End
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        Dim Kreq As Integer
        DataStoreCheck(Kreq)
        If Kreq = MsgBoxResult.No Then
            Exit Sub
        End If
        ' KindPost must be assigned before Show, because the new form reads the shared value.
        KindPost = 0
        Dim JWingPost As New JWingPost
        JWingPost.Show()
    End Sub

    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Dim Kreq As Integer
        DataStoreCheck(Kreq)
        If Kreq = MsgBoxResult.No Then
            Exit Sub
        End If
        KindPost = 1
        Dim JWingPost As New JWingPost
        JWingPost.Show()

    End Sub

    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        Dim Kreq As Integer
        DataStoreCheck(Kreq)
        If Kreq = MsgBoxResult.No Then
            Exit Sub
        End If
        KindPost = 2
        Dim JWingPost As New JWingPost
        JWingPost.Show()
    End Sub

    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        Dim Kreq As Integer
        DataStoreCheck(Kreq)
        If Kreq = MsgBoxResult.No Then
            Exit Sub
        End If
        ' The same DataStoreCheck gate as the post-processing items runs before the calculation
        ' form is opened.
        Dim PotFlowCalc As New JWingCal3
        PotFlowCalc.Show()
    End Sub

    Private Sub MenuDFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDFile2.Click
        Dim JWingDat1 As New JWingDat1
        JWingDat1.Show()
    End Sub

    Private Sub MenuIDFile3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIDFile3.Click
        ' InOut=1 opens AnalDat6 in the other mode from the one used by MenuDFile1 and the
        ' recent-file items, which use 0.
        InOut = 1
        Dim AnalDat6 As New AnalDat6
        AnalDat6.Show()
    End Sub

    Private Sub MenuDFile4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDFile4.Click
        ' ReDim clears earlier flags. Indices 1..Nelem are then set to 1 and index 0 stays 0. If
        ' Nelem is 0, the loop from 1 to 0 runs no iterations.
        ReDim KdrawElem(Nelem)
        KnumSize = 8
        ' KE1 and KE2 are shared with the drawing form as the element range covering the whole
        ' mesh.
        KE1 = 1 : KE2 = Nelem
        For i As Integer = KE1 To KE2
            KdrawElem(i) = 1
        Next
        CircleSet()
        Dim Elem2DDraw As New Elem2DDraw
        Elem2DDraw.Show()

    End Sub
    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        Dim Pban As String = ""
        ' The mesh is generated into the shared arrays before the question is asked, so answering
        ' No keeps the new mesh in memory without saving it.
        MeshGenerate()
        Dim Ans As MsgBoxResult
        Ans = MsgBox("生成データをファイルへ保存しますか？", MsgBoxStyle.YesNo, "計算終了確認")
        If Ans = MsgBoxResult.Yes Then
            ' When Fspec is set, the output file defaults to the base name that FileName leaves in
            ' Pban plus ".dat". When Fspec is empty, Fm is left unchanged.
            If Fspec <> "" Then
                FileName(Fspec, Pban)
                Fm = Pban + ".dat"
            End If
            ' InOut=1 is set before AnalDat6 is shown, as in MenuIDFile3_Click.
            InOut = 1
            Dim AnalDat6 As New AnalDat6
            AnalDat6.Show()
        End If
    End Sub

    Private Sub UseFileB1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB1.Click
        UFileBOpen(1)
    End Sub

    Private Sub UseFileB2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB2.Click
        UFileBOpen(2)
    End Sub

    Private Sub UseFileB3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB3.Click
        UFileBOpen(3)
    End Sub

    Private Sub UseFileB4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB4.Click
        UFileBOpen(4)
    End Sub

    Private Sub UseFileB5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB5.Click
        UFileBOpen(5)
    End Sub

    Private Sub UseFileB6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB6.Click
        UFileBOpen(6)
    End Sub

    Private Sub MenuItem4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click

        Dim Kreq As Integer
        DataStoreCheck(Kreq)
        If Kreq = MsgBoxResult.No Then
            Exit Sub
        End If
        ' The post-processing form is opened with KindPost set to 3.
        KindPost = 3
        Dim JWingPost As New JWingPost
        JWingPost.Show()
    End Sub

    Private Sub MenuItem5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click

        Dim Kreq As Integer
        DataStoreCheck(Kreq)
        If Kreq = MsgBoxResult.No Then
            Exit Sub
        End If
        ' The post-processing form is opened with KindPost set to 4.
        KindPost = 4
        Dim JWingPost As New JWingPost
        JWingPost.Show()
    End Sub
End Class
