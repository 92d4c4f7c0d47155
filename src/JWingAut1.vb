''' <summary>
''' Dialog for the wing spec: title, radius, circle centre and the two division counts. Load copies
''' the shared values into the boxes. 設定 validates every numeric box with NumCheck and stores them
''' all, or none, then raises KdataChange1. The other button closes without storing anything.
''' </summary>
Public Class JWingAut1

    Private Sub JWingAut1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = Title
        TextBox2.Text = CStr(RC)
        TextBox3.Text = CStr(XC2)
        TextBox4.Text = CStr(YC2)
        TextBox5.Text = CStr(NCalS)
        TextBox6.Text = CStr(NX)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' 設定: nothing is stored until every numeric box holds a number.
        If Not (NumCheck(TextBox2, Label2) AndAlso NumCheck(TextBox3, Label3) AndAlso NumCheck(TextBox4, Label4) _
                AndAlso NumCheck(TextBox5, Label5) AndAlso NumCheck(TextBox6, Label6)) Then
            Exit Sub
        End If
        Title = TextBox1.Text
        ' CSng and CInt are safe to call here only because NumCheck has accepted each box. CInt
        ' rounds half to even, so "2.5" stores 2.
        RC = CSng(TextBox2.Text)
        XC2 = CSng(TextBox3.Text)
        YC2 = CSng(TextBox4.Text)
        NCalS = CInt(TextBox5.Text)
        NX = CInt(TextBox6.Text)
        ' Marks the spec as changed; the tests expect 1 here and 0 after a refused entry.
        KdataChange1 = 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
