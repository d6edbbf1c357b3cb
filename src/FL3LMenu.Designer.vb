Partial Public Class FL3LMenu
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuFile0 = New System.Windows.Forms.MenuItem
        Me.MenuFile1 = New System.Windows.Forms.MenuItem
        Me.MenuFile2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.UseFileA = New System.Windows.Forms.MenuItem
        Me.UseFileA1 = New System.Windows.Forms.MenuItem
        Me.UseFileA2 = New System.Windows.Forms.MenuItem
        Me.UseFileA3 = New System.Windows.Forms.MenuItem
        Me.UseFileA4 = New System.Windows.Forms.MenuItem
        Me.UseFileA5 = New System.Windows.Forms.MenuItem
        Me.UseFileA6 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuDraw = New System.Windows.Forms.MenuItem
        Me.MenuAnim = New System.Windows.Forms.MenuItem
        Me.menuEnd = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.menuEnd})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile0, Me.MenuFile1, Me.MenuFile2, Me.MenuItem3, Me.MenuItem5, Me.UseFileA})
        Me.MenuItem1.Text = "データ          "
        '
        'MenuFile0
        '
        Me.MenuFile0.Index = 0
        Me.MenuFile0.Text = "ファイル読み込み"
        '
        'MenuFile1
        '
        Me.MenuFile1.Index = 1
        Me.MenuFile1.Text = "データ入力・修正"
        '
        'MenuFile2
        '
        Me.MenuFile2.Index = 2
        Me.MenuFile2.Text = "ファイルへ保存"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 3
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem4})
        Me.MenuItem3.Text = "オプション"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 0
        Me.MenuItem4.Text = "バックアップファイル作成"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 4
        Me.MenuItem5.Text = "構造の作画"
        '
        'UseFileA
        '
        Me.UseFileA.Index = 5
        Me.UseFileA.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UseFileA1, Me.UseFileA2, Me.UseFileA3, Me.UseFileA4, Me.UseFileA5, Me.UseFileA6})
        Me.UseFileA.Text = "最近使用したファイル"
        '
        'UseFileA1
        '
        Me.UseFileA1.Index = 0
        Me.UseFileA1.Text = "UseFileA1"
        '
        'UseFileA2
        '
        Me.UseFileA2.Index = 1
        Me.UseFileA2.Text = "UseFileA2"
        '
        'UseFileA3
        '
        Me.UseFileA3.Index = 2
        Me.UseFileA3.Text = "UseFileA3"
        '
        'UseFileA4
        '
        Me.UseFileA4.Index = 3
        Me.UseFileA4.Text = "UseFileA4"
        '
        'UseFileA5
        '
        Me.UseFileA5.Index = 4
        Me.UseFileA5.Text = "UseFileA5"
        '
        'UseFileA6
        '
        Me.UseFileA6.Index = 5
        Me.UseFileA6.Text = "UseFileA6"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDraw, Me.MenuAnim})
        Me.MenuItem2.Text = "流跡線　　　　　　"
        '
        'MenuDraw
        '
        Me.MenuDraw.Index = 0
        Me.MenuDraw.Text = "流跡線図の作画"
        '
        'MenuAnim
        '
        Me.MenuAnim.Index = 1
        Me.MenuAnim.Text = "流跡線アニメーション"
        '
        'menuEnd
        '
        Me.menuEnd.Index = 2
        Me.menuEnd.Text = "終了"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BorderStyle =
            System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!,
            System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
            CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(88, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(219, 152)
        Me.Label1.TabIndex = 0
        Me.Label1.Text =
            ControlChars.CrLf &
            "　　 Flow3DLiqのデータを使用" &
            "　　" & ControlChars.CrLf &
            ControlChars.CrLf & "　　任意の本数の流跡線を作画" &
            "　　" & ControlChars.CrLf &
            ControlChars.CrLf & "　　　　アニメーションも可能" &
            ControlChars.CrLf &
            ControlChars.CrLf & "　　各流跡線の始点を座標設定" &
            ControlChars.CrLf & "　　（自動設定の機能有り）" &
            ControlChars.CrLf & ControlChars.CrLf
        '
        'Label2
        '
        Me.Label2.BackColor =
            System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer),
            CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!,
            System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
            CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(124, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(151, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "３次元流跡線"
        Me.Label2.TextAlign =
            System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(34, 228)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "説明書（PDFファイル）を参照"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(231, 232)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(187, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "フリーソフト（著作権開放）　　　braberio"
        '
        'FL3LMenu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(444, 257)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Menu = Me.MainMenu1
        Me.Name = "FL3LMenu"
        Me.Text = "FL3LMenu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents menuEnd As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MenuFile0 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDraw As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA1 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA2 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA3 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA4 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA5 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA6 As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAnim As System.Windows.Forms.MenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label
#End Region

End Class
