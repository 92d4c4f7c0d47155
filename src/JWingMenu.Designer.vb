<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JWingMenu
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents menuData As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MenuCalc As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MenuDFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDFile2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIDFile3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDFile4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA1 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA2 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA3 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA4 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA5 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB1 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB2 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB3 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB4 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB5 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileB6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.menuData = New System.Windows.Forms.MenuItem()
        Me.MenuFile1 = New System.Windows.Forms.MenuItem()
        Me.MenuFile2 = New System.Windows.Forms.MenuItem()
        Me.MenuFile3 = New System.Windows.Forms.MenuItem()
        Me.MenuFile4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.UseFileA1 = New System.Windows.Forms.MenuItem()
        Me.UseFileA2 = New System.Windows.Forms.MenuItem()
        Me.UseFileA3 = New System.Windows.Forms.MenuItem()
        Me.UseFileA4 = New System.Windows.Forms.MenuItem()
        Me.UseFileA5 = New System.Windows.Forms.MenuItem()
        Me.UseFileA6 = New System.Windows.Forms.MenuItem()
        Me.MenuCalc = New System.Windows.Forms.MenuItem()
        Me.MenuDFile1 = New System.Windows.Forms.MenuItem()
        Me.MenuDFile2 = New System.Windows.Forms.MenuItem()
        Me.MenuIDFile3 = New System.Windows.Forms.MenuItem()
        Me.MenuDFile4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.UseFileB1 = New System.Windows.Forms.MenuItem()
        Me.UseFileB2 = New System.Windows.Forms.MenuItem()
        Me.UseFileB3 = New System.Windows.Forms.MenuItem()
        Me.UseFileB4 = New System.Windows.Forms.MenuItem()
        Me.UseFileB5 = New System.Windows.Forms.MenuItem()
        Me.UseFileB6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.SuspendLayout()
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuData, Me.MenuCalc, Me.MenuItem7, Me.MenuItem9, Me.MenuItem8})
        Me.menuData.Index = 0
        Me.menuData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile1, Me.MenuFile2, Me.MenuFile3, Me.MenuFile4, Me.MenuItem13, Me.MenuItem2, Me.MenuItem1})
        Me.menuData.Text = "構造仕様データ    "
        Me.MenuFile1.Index = 0
        Me.MenuFile1.Text = "ファイル読み込み"
        Me.MenuFile2.Index = 1
        Me.MenuFile2.Text = "データ入力・修正"
        Me.MenuFile3.Index = 2
        Me.MenuFile3.Text = "ファイルへ保存"
        Me.MenuFile4.Index = 3
        Me.MenuFile4.Text = "仕様図の作画"
        Me.MenuItem13.Index = 4
        Me.MenuItem13.Text = "メッシュ生成"
        Me.MenuItem2.Index = 5
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem14})
        Me.MenuItem2.Text = "オプション"
        Me.MenuItem14.Index = 0
        Me.MenuItem14.Text = "バックアップファイル作成"
        Me.MenuItem1.Index = 6
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UseFileA1, Me.UseFileA2, Me.UseFileA3, Me.UseFileA4, Me.UseFileA5, Me.UseFileA6})
        Me.MenuItem1.Text = "最近使用したファイル"
        Me.UseFileA1.Index = 0
        Me.UseFileA1.Text = "UseFileA1"
        Me.UseFileA2.Index = 1
        Me.UseFileA2.Text = "UseFileA2"
        Me.UseFileA3.Index = 2
        Me.UseFileA3.Text = "UseFileA3"
        Me.UseFileA4.Index = 3
        Me.UseFileA4.Text = "UseFileA4"
        Me.UseFileA5.Index = 4
        Me.UseFileA5.Text = "UseFileA5"
        Me.UseFileA6.Index = 5
        Me.UseFileA6.Text = "UseFileA6"
        Me.MenuCalc.Index = 1
        Me.MenuCalc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDFile1, Me.MenuDFile2, Me.MenuIDFile3, Me.MenuDFile4, Me.MenuItem3})
        Me.MenuCalc.Text = "解析データ        "
        Me.MenuDFile1.Index = 0
        Me.MenuDFile1.Text = "ファイル読み込み"
        Me.MenuDFile2.Index = 1
        Me.MenuDFile2.Text = "データ入力・修正"
        Me.MenuIDFile3.Index = 2
        Me.MenuIDFile3.Text = "ファイルへ保存"
        Me.MenuDFile4.Index = 3
        Me.MenuDFile4.Text = "構造図の作画"
        Me.MenuItem3.Index = 4
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UseFileB1, Me.UseFileB2, Me.UseFileB3, Me.UseFileB4, Me.UseFileB5, Me.UseFileB6})
        Me.MenuItem3.Text = "最近使用したファイル"
        Me.UseFileB1.Index = 0
        Me.UseFileB1.Text = "UseFileB1"
        Me.UseFileB2.Index = 1
        Me.UseFileB2.Text = "UseFileB2"
        Me.UseFileB3.Index = 2
        Me.UseFileB3.Text = "UseFileB3"
        Me.UseFileB4.Index = 3
        Me.UseFileB4.Text = "UseFileB4"
        Me.UseFileB5.Index = 4
        Me.UseFileB5.Text = "UseFileB5"
        Me.UseFileB6.Index = 5
        Me.UseFileB6.Text = "UseFileB6"
        Me.MenuItem7.Index = 2
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem17})
        Me.MenuItem7.Text = "計算          "
        Me.MenuItem17.Index = 0
        Me.MenuItem17.Text = "解析計算の実行"
        Me.MenuItem9.Index = 3
        Me.MenuItem9.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem10, Me.MenuItem11, Me.MenuItem12, Me.MenuItem4, Me.MenuItem5})
        Me.MenuItem9.Text = "後処理        "
        Me.MenuItem10.Index = 0
        Me.MenuItem10.Text = "速度ベクトル図の作画"
        Me.MenuItem11.Index = 1
        Me.MenuItem11.Text = "等高線図の作画"
        Me.MenuItem12.Index = 2
        Me.MenuItem12.Text = "解析結果の主要値表示"
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "翼ﾃﾞｰﾀの出力"
        Me.MenuItem8.Index = 4
        Me.MenuItem8.Text = "終了"
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(88, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(272, 120)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(79, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(290, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "ジューコフスキー翼解析"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label3.Location = New System.Drawing.Point(152, 200)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "説明書（PDFファイル）を参照"
        Me.Label4.Location = New System.Drawing.Point(307, 246)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Copyright 2020～  braberio"
        Me.MenuItem5.Index = 4
        Me.MenuItem5.Text = "翼形状の作画"
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(482, 280)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Menu = Me.MainMenu1
        Me.Name = "JWingMenu"
        Me.Text = "JWingMenu"
        Me.ResumeLayout(False)

    End Sub
End Class
