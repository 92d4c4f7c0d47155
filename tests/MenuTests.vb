''' <summary>
''' Checks that the backup option toggles and persists, and that コピー印刷 in each drawing window
''' produces a PDF page.
''' </summary>
Public Class MenuTests
    Inherits UiTest

    <Fact>
    Public Sub BackupOptionTogglesAndIsSaved()
        Dim was As Boolean = Menu.MenuItem14.Checked
        Menu.MenuItem14.PerformClick()
        Assert.Equal(Not was, Menu.MenuItem14.Checked)
        Dim now As Integer = If(was, 0, 1)
        Assert.Equal(now, KdataBackup)
        ' A value that the toggle never sets, so OptFileIn must restore the stored one.
        KdataBackup = 7
        OptFileIn()
        Assert.Equal(now, KdataBackup)
    End Sub

    ''' <summary>Each drawing window's コピー印刷 leaves a page in the printer's PDF folder.</summary>
    <Fact>
    Public Sub CopyPrintOfEachDrawingWindowPrintsAPage()
        ' The folder the tests watch for the printed PDF files.
        Dim pdf As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        For Each w As Form In DrawingWindows(Menu)
            Directory.CreateDirectory(pdf)
            Dim before As Integer = Directory.GetFiles(pdf, "*.pdf").Length
            CType(w.Controls("Button1"), Button).PerformClick()
            Dim waited As Integer = 0
            ' Polls every 250 ms, for up to 30 s, for a new PDF file.
            While Directory.GetFiles(pdf, "*.pdf").Length = before And waited < 30000
                Threading.Thread.Sleep(250) : waited += 250
            End While
            Assert.True(Directory.GetFiles(pdf, "*.pdf").Length > before, w.Name & " printed no page")
        Next
    End Sub
End Class
