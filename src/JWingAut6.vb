''' <summary>
''' Loads or saves a small parameter file, chosen through a file dialog, and then closes itself.
''' InOut picks the direction. The dialogs' FileOk handlers set KfileOK, and Load checks it before
''' reading or writing. A failed read or save clears it again, so neither KdataChange1 nor the
''' temp-file record is updated. Before a read, a .bak copy is made if KdataBackup is positive.
''' </summary>
Public Class JWingAut6
    ''' <summary>
    ''' Only a FileOk event sets this to 1, and Load first resets it to 0, so a cancelled dialog
    ''' leaves it 0 and nothing is read or written.
    ''' </summary>
    Dim KfileOK As Integer
    Private Sub SpecFileIn()
        Dim ix As Integer, fxx As String = ""

        If KdataBackup > 0 Then
            FileName(Fspec, fxx)
            fxx = fxx + ".bak"
            ' File.Copy does not overwrite, so an existing backup is deleted first or the copy
            ' would throw. A folder that cannot take the backup, e.g. a read-only one, only gets a
            ' message and the file is still read.
            Try
                If System.IO.File.Exists(fxx) Then
                    System.IO.File.Delete(fxx)
                End If
                System.IO.File.Copy(Fspec, fxx)
            Catch ex As Exception
                MsgBox("バックアップファイルを作成できません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            End Try
        End If
        Try
            ' ix is passed ByRef so the Catch can close the file number that SpecFileInput opened
            ' if a read throws partway through; KdataChange1 is cleared only after a complete
            ' read.
            SpecFileInput(Fspec, ix)
            KdataChange1 = 0

        Catch ex As Exception
            FileClose(ix)
            MsgBox("元データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            KfileOK = 0
            Me.Close()
        End Try

    End Sub
    Private Sub SpecFileInput(ByVal fxx As String, ByRef ii As Integer)
        Dim xt As String = ""

        ii = FreeFile()
        FileOpen(ii, fxx, OpenMode.Input)
        ' Title fills the first record, and each later value follows a label that is read into xt
        ' and discarded, so the order must match the WriteLine calls in SpecFileOut.
        Input(ii, Title)
        Input(ii, xt) : Input(ii, RC)
        Input(ii, xt) : Input(ii, XC2)
        Input(ii, xt) : Input(ii, YC2)
        Input(ii, xt) : Input(ii, NCalS)
        Input(ii, xt) : Input(ii, NX)
        FileClose(ii)
    End Sub
    Private Sub SpecFileOut(ByVal fxx As String)
        Dim ii As Integer

        Try
            ii = FreeFile()
            FileOpen(ii, fxx, OpenMode.Output)
            ' Each WriteLine writes one line of comma-separated fields, so every label lands on
            ' the same line as its value, as SpecFileInput expects.
            WriteLine(ii, Title)
            WriteLine(ii, "基本円の半径a", RC)
            WriteLine(ii, "第２円中心のX座標", XC2)
            WriteLine(ii, "第２円中心のY座標", YC2)
            WriteLine(ii, "計算空間辺の長さ倍率", NCalS)
            WriteLine(ii, "計算空間辺の分割数", NX)
            FileClose(ii)
        Catch ex As Exception
            ' As in SpecFileIn, the file number is closed and KfileOK cleared, so the caller
            ' neither marks the data saved nor records the file.
            FileClose(ii)
            MsgBox("データをファイルへ保存できません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            KfileOK = 0
            Exit Sub
        End Try

        MsgBox("データをファイルへ保存しました。", MsgBoxStyle.OkOnly, "ファイル保存完了")
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub JWingAut6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ix As Integer

        ' An empty Fspec is first refilled through TmpFileIn, so the dialog opens on that name.
        If Fspec = "" Then TmpFileIn()
        KfileOK = 0
        ' 0 means open; any other value means save.
        If InOut = 0 Then
            OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.aus)|*.aus"
            ' FilterIndex is 1-based, so 2 preselects the *.aus filter.
            OpenFileDialog1.FilterIndex = 2
            OpenFileDialog1.FileName = Fspec
            OpenFileDialog1.ShowDialog()
            Fspec = OpenFileDialog1.FileName
            If KfileOK > 0 Then
                Try
                    ' The file is opened and closed at once to check it can be read before
                    ' SpecFileIn makes a backup or parses it.
                    ix = FreeFile()
                    FileOpen(ix, Fspec, OpenMode.Input)
                    FileClose(ix)
                Catch ex As Exception
                    MsgBox("指定されたデータファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
                    Me.Close()
                    Exit Sub
                End Try
            End If
        Else
            SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.aus)|*.aus"
            SaveFileDialog1.FilterIndex = 2
            SaveFileDialog1.FileName = Fspec
            SaveFileDialog1.CreatePrompt = True
            SaveFileDialog1.OverwritePrompt = True
            SaveFileDialog1.ShowDialog()
            Fspec = SaveFileDialog1.FileName
        End If
        If KfileOK > 0 Then
            If InOut = 0 Then
                SpecFileIn()

            Else
                SpecFileOut(Fspec)
                ' SpecFileOut sets KfileOK to 0 on failure, so the change flag is cleared only
                ' after a successful save.
                If KfileOK > 0 Then KdataChange1 = 0

            End If
            ' A failed read or save has cleared KfileOK, so the temp file keeps the last good names.
            If KfileOK > 0 Then TmpFileOut()

        End If
        Me.Close()
    End Sub

End Class
