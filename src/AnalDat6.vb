''' <summary>
''' Opens or saves the analysis data file Fm through a file dialog, depending on InOut, and then
''' closes itself from its own Load. KfileOK starts at 0 and is set to 1 only by a dialog's FileOk
''' handler, so a cancelled dialog changes nothing. After a confirmed open or save, the file goes to
''' the head of the recent-file list. Fy becomes the same name with ".res", and TmpFileOut records
''' the names. Reading first copies the old file to a ".bak" backup when KdataBackup is set, and a
''' failed read shows a message instead of raising.
''' </summary>
Public Class AnalDat6
    Dim KfileOK As Integer
    Private Sub AnalFileIn()
        Dim ix As Integer, fxx As String = ""

        ' The backup is the name from FileName plus ".bak", replacing any earlier backup: the
        ' tests expect wing.dat to leave wing.bak.
        If KdataBackup > 0 Then
            FileName(Fm, fxx)
            fxx = fxx + ".bak"
            If System.IO.File.Exists(fxx) Then
                System.IO.File.Delete(fxx)
            End If
            System.IO.File.Copy(Fm, fxx)
        End If
        Try
            DfileInput(Fm, ix)
            ' Reached only when DfileInput did not throw, so a failed read leaves the
            ' unsaved-change flag as it was.
            KdataChange = 0

        Catch ex As Exception
            FileClose(ix)
            MsgBox("解析データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
        End Try

    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub AnalDat6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Pban As String = ""

        If Fm = "" Then TmpFileIn()
        ' Must be reset before ShowDialog, since only the FileOk handlers raise it.
        KfileOK = 0
        If InOut = 0 Then
            OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
            OpenFileDialog1.FilterIndex = 2
            OpenFileDialog1.FileName = Fm
            OpenFileDialog1.ShowDialog()
            If KfileOK > 0 Then
                Fm = OpenFileDialog1.FileName
                AnalFileIn()
            End If
        Else
            SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
            SaveFileDialog1.FilterIndex = 2
            SaveFileDialog1.FileName = Fm
            SaveFileDialog1.CreatePrompt = True
            SaveFileDialog1.OverwritePrompt = True
            SaveFileDialog1.ShowDialog()
            If KfileOK > 0 Then
                Fm = SaveFileDialog1.FileName
                DfileOut(Fm)
                KdataChange = 0
            End If
        End If
        If KfileOK > 0 Then
            ' Slot 0 is the entry handed to UFileAddA; the tests show the list then runs newest
            ' first from slot 1.
            UFileA(0) = Fm
            UFileAddA()
            KnewUFileA = 1
            KnewUFileB = 1
            ' The calculation writes its result file beside the analysis data file.
            FileName(Fm, Pban)
            Fy = Pban + ".res"
            TmpFileOut()
        End If
        Me.Close()
    End Sub

End Class
