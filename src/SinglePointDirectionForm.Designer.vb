Partial Class SinglePointDirectionForm
    Inherits CommonForm

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Lb_基点 As System.Windows.Forms.Label
    Friend WithEvents Lb_求点 As System.Windows.Forms.Label
    Friend WithEvents XLabel As System.Windows.Forms.Label
    Friend WithEvents YLabel As System.Windows.Forms.Label
    Friend WithEvents ZLabel As System.Windows.Forms.Label
    Friend WithEvents Lb_勾配 As System.Windows.Forms.Label
    Friend WithEvents Tb_勾配 As System.Windows.Forms.TextBox
    Friend WithEvents Tb_比高 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_比高 As System.Windows.Forms.Label
    Friend WithEvents Bt_中止 As System.Windows.Forms.Button
    Friend WithEvents Bt_上取込み As System.Windows.Forms.Button
    Friend WithEvents Bt_新取込み As System.Windows.Forms.Button
    Friend WithEvents Cb_基点 As System.Windows.Forms.ComboBox
    Friend WithEvents Cb_求点 As System.Windows.Forms.ComboBox
    Friend WithEvents Lb_測点 As System.Windows.Forms.Label
    Friend WithEvents FromXLabel As System.Windows.Forms.Label
    Friend WithEvents FromYLabel As System.Windows.Forms.Label
    Friend WithEvents FromZLabel As System.Windows.Forms.Label
    Friend WithEvents ToYLabel As System.Windows.Forms.Label
    Friend WithEvents ToXLabel As System.Windows.Forms.Label
    Friend WithEvents ToZLabel As System.Windows.Forms.Label
    Friend WithEvents Tb_斜距離 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_斜距離 As System.Windows.Forms.Label
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lb_基点 = New System.Windows.Forms.Label()
        Me.Lb_求点 = New System.Windows.Forms.Label()
        Me.XLabel = New System.Windows.Forms.Label()
        Me.YLabel = New System.Windows.Forms.Label()
        Me.ZLabel = New System.Windows.Forms.Label()
        Me.Lb_勾配 = New System.Windows.Forms.Label()
        Me.Tb_勾配 = New System.Windows.Forms.TextBox()
        Me.Tb_比高 = New System.Windows.Forms.TextBox()
        Me.Lb_比高 = New System.Windows.Forms.Label()
        Me.Bt_中止 = New System.Windows.Forms.Button()
        Me.Bt_上取込み = New System.Windows.Forms.Button()
        Me.Bt_新取込み = New System.Windows.Forms.Button()
        Me.Lb_測点 = New System.Windows.Forms.Label()
        Me.Cb_基点 = New System.Windows.Forms.ComboBox()
        Me.Cb_求点 = New System.Windows.Forms.ComboBox()
        Me.FromXLabel = New System.Windows.Forms.Label()
        Me.FromYLabel = New System.Windows.Forms.Label()
        Me.FromZLabel = New System.Windows.Forms.Label()
        Me.ToYLabel = New System.Windows.Forms.Label()
        Me.ToXLabel = New System.Windows.Forms.Label()
        Me.ToZLabel = New System.Windows.Forms.Label()
        Me.Tb_斜距離 = New System.Windows.Forms.TextBox()
        Me.Lb_斜距離 = New System.Windows.Forms.Label()
        Me.Lb_Msg = New System.Windows.Forms.Label()
        Me.SuspendLayout()

        Me.Lb_基点.Location = New System.Drawing.Point(8, 56)
        Me.Lb_基点.Name = "Lb_基点"
        Me.Lb_基点.Size = New System.Drawing.Size(40, 19)
        Me.Lb_基点.TabIndex = 19
        Me.Lb_基点.Text = "基点 : "
        Me.Lb_基点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter

        Me.Lb_求点.Location = New System.Drawing.Point(8, 80)
        Me.Lb_求点.Name = "Lb_求点"
        Me.Lb_求点.Size = New System.Drawing.Size(40, 19)
        Me.Lb_求点.TabIndex = 20
        Me.Lb_求点.Text = "求点 : "
        Me.Lb_求点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter

        Me.XLabel.Location = New System.Drawing.Point(184, 32)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(40, 19)
        Me.XLabel.TabIndex = 14
        Me.XLabel.Text = "x"
        Me.XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter

        Me.YLabel.Location = New System.Drawing.Point(280, 32)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(40, 19)
        Me.YLabel.TabIndex = 15
        Me.YLabel.Text = "y"
        Me.YLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter

        Me.ZLabel.Location = New System.Drawing.Point(376, 32)
        Me.ZLabel.Name = "ZLabel"
        Me.ZLabel.Size = New System.Drawing.Size(40, 19)
        Me.ZLabel.TabIndex = 16
        Me.ZLabel.Text = "z"
        Me.ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter

        Me.Lb_勾配.Location = New System.Drawing.Point(16, 8)
        Me.Lb_勾配.Name = "Lb_勾配"
        Me.Lb_勾配.Size = New System.Drawing.Size(24, 19)
        Me.Lb_勾配.TabIndex = 17
        Me.Lb_勾配.Text = "法 : "
        Me.Lb_勾配.TextAlign = System.Drawing.ContentAlignment.MiddleCenter

        Me.Tb_勾配.Location = New System.Drawing.Point(48, 8)
        Me.Tb_勾配.Name = "Tb_勾配"
        Me.Tb_勾配.Size = New System.Drawing.Size(88, 19)
        Me.Tb_勾配.TabIndex = 0
        Me.Tb_勾配.TextAlign = System.Windows.Forms.HorizontalAlignment.Center

        Me.Tb_比高.Location = New System.Drawing.Point(184, 8)
        Me.Tb_比高.Name = "Tb_比高"
        Me.Tb_比高.Size = New System.Drawing.Size(88, 19)
        Me.Tb_比高.TabIndex = 1
        Me.Tb_比高.TextAlign = System.Windows.Forms.HorizontalAlignment.Center

        Me.Lb_比高.Location = New System.Drawing.Point(144, 8)
        Me.Lb_比高.Name = "Lb_比高"
        Me.Lb_比高.Size = New System.Drawing.Size(40, 19)
        Me.Lb_比高.TabIndex = 18
        Me.Lb_比高.Text = "比高 : "
        Me.Lb_比高.TextAlign = System.Drawing.ContentAlignment.MiddleCenter

        Me.Bt_中止.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_中止.Location = New System.Drawing.Point(160, 104)
        Me.Bt_中止.Name = "Bt_中止"
        Me.Bt_中止.Size = New System.Drawing.Size(88, 24)
        Me.Bt_中止.TabIndex = 4
        Me.Bt_中止.Text = "中止"

        Me.Bt_上取込み.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_上取込み.Location = New System.Drawing.Point(256, 104)
        Me.Bt_上取込み.Name = "Bt_上取込み"
        Me.Bt_上取込み.Size = New System.Drawing.Size(88, 24)
        Me.Bt_上取込み.TabIndex = 3
        Me.Bt_上取込み.Text = "上書取り込み"

        Me.Bt_新取込み.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_新取込み.Location = New System.Drawing.Point(352, 104)
        Me.Bt_新取込み.Name = "Bt_新取込み"
        Me.Bt_新取込み.Size = New System.Drawing.Size(88, 24)
        Me.Bt_新取込み.TabIndex = 2
        Me.Bt_新取込み.Text = "新規取り込み"

        Me.Lb_測点.Location = New System.Drawing.Point(72, 32)
        Me.Lb_測点.Name = "Lb_測点"
        Me.Lb_測点.Size = New System.Drawing.Size(40, 19)
        Me.Lb_測点.TabIndex = 13
        Me.Lb_測点.Text = "測点"
        Me.Lb_測点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter

        Me.Cb_基点.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.Cb_基点.Location = New System.Drawing.Point(48, 56)
        Me.Cb_基点.Name = "Cb_基点"
        Me.Cb_基点.Size = New System.Drawing.Size(104, 20)
        Me.Cb_基点.TabIndex = 6

        Me.Cb_求点.BackColor = System.Drawing.Color.FromArgb(255, 192, 255)
        Me.Cb_求点.Location = New System.Drawing.Point(48, 80)
        Me.Cb_求点.Name = "Cb_求点"
        Me.Cb_求点.Size = New System.Drawing.Size(104, 20)
        Me.Cb_求点.TabIndex = 5

        Me.FromXLabel.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.FromXLabel.Enabled = False
        Me.FromXLabel.Location = New System.Drawing.Point(160, 56)
        Me.FromXLabel.Name = "FromXLabel"
        Me.FromXLabel.Size = New System.Drawing.Size(88, 19)
        Me.FromXLabel.TabIndex = 7
        Me.FromXLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight

        Me.FromYLabel.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.FromYLabel.Enabled = False
        Me.FromYLabel.Location = New System.Drawing.Point(256, 56)
        Me.FromYLabel.Name = "FromYLabel"
        Me.FromYLabel.Size = New System.Drawing.Size(88, 19)
        Me.FromYLabel.TabIndex = 8
        Me.FromYLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight

        Me.FromZLabel.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.FromZLabel.Enabled = False
        Me.FromZLabel.Location = New System.Drawing.Point(352, 56)
        Me.FromZLabel.Name = "FromZLabel"
        Me.FromZLabel.Size = New System.Drawing.Size(88, 19)
        Me.FromZLabel.TabIndex = 9
        Me.FromZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight

        Me.ToYLabel.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.ToYLabel.Enabled = False
        Me.ToYLabel.Location = New System.Drawing.Point(256, 80)
        Me.ToYLabel.Name = "ToYLabel"
        Me.ToYLabel.Size = New System.Drawing.Size(88, 19)
        Me.ToYLabel.TabIndex = 11
        Me.ToYLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight

        Me.ToXLabel.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.ToXLabel.Enabled = False
        Me.ToXLabel.Location = New System.Drawing.Point(160, 80)
        Me.ToXLabel.Name = "ToXLabel"
        Me.ToXLabel.Size = New System.Drawing.Size(88, 19)
        Me.ToXLabel.TabIndex = 10
        Me.ToXLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight

        Me.ToZLabel.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.ToZLabel.Enabled = False
        Me.ToZLabel.Location = New System.Drawing.Point(352, 80)
        Me.ToZLabel.Name = "ToZLabel"
        Me.ToZLabel.Size = New System.Drawing.Size(88, 19)
        Me.ToZLabel.TabIndex = 12
        Me.ToZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight

        Me.Tb_斜距離.BackColor = System.Drawing.Color.FromArgb(192, 255, 192)
        Me.Tb_斜距離.Location = New System.Drawing.Point(328, 8)
        Me.Tb_斜距離.Name = "Tb_斜距離"
        Me.Tb_斜距離.Size = New System.Drawing.Size(88, 19)
        Me.Tb_斜距離.TabIndex = 21
        Me.Tb_斜距離.TextAlign = System.Windows.Forms.HorizontalAlignment.Center

        Me.Lb_斜距離.Location = New System.Drawing.Point(280, 8)
        Me.Lb_斜距離.Name = "Lb_斜距離"
        Me.Lb_斜距離.Size = New System.Drawing.Size(48, 19)
        Me.Lb_斜距離.TabIndex = 22
        Me.Lb_斜距離.Text = "斜距離 : "
        Me.Lb_斜距離.TextAlign = System.Drawing.ContentAlignment.MiddleCenter

        Me.Lb_Msg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(448, 136)
        Me.Lb_Msg.TabIndex = 29
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter

        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(440, 130)
        Me.Controls.Add(Me.Tb_斜距離)
        Me.Controls.Add(Me.Lb_斜距離)
        Me.Controls.Add(Me.ToZLabel)
        Me.Controls.Add(Me.ToYLabel)
        Me.Controls.Add(Me.ToXLabel)
        Me.Controls.Add(Me.FromZLabel)
        Me.Controls.Add(Me.FromYLabel)
        Me.Controls.Add(Me.FromXLabel)
        Me.Controls.Add(Me.Cb_求点)
        Me.Controls.Add(Me.Cb_基点)
        Me.Controls.Add(Me.Lb_測点)
        Me.Controls.Add(Me.Bt_新取込み)
        Me.Controls.Add(Me.Bt_上取込み)
        Me.Controls.Add(Me.Bt_中止)
        Me.Controls.Add(Me.Tb_比高)
        Me.Controls.Add(Me.Tb_勾配)
        Me.Controls.Add(Me.Lb_比高)
        Me.Controls.Add(Me.Lb_勾配)
        Me.Controls.Add(Me.ZLabel)
        Me.Controls.Add(Me.YLabel)
        Me.Controls.Add(Me.XLabel)
        Me.Controls.Add(Me.Lb_求点)
        Me.Controls.Add(Me.Lb_基点)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(456, 168)
        Me.Name = "_１点から座標計算_方向"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "_１点から座標計算(方向指示)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
