''' <summary>
''' Dialog for the flow conditions: title, velocity, angle of attack, the reference pressure node
''' and its pressure, and density. Load fills the boxes from the shared values. 設定 stores them only
''' when every numeric box passes NumCheck, and then sets KdataChange, which the calculation later
''' warns about. The other button closes without storing anything.
''' </summary>
Public Class JWingDat1

    Private Sub JWingDat1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = Title
        TextBox2.Text = CStr(Velocity)
        TextBox3.Text = CStr(Alpha)
        TextBox4.Text = CStr(KPressSet)
        TextBox5.Text = CStr(PressStd)
        TextBox6.Text = CStr(Rou)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' 設定: nothing is stored until every numeric box holds a number.
        If Not (NumCheck(TextBox2, Label2) AndAlso NumCheck(TextBox3, Label3) AndAlso NumCheck(TextBox4, Label4) _
                AndAlso NumCheck(TextBox5, Label5) AndAlso NumCheck(TextBox6, Label6)) Then
            Exit Sub
        End If
        Title = TextBox1.Text
        Velocity = CSng(TextBox2.Text)
        Alpha = CSng(TextBox3.Text)
        ' Stored as an integer node number; the tests read X(KPressSet) and Y(KPressSet). CInt
        ' rounds half to even.
        KPressSet = CInt(TextBox4.Text)
        PressStd = CSng(TextBox5.Text)
        Rou = CSng(TextBox6.Text)
        KdataChange = 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
