<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 測点検索
    Inherits CommonForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ' メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    ' Windows フォーム デザイナを使用して変更できます。  
    ' コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Lb_x = New System.Windows.Forms.Label
        Me.Lb_y = New System.Windows.Forms.Label
        Me.Lb_z = New System.Windows.Forms.Label
        Me.Bt_中止 = New System.Windows.Forms.Button
        Me.Lb_測点 = New System.Windows.Forms.Label
        Me.Tb_基点１ = New System.Windows.Forms.TextBox
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.Lb_ｼｰﾄ名 = New System.Windows.Forms.Label
        Me.Lb_行数 = New System.Windows.Forms.Label
        Me.Bt_クリア = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Lb_x
        '
        Me.Lb_x.Location = New System.Drawing.Point(208, 32)
        Me.Lb_x.Name = "Lb_x"
        Me.Lb_x.Size = New System.Drawing.Size(40, 16)
        Me.Lb_x.TabIndex = 15
        Me.Lb_x.Text = "x"
        Me.Lb_x.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_y
        '
        Me.Lb_y.Location = New System.Drawing.Point(296, 32)
        Me.Lb_y.Name = "Lb_y"
        Me.Lb_y.Size = New System.Drawing.Size(40, 16)
        Me.Lb_y.TabIndex = 16
        Me.Lb_y.Text = "y"
        Me.Lb_y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_z
        '
        Me.Lb_z.Location = New System.Drawing.Point(384, 32)
        Me.Lb_z.Name = "Lb_z"
        Me.Lb_z.Size = New System.Drawing.Size(40, 16)
        Me.Lb_z.TabIndex = 17
        Me.Lb_z.Text = "z"
        Me.Lb_z.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_中止
        '
        Me.Bt_中止.BackColor = System.Drawing.SystemColors.Control
        Me.Bt_中止.Location = New System.Drawing.Point(360, 5)
        Me.Bt_中止.Name = "Bt_中止"
        Me.Bt_中止.Size = New System.Drawing.Size(88, 24)
        Me.Bt_中止.TabIndex = 4
        Me.Bt_中止.Text = "終了"
        '
        'Lb_測点
        '
        Me.Lb_測点.Location = New System.Drawing.Point(8, 8)
        Me.Lb_測点.Name = "Lb_測点"
        Me.Lb_測点.Size = New System.Drawing.Size(48, 19)
        Me.Lb_測点.TabIndex = 14
        Me.Lb_測点.Text = "測点　："
        Me.Lb_測点.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tb_基点１
        '
        Me.Tb_基点１.Location = New System.Drawing.Point(56, 8)
        Me.Tb_基点１.Name = "Tb_基点１"
        Me.Tb_基点１.Size = New System.Drawing.Size(104, 19)
        Me.Tb_基点１.TabIndex = 34
        Me.Tb_基点１.Text = ""
        '
        'Lb_Msg
        '
        Me.Lb_Msg.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(448, 34)
        Me.Lb_Msg.TabIndex = 41
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_ｼｰﾄ名
        '
        Me.Lb_ｼｰﾄ名.Location = New System.Drawing.Point(56, 32)
        Me.Lb_ｼｰﾄ名.Name = "Lb_ｼｰﾄ名"
        Me.Lb_ｼｰﾄ名.Size = New System.Drawing.Size(40, 16)
        Me.Lb_ｼｰﾄ名.TabIndex = 42
        Me.Lb_ｼｰﾄ名.Text = "ｼｰﾄ名"
        Me.Lb_ｼｰﾄ名.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_行数
        '
        Me.Lb_行数.Location = New System.Drawing.Point(148, 32)
        Me.Lb_行数.Name = "Lb_行数"
        Me.Lb_行数.Size = New System.Drawing.Size(40, 16)
        Me.Lb_行数.TabIndex = 43
        Me.Lb_行数.Text = "行数"
        Me.Lb_行数.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_クリア
        '
        Me.Bt_クリア.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.Bt_クリア.Location = New System.Drawing.Point(272, 5)
        Me.Bt_クリア.Name = "Bt_クリア"
        Me.Bt_クリア.Size = New System.Drawing.Size(88, 24)
        Me.Bt_クリア.TabIndex = 46
        Me.Bt_クリア.Text = "クリア"
        '
        '測点検索
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(448, 32)
        Me.ControlBox = False
        Me.Controls.Add(Me.Bt_クリア)
        Me.Controls.Add(Me.Lb_行数)
        Me.Controls.Add(Me.Lb_ｼｰﾄ名)
        Me.Controls.Add(Me.Tb_基点１)
        Me.Controls.Add(Me.Lb_測点)
        Me.Controls.Add(Me.Bt_中止)
        Me.Controls.Add(Me.Lb_z)
        Me.Controls.Add(Me.Lb_y)
        Me.Controls.Add(Me.Lb_x)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "測点検索"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "測点検索(ﾃﾞｰﾀｼｰﾄ)"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Lb_x As System.Windows.Forms.Label
    Friend WithEvents Lb_y As System.Windows.Forms.Label
    Friend WithEvents Lb_z As System.Windows.Forms.Label
    Friend WithEvents Bt_中止 As System.Windows.Forms.Button
    Friend WithEvents Lb_測点 As System.Windows.Forms.Label
    Friend WithEvents Tb_基点１ As System.Windows.Forms.TextBox
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents Lb_ｼｰﾄ名 As System.Windows.Forms.Label
    Friend WithEvents Lb_行数 As System.Windows.Forms.Label
    Friend WithEvents Bt_クリア As System.Windows.Forms.Button
End Class
