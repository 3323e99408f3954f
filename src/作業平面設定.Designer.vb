Partial Class 作業平面設定
    Inherits IxleVan.CommonForm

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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lb_基点1 = New System.Windows.Forms.Label
        Me.Lb_x = New System.Windows.Forms.Label
        Me.Lb_y = New System.Windows.Forms.Label
        Me.Lb_z = New System.Windows.Forms.Label
        Me.Bt_基準平面 = New System.Windows.Forms.Button
        Me.Bt_ﾛｰｶﾙ平面 = New System.Windows.Forms.Button
        Me.Lb_測点 = New System.Windows.Forms.Label
        Me.Lb_Fm1_x = New System.Windows.Forms.Label
        Me.Lb_Fm1_y = New System.Windows.Forms.Label
        Me.Lb_Fm1_z = New System.Windows.Forms.Label
        Me.Lb_Fm2_z = New System.Windows.Forms.Label
        Me.Lb_Fm2_y = New System.Windows.Forms.Label
        Me.Lb_Fm2_x = New System.Windows.Forms.Label
        Me.Lb_基点２ = New System.Windows.Forms.Label
        Me.Tb_基点１ = New System.Windows.Forms.TextBox
        Me.Tb_基点２ = New System.Windows.Forms.TextBox
        Me.Lb_CADZ = New System.Windows.Forms.Label
        Me.Lb_CADZ1 = New System.Windows.Forms.Label
        Me.Lb_CADZ2 = New System.Windows.Forms.Label
        Me.Bt_クリア = New System.Windows.Forms.Button
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.Bt_SetWrite = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Lb_基点1
        '
        Me.Lb_基点1.Location = New System.Drawing.Point(8, 32)
        Me.Lb_基点1.Name = "Lb_基点1"
        Me.Lb_基点1.Size = New System.Drawing.Size(48, 19)
        Me.Lb_基点1.TabIndex = 18
        Me.Lb_基点1.Text = "基点１ : "
        Me.Lb_基点1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_x
        '
        Me.Lb_x.Location = New System.Drawing.Point(304, 8)
        Me.Lb_x.Name = "Lb_x"
        Me.Lb_x.Size = New System.Drawing.Size(40, 19)
        Me.Lb_x.TabIndex = 15
        Me.Lb_x.Text = "x"
        Me.Lb_x.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_y
        '
        Me.Lb_y.Location = New System.Drawing.Point(400, 8)
        Me.Lb_y.Name = "Lb_y"
        Me.Lb_y.Size = New System.Drawing.Size(40, 19)
        Me.Lb_y.TabIndex = 16
        Me.Lb_y.Text = "y"
        Me.Lb_y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_z
        '
        Me.Lb_z.Location = New System.Drawing.Point(496, 8)
        Me.Lb_z.Name = "Lb_z"
        Me.Lb_z.Size = New System.Drawing.Size(40, 19)
        Me.Lb_z.TabIndex = 17
        Me.Lb_z.Text = "z"
        Me.Lb_z.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_基準平面
        '
        Me.Bt_基準平面.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_基準平面.BackColor = System.Drawing.Color.FromArgb(192, 255, 192)
        Me.Bt_基準平面.Location = New System.Drawing.Point(312, 85)
        Me.Bt_基準平面.Name = "Bt_基準平面"
        Me.Bt_基準平面.Size = New System.Drawing.Size(120, 24)
        Me.Bt_基準平面.TabIndex = 3
        Me.Bt_基準平面.Text = "ﾃﾞｰﾀｼｰﾄ平面作業"
        Me.Bt_基準平面.UseVisualStyleBackColor = False
        '
        'Bt_ﾛｰｶﾙ平面
        '
        Me.Bt_ﾛｰｶﾙ平面.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_ﾛｰｶﾙ平面.BackColor = System.Drawing.Color.FromArgb(255, 192, 255)
        Me.Bt_ﾛｰｶﾙ平面.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_ﾛｰｶﾙ平面.Location = New System.Drawing.Point(440, 85)
        Me.Bt_ﾛｰｶﾙ平面.Name = "Bt_ﾛｰｶﾙ平面"
        Me.Bt_ﾛｰｶﾙ平面.Size = New System.Drawing.Size(120, 24)
        Me.Bt_ﾛｰｶﾙ平面.TabIndex = 2
        Me.Bt_ﾛｰｶﾙ平面.Text = "ﾛｰｶﾙ設定平面作業"
        Me.Bt_ﾛｰｶﾙ平面.UseVisualStyleBackColor = False
        '
        'Lb_測点
        '
        Me.Lb_測点.Location = New System.Drawing.Point(208, 8)
        Me.Lb_測点.Name = "Lb_測点"
        Me.Lb_測点.Size = New System.Drawing.Size(40, 19)
        Me.Lb_測点.TabIndex = 14
        Me.Lb_測点.Text = "測点"
        Me.Lb_測点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Fm1_x
        '
        Me.Lb_Fm1_x.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.Lb_Fm1_x.Enabled = False
        Me.Lb_Fm1_x.Location = New System.Drawing.Point(280, 32)
        Me.Lb_Fm1_x.Name = "Lb_Fm1_x"
        Me.Lb_Fm1_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_x.TabIndex = 23
        Me.Lb_Fm1_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm1_y
        '
        Me.Lb_Fm1_y.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.Lb_Fm1_y.Enabled = False
        Me.Lb_Fm1_y.Location = New System.Drawing.Point(376, 32)
        Me.Lb_Fm1_y.Name = "Lb_Fm1_y"
        Me.Lb_Fm1_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_y.TabIndex = 24
        Me.Lb_Fm1_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm1_z
        '
        Me.Lb_Fm1_z.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.Lb_Fm1_z.Enabled = False
        Me.Lb_Fm1_z.Location = New System.Drawing.Point(472, 32)
        Me.Lb_Fm1_z.Name = "Lb_Fm1_z"
        Me.Lb_Fm1_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm1_z.TabIndex = 25
        Me.Lb_Fm1_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_z
        '
        Me.Lb_Fm2_z.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.Lb_Fm2_z.Enabled = False
        Me.Lb_Fm2_z.Location = New System.Drawing.Point(472, 56)
        Me.Lb_Fm2_z.Name = "Lb_Fm2_z"
        Me.Lb_Fm2_z.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_z.TabIndex = 32
        Me.Lb_Fm2_z.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_y
        '
        Me.Lb_Fm2_y.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.Lb_Fm2_y.Enabled = False
        Me.Lb_Fm2_y.Location = New System.Drawing.Point(376, 56)
        Me.Lb_Fm2_y.Name = "Lb_Fm2_y"
        Me.Lb_Fm2_y.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_y.TabIndex = 31
        Me.Lb_Fm2_y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_Fm2_x
        '
        Me.Lb_Fm2_x.BackColor = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.Lb_Fm2_x.Enabled = False
        Me.Lb_Fm2_x.Location = New System.Drawing.Point(280, 56)
        Me.Lb_Fm2_x.Name = "Lb_Fm2_x"
        Me.Lb_Fm2_x.Size = New System.Drawing.Size(88, 19)
        Me.Lb_Fm2_x.TabIndex = 30
        Me.Lb_Fm2_x.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_基点２
        '
        Me.Lb_基点２.Location = New System.Drawing.Point(8, 56)
        Me.Lb_基点２.Name = "Lb_基点２"
        Me.Lb_基点２.Size = New System.Drawing.Size(48, 19)
        Me.Lb_基点２.TabIndex = 29
        Me.Lb_基点２.Text = "基点２ : "
        Me.Lb_基点２.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_基点１
        '
        Me.Tb_基点１.Location = New System.Drawing.Point(184, 32)
        Me.Tb_基点１.Name = "Tb_基点１"
        Me.Tb_基点１.Size = New System.Drawing.Size(88, 19)
        Me.Tb_基点１.TabIndex = 0
        '
        'Tb_基点２
        '
        Me.Tb_基点２.Location = New System.Drawing.Point(184, 56)
        Me.Tb_基点２.Name = "Tb_基点２"
        Me.Tb_基点２.Size = New System.Drawing.Size(88, 19)
        Me.Tb_基点２.TabIndex = 1
        '
        'Lb_CADZ
        '
        Me.Lb_CADZ.Location = New System.Drawing.Point(80, 8)
        Me.Lb_CADZ.Name = "Lb_CADZ"
        Me.Lb_CADZ.Size = New System.Drawing.Size(64, 19)
        Me.Lb_CADZ.TabIndex = 36
        Me.Lb_CADZ.Text = "CAD座標"
        Me.Lb_CADZ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_CADZ1
        '
        Me.Lb_CADZ1.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.Lb_CADZ1.Enabled = False
        Me.Lb_CADZ1.Location = New System.Drawing.Point(56, 32)
        Me.Lb_CADZ1.Name = "Lb_CADZ1"
        Me.Lb_CADZ1.Size = New System.Drawing.Size(120, 19)
        Me.Lb_CADZ1.TabIndex = 37
        Me.Lb_CADZ1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_CADZ2
        '
        Me.Lb_CADZ2.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.Lb_CADZ2.Enabled = False
        Me.Lb_CADZ2.Location = New System.Drawing.Point(56, 56)
        Me.Lb_CADZ2.Name = "Lb_CADZ2"
        Me.Lb_CADZ2.Size = New System.Drawing.Size(120, 19)
        Me.Lb_CADZ2.TabIndex = 38
        Me.Lb_CADZ2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_クリア
        '
        Me.Bt_クリア.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_クリア.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.Bt_クリア.Location = New System.Drawing.Point(184, 85)
        Me.Bt_クリア.Name = "Bt_クリア"
        Me.Bt_クリア.Size = New System.Drawing.Size(120, 24)
        Me.Bt_クリア.TabIndex = 4
        Me.Bt_クリア.Text = "クリア"
        Me.Bt_クリア.UseVisualStyleBackColor = False
        '
        'Lb_Msg
        '
        Me.Lb_Msg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(568, 117)
        Me.Lb_Msg.TabIndex = 42
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_SetWrite
        '
        Me.Bt_SetWrite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_SetWrite.BackColor = System.Drawing.Color.FromArgb(251, 149, 149)
        Me.Bt_SetWrite.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_SetWrite.Location = New System.Drawing.Point(8, 85)
        Me.Bt_SetWrite.Name = "Bt_SetWrite"
        Me.Bt_SetWrite.Size = New System.Drawing.Size(136, 24)
        Me.Bt_SetWrite.TabIndex = 43
        Me.Bt_SetWrite.Text = "ﾛｰｶﾙ設定の書き出し"
        Me.Bt_SetWrite.UseVisualStyleBackColor = False
        '
        '作業平面設定
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(568, 115)
        Me.ControlBox = False
        Me.Controls.Add(Me.Bt_SetWrite)
        Me.Controls.Add(Me.Bt_クリア)
        Me.Controls.Add(Me.Lb_CADZ2)
        Me.Controls.Add(Me.Lb_CADZ1)
        Me.Controls.Add(Me.Lb_CADZ)
        Me.Controls.Add(Me.Tb_基点２)
        Me.Controls.Add(Me.Tb_基点１)
        Me.Controls.Add(Me.Lb_Fm2_z)
        Me.Controls.Add(Me.Lb_Fm2_y)
        Me.Controls.Add(Me.Lb_Fm2_x)
        Me.Controls.Add(Me.Lb_基点２)
        Me.Controls.Add(Me.Lb_Fm1_z)
        Me.Controls.Add(Me.Lb_Fm1_y)
        Me.Controls.Add(Me.Lb_Fm1_x)
        Me.Controls.Add(Me.Lb_測点)
        Me.Controls.Add(Me.Bt_ﾛｰｶﾙ平面)
        Me.Controls.Add(Me.Bt_基準平面)
        Me.Controls.Add(Me.Lb_z)
        Me.Controls.Add(Me.Lb_y)
        Me.Controls.Add(Me.Lb_x)
        Me.Controls.Add(Me.Lb_基点1)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "作業平面設定"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "作業平面設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Lb_x As System.Windows.Forms.Label
    Friend WithEvents Lb_y As System.Windows.Forms.Label
    Friend WithEvents Lb_z As System.Windows.Forms.Label
    Friend WithEvents Lb_測点 As System.Windows.Forms.Label
    Friend WithEvents Lb_基点1 As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_x As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm1_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_z As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_y As System.Windows.Forms.Label
    Friend WithEvents Lb_Fm2_x As System.Windows.Forms.Label
    Friend WithEvents Lb_基点２ As System.Windows.Forms.Label
    Friend WithEvents Tb_基点１ As System.Windows.Forms.TextBox
    Friend WithEvents Tb_基点２ As System.Windows.Forms.TextBox
    Friend WithEvents Lb_CADZ As System.Windows.Forms.Label
    Friend WithEvents Lb_CADZ1 As System.Windows.Forms.Label
    Friend WithEvents Lb_CADZ2 As System.Windows.Forms.Label
    Friend WithEvents Bt_クリア As System.Windows.Forms.Button
    Friend WithEvents Bt_基準平面 As System.Windows.Forms.Button
    Friend WithEvents Bt_ﾛｰｶﾙ平面 As System.Windows.Forms.Button
    Friend WithEvents Bt_SetWrite As System.Windows.Forms.Button
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label

End Class
