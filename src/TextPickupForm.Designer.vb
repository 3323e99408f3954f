Option Strict On
Option Explicit On 
Partial Class TextPickupForm
    Inherits IxleVan.CommonForm

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents Bt_終了 As System.Windows.Forms.Button
    Friend WithEvents NumberLabel As System.Windows.Forms.Label
    Friend WithEvents Lb_拾い込み数 As System.Windows.Forms.Label
    Friend WithEvents Bt_Cancel As System.Windows.Forms.Button
    Friend WithEvents Lb_GtText As System.Windows.Forms.Label
    Friend WithEvents GB_GetDir As System.Windows.Forms.GroupBox
    Friend WithEvents RightRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DownRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GB_SPChar As System.Windows.Forms.GroupBox
    Friend WithEvents RB_space As System.Windows.Forms.RadioButton
    Friend WithEvents RB_koron As System.Windows.Forms.RadioButton
    Friend WithEvents RB_semiko As System.Windows.Forms.RadioButton
    Friend WithEvents RB_equal As System.Windows.Forms.RadioButton
    Friend WithEvents RB_kanma As System.Windows.Forms.RadioButton
    Friend WithEvents Lb_space As System.Windows.Forms.Label
    Friend WithEvents Lb_kanma As System.Windows.Forms.Label
    Friend WithEvents Lb_koron As System.Windows.Forms.Label
    Friend WithEvents Lb_semiko As System.Windows.Forms.Label
    Friend WithEvents Lb_equal As System.Windows.Forms.Label
    Friend WithEvents GB_TGet As System.Windows.Forms.GroupBox
    Friend WithEvents RB_TGet_Set As System.Windows.Forms.RadioButton
    Friend WithEvents RB_TGet_P As System.Windows.Forms.RadioButton
    Friend WithEvents FromTextLabel As System.Windows.Forms.Label
    Friend WithEvents Lb_haifun As System.Windows.Forms.Label
    Friend WithEvents RB_haifun As System.Windows.Forms.RadioButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Bt_終了 = New System.Windows.Forms.Button
        Me.Lb_拾い込み数 = New System.Windows.Forms.Label
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.Bt_Cancel = New System.Windows.Forms.Button
        Me.NumberLabel = New System.Windows.Forms.Label
        Me.Lb_GtText = New System.Windows.Forms.Label
        Me.GB_GetDir = New System.Windows.Forms.GroupBox
        Me.DownRadio = New System.Windows.Forms.RadioButton
        Me.RightRadio = New System.Windows.Forms.RadioButton
        Me.GB_SPChar = New System.Windows.Forms.GroupBox
        Me.Lb_haifun = New System.Windows.Forms.Label
        Me.RB_haifun = New System.Windows.Forms.RadioButton
        Me.Lb_equal = New System.Windows.Forms.Label
        Me.Lb_semiko = New System.Windows.Forms.Label
        Me.Lb_koron = New System.Windows.Forms.Label
        Me.Lb_kanma = New System.Windows.Forms.Label
        Me.Lb_space = New System.Windows.Forms.Label
        Me.RB_kanma = New System.Windows.Forms.RadioButton
        Me.RB_equal = New System.Windows.Forms.RadioButton
        Me.RB_semiko = New System.Windows.Forms.RadioButton
        Me.RB_koron = New System.Windows.Forms.RadioButton
        Me.RB_space = New System.Windows.Forms.RadioButton
        Me.GB_TGet = New System.Windows.Forms.GroupBox
        Me.RB_TGet_P = New System.Windows.Forms.RadioButton
        Me.RB_TGet_Set = New System.Windows.Forms.RadioButton
        Me.FromTextLabel = New System.Windows.Forms.Label
        Me.GB_GetDir.SuspendLayout()
        Me.GB_SPChar.SuspendLayout()
        Me.GB_TGet.SuspendLayout()
        Me.SuspendLayout()
        '
        'Bt_終了
        '
        Me.Bt_終了.Location = New System.Drawing.Point(0, 176)
        Me.Bt_終了.Name = "Bt_終了"
        Me.Bt_終了.Size = New System.Drawing.Size(88, 24)
        Me.Bt_終了.TabIndex = 4
        Me.Bt_終了.Text = "終了"
        '
        'Lb_拾い込み数
        '
        Me.Lb_拾い込み数.Location = New System.Drawing.Point(0, 7)
        Me.Lb_拾い込み数.Name = "Lb_拾い込み数"
        Me.Lb_拾い込み数.Size = New System.Drawing.Size(72, 19)
        Me.Lb_拾い込み数.TabIndex = 14
        Me.Lb_拾い込み数.Text = "拾い込み数 : "
        Me.Lb_拾い込み数.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_Msg
        '
        Me.Lb_Msg.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(280, 200)
        Me.Lb_Msg.TabIndex = 28
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_Cancel
        '
        Me.Bt_Cancel.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.Bt_Cancel.Location = New System.Drawing.Point(184, 176)
        Me.Bt_Cancel.Name = "Bt_Cancel"
        Me.Bt_Cancel.Size = New System.Drawing.Size(88, 24)
        Me.Bt_Cancel.TabIndex = 43
        Me.Bt_Cancel.Text = "キャンセル"
        '
        'NumberLabel
        '
        Me.NumberLabel.BackColor = System.Drawing.Color.FromArgb(201, 243, 231)
        Me.NumberLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.NumberLabel.Location = New System.Drawing.Point(72, 8)
        Me.NumberLabel.Name = "Lb_No"
        Me.NumberLabel.Size = New System.Drawing.Size(32, 16)
        Me.NumberLabel.TabIndex = 46
        Me.NumberLabel.Text = "0"
        Me.NumberLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Lb_GtText
        '
        Me.Lb_GtText.Location = New System.Drawing.Point(0, 32)
        Me.Lb_GtText.Name = "Lb_GtText"
        Me.Lb_GtText.Size = New System.Drawing.Size(40, 16)
        Me.Lb_GtText.TabIndex = 47
        Me.Lb_GtText.Text = "ﾃｷｽﾄ : "
        Me.Lb_GtText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GB_GetDir
        '
        Me.GB_GetDir.Controls.Add(Me.DownRadio)
        Me.GB_GetDir.Controls.Add(Me.RightRadio)
        Me.GB_GetDir.Location = New System.Drawing.Point(0, 56)
        Me.GB_GetDir.Name = "GB_GetDir"
        Me.GB_GetDir.Size = New System.Drawing.Size(112, 40)
        Me.GB_GetDir.TabIndex = 48
        Me.GB_GetDir.TabStop = False
        Me.GB_GetDir.Text = "ｼｰﾄ書き込み方向"
        '
        'DownRadio
        '
        Me.DownRadio.Checked = True
        Me.DownRadio.Location = New System.Drawing.Point(16, 16)
        Me.DownRadio.Name = "RB_V"
        Me.DownRadio.Size = New System.Drawing.Size(32, 16)
        Me.DownRadio.TabIndex = 1
        Me.DownRadio.TabStop = True
        Me.DownRadio.Text = "下"
        '
        'RightRadio
        '
        Me.RightRadio.Location = New System.Drawing.Point(64, 16)
        Me.RightRadio.Name = "RB_H"
        Me.RightRadio.Size = New System.Drawing.Size(32, 16)
        Me.RightRadio.TabIndex = 0
        Me.RightRadio.Text = "右"
        '
        'GB_SPChar
        '
        Me.GB_SPChar.Controls.Add(Me.Lb_haifun)
        Me.GB_SPChar.Controls.Add(Me.RB_haifun)
        Me.GB_SPChar.Controls.Add(Me.Lb_equal)
        Me.GB_SPChar.Controls.Add(Me.Lb_semiko)
        Me.GB_SPChar.Controls.Add(Me.Lb_koron)
        Me.GB_SPChar.Controls.Add(Me.Lb_kanma)
        Me.GB_SPChar.Controls.Add(Me.Lb_space)
        Me.GB_SPChar.Controls.Add(Me.RB_kanma)
        Me.GB_SPChar.Controls.Add(Me.RB_equal)
        Me.GB_SPChar.Controls.Add(Me.RB_semiko)
        Me.GB_SPChar.Controls.Add(Me.RB_koron)
        Me.GB_SPChar.Controls.Add(Me.RB_space)
        Me.GB_SPChar.Location = New System.Drawing.Point(0, 112)
        Me.GB_SPChar.Name = "GB_SPChar"
        Me.GB_SPChar.Size = New System.Drawing.Size(272, 56)
        Me.GB_SPChar.TabIndex = 49
        Me.GB_SPChar.TabStop = False
        Me.GB_SPChar.Text = "区切り文字設定"
        '
        'Lb_haifun
        '
        Me.Lb_haifun.Location = New System.Drawing.Point(152, 32)
        Me.Lb_haifun.Name = "Lb_haifun"
        Me.Lb_haifun.Size = New System.Drawing.Size(24, 16)
        Me.Lb_haifun.TabIndex = 11
        Me.Lb_haifun.Text = """-"""
        Me.Lb_haifun.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RB_haifun
        '
        Me.RB_haifun.AutoCheck = False
        Me.RB_haifun.Location = New System.Drawing.Point(96, 32)
        Me.RB_haifun.Name = "RB_haifun"
        Me.RB_haifun.Size = New System.Drawing.Size(64, 16)
        Me.RB_haifun.TabIndex = 10
        Me.RB_haifun.Text = "ﾊｲﾌﾝ"
        '
        'Lb_equal
        '
        Me.Lb_equal.Location = New System.Drawing.Point(240, 32)
        Me.Lb_equal.Name = "Lb_equal"
        Me.Lb_equal.Size = New System.Drawing.Size(24, 16)
        Me.Lb_equal.TabIndex = 9
        Me.Lb_equal.Text = """="""
        Me.Lb_equal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_semiko
        '
        Me.Lb_semiko.Location = New System.Drawing.Point(68, 32)
        Me.Lb_semiko.Name = "Lb_semiko"
        Me.Lb_semiko.Size = New System.Drawing.Size(24, 16)
        Me.Lb_semiko.TabIndex = 8
        Me.Lb_semiko.Text = """；"""
        Me.Lb_semiko.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_koron
        '
        Me.Lb_koron.Location = New System.Drawing.Point(240, 16)
        Me.Lb_koron.Name = "Lb_koron"
        Me.Lb_koron.Size = New System.Drawing.Size(24, 16)
        Me.Lb_koron.TabIndex = 7
        Me.Lb_koron.Text = """："""
        Me.Lb_koron.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_kanma
        '
        Me.Lb_kanma.Location = New System.Drawing.Point(148, 16)
        Me.Lb_kanma.Name = "Lb_kanma"
        Me.Lb_kanma.Size = New System.Drawing.Size(32, 16)
        Me.Lb_kanma.TabIndex = 6
        Me.Lb_kanma.Text = """，"""
        Me.Lb_kanma.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_space
        '
        Me.Lb_space.Location = New System.Drawing.Point(68, 16)
        Me.Lb_space.Name = "Lb_space"
        Me.Lb_space.Size = New System.Drawing.Size(24, 16)
        Me.Lb_space.TabIndex = 5
        Me.Lb_space.Text = """  """
        Me.Lb_space.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RB_kanma
        '
        Me.RB_kanma.AutoCheck = False
        Me.RB_kanma.Location = New System.Drawing.Point(96, 16)
        Me.RB_kanma.Name = "RB_kanma"
        Me.RB_kanma.Size = New System.Drawing.Size(64, 16)
        Me.RB_kanma.TabIndex = 4
        Me.RB_kanma.Text = "ｶﾝﾏ"
        '
        'RB_equal
        '
        Me.RB_equal.AutoCheck = False
        Me.RB_equal.Location = New System.Drawing.Point(184, 32)
        Me.RB_equal.Name = "RB_equal"
        Me.RB_equal.Size = New System.Drawing.Size(64, 16)
        Me.RB_equal.TabIndex = 3
        Me.RB_equal.Text = "ｲｺｰﾙ"
        '
        'RB_semiko
        '
        Me.RB_semiko.AutoCheck = False
        Me.RB_semiko.Location = New System.Drawing.Point(8, 32)
        Me.RB_semiko.Name = "RB_semiko"
        Me.RB_semiko.Size = New System.Drawing.Size(64, 16)
        Me.RB_semiko.TabIndex = 2
        Me.RB_semiko.Text = "セミｺﾛﾝ"
        '
        'RB_koron
        '
        Me.RB_koron.AutoCheck = False
        Me.RB_koron.Location = New System.Drawing.Point(184, 16)
        Me.RB_koron.Name = "RB_koron"
        Me.RB_koron.Size = New System.Drawing.Size(64, 16)
        Me.RB_koron.TabIndex = 1
        Me.RB_koron.Text = "ｺﾛﾝ"
        '
        'RB_space
        '
        Me.RB_space.AutoCheck = False
        Me.RB_space.Location = New System.Drawing.Point(8, 16)
        Me.RB_space.Name = "RB_space"
        Me.RB_space.Size = New System.Drawing.Size(64, 16)
        Me.RB_space.TabIndex = 0
        Me.RB_space.TabStop = True
        Me.RB_space.Text = "ｽﾍﾟｰｽ"
        '
        'GB_TGet
        '
        Me.GB_TGet.Controls.Add(Me.RB_TGet_P)
        Me.GB_TGet.Controls.Add(Me.RB_TGet_Set)
        Me.GB_TGet.Location = New System.Drawing.Point(120, 56)
        Me.GB_TGet.Name = "GB_TGet"
        Me.GB_TGet.Size = New System.Drawing.Size(152, 56)
        Me.GB_TGet.TabIndex = 50
        Me.GB_TGet.TabStop = False
        Me.GB_TGet.Text = "単位取り込み設定"
        '
        'RB_TGet_P
        '
        Me.RB_TGet_P.Location = New System.Drawing.Point(16, 32)
        Me.RB_TGet_P.Name = "RB_TGet_P"
        Me.RB_TGet_P.Size = New System.Drawing.Size(112, 16)
        Me.RB_TGet_P.TabIndex = 1
        Me.RB_TGet_P.Text = "数値、単位一体"
        '
        'RB_TGet_Set
        '
        Me.RB_TGet_Set.Checked = True
        Me.RB_TGet_Set.Location = New System.Drawing.Point(16, 16)
        Me.RB_TGet_Set.Name = "RB_TGet_Set"
        Me.RB_TGet_Set.Size = New System.Drawing.Size(112, 16)
        Me.RB_TGet_Set.TabIndex = 0
        Me.RB_TGet_Set.TabStop = True
        Me.RB_TGet_Set.Text = "数値、単位分割"
        '
        'FromTextLabel
        '
        Me.FromTextLabel.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.FromTextLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FromTextLabel.Location = New System.Drawing.Point(40, 32)
        Me.FromTextLabel.Name = "Lb_Fm_ﾃｷｽﾄ"
        Me.FromTextLabel.Size = New System.Drawing.Size(232, 16)
        Me.FromTextLabel.TabIndex = 51
        Me.FromTextLabel.Text = "123456789012345678901234567890"
        Me.FromTextLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'TextPickupForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(274, 200)
        Me.Controls.Add(Me.FromTextLabel)
        Me.Controls.Add(Me.GB_TGet)
        Me.Controls.Add(Me.GB_SPChar)
        Me.Controls.Add(Me.GB_GetDir)
        Me.Controls.Add(Me.Lb_GtText)
        Me.Controls.Add(Me.NumberLabel)
        Me.Controls.Add(Me.Bt_Cancel)
        Me.Controls.Add(Me.Lb_拾い込み数)
        Me.Controls.Add(Me.Bt_終了)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(280, 232)
        Me.Name = "ﾃｷｽﾄ拾い"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "テキスト拾い込み"
        Me.GB_GetDir.ResumeLayout(False)
        Me.GB_SPChar.ResumeLayout(False)
        Me.GB_TGet.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
