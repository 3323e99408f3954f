Partial Class 連続線
    Inherits CommonForm

#Region " Windows フォーム デザイナーで生成されたコード "

    Public Sub New()
        MyBase.New()

        ' この呼び出しは Windows フォーム デザイナーで必要です。
        InitializeComponent()

    End Sub

    ' Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ' メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    ' Windows フォーム デザイナーを使用して変更できます。
    ' コード エディタを使って変更しないでください。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GB_設定 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_直単 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_単直 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_単曲線 As System.Windows.Forms.RadioButton
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents 連続線_NG As System.Windows.Forms.Button
    Friend WithEvents Bt_中止 As System.Windows.Forms.Button
    Friend WithEvents Bt_Draw As System.Windows.Forms.Button

    'メモ: 以下のプロシージャ宣言は Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して設定できます。  
    'コード エディタを使用してください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.連続線_NG = New System.Windows.Forms.Button
        Me.GB_設定 = New System.Windows.Forms.GroupBox
        Me.Rb_直単 = New System.Windows.Forms.RadioButton
        Me.Rb_単直 = New System.Windows.Forms.RadioButton
        Me.Rb_単曲線 = New System.Windows.Forms.RadioButton
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.Bt_中止 = New System.Windows.Forms.Button
        Me.Bt_Draw = New System.Windows.Forms.Button
        Me.GB_設定.SuspendLayout()
        Me.SuspendLayout()
        '
        '連続線_NG
        '
        Me.連続線_NG.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.連続線_NG.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.連続線_NG.Location = New System.Drawing.Point(0, 80)
        Me.連続線_NG.Name = "連続線_NG"
        Me.連続線_NG.Size = New System.Drawing.Size(64, 24)
        Me.連続線_NG.TabIndex = 1
        Me.連続線_NG.Text = "キャンセル"
        Me.連続線_NG.UseVisualStyleBackColor = False
        '
        'GB_設定
        '
        Me.GB_設定.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.GB_設定.Controls.Add(Me.Rb_直単)
        Me.GB_設定.Controls.Add(Me.Rb_単直)
        Me.GB_設定.Controls.Add(Me.Rb_単曲線)
        Me.GB_設定.Dock = System.Windows.Forms.DockStyle.Top
        Me.GB_設定.Location = New System.Drawing.Point(0, 0)
        Me.GB_設定.Name = "GB_設定"
        Me.GB_設定.Size = New System.Drawing.Size(120, 80)
        Me.GB_設定.TabIndex = 0
        Me.GB_設定.TabStop = False
        '
        'Rb_直単
        '
        Me.Rb_直単.AutoCheck = False
        Me.Rb_直単.Checked = True
        Me.Rb_直単.Location = New System.Drawing.Point(8, 8)
        Me.Rb_直単.Name = "Rb_直単"
        Me.Rb_直単.Size = New System.Drawing.Size(104, 19)
        Me.Rb_直単.TabIndex = 0
        Me.Rb_直単.Text = "直線->単曲線"
        '
        'Rb_単直
        '
        Me.Rb_単直.AutoCheck = False
        Me.Rb_単直.Location = New System.Drawing.Point(8, 32)
        Me.Rb_単直.Name = "Rb_単直"
        Me.Rb_単直.Size = New System.Drawing.Size(104, 19)
        Me.Rb_単直.TabIndex = 1
        Me.Rb_単直.Text = "単曲線->直線"
        '
        'Rb_単曲線
        '
        Me.Rb_単曲線.AutoCheck = False
        Me.Rb_単曲線.Location = New System.Drawing.Point(8, 56)
        Me.Rb_単曲線.Name = "Rb_単曲線"
        Me.Rb_単曲線.Size = New System.Drawing.Size(104, 19)
        Me.Rb_単曲線.TabIndex = 2
        Me.Rb_単曲線.Text = "単曲線"
        '
        'Lb_Msg
        '
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(120, 126)
        Me.Lb_Msg.TabIndex = 54
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Bt_中止
        '
        Me.Bt_中止.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Bt_中止.Location = New System.Drawing.Point(0, 103)
        Me.Bt_中止.Name = "Bt_中止"
        Me.Bt_中止.Size = New System.Drawing.Size(64, 24)
        Me.Bt_中止.TabIndex = 2
        Me.Bt_中止.Text = "終了"
        '
        'Bt_Draw
        '
        Me.Bt_Draw.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_Draw.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Bt_Draw.Location = New System.Drawing.Point(64, 80)
        Me.Bt_Draw.Name = "Bt_Draw"
        Me.Bt_Draw.Size = New System.Drawing.Size(56, 47)
        Me.Bt_Draw.TabIndex = 55
        Me.Bt_Draw.Text = "確定"
        Me.Bt_Draw.UseVisualStyleBackColor = False
        '
        '連続線
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(120, 126)
        Me.ControlBox = False
        Me.Controls.Add(Me.Bt_Draw)
        Me.Controls.Add(Me.Bt_中止)
        Me.Controls.Add(Me.GB_設定)
        Me.Controls.Add(Me.連続線_NG)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(126, 158)
        Me.Name = "連続線"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "連続線"
        Me.TopMost = True
        Me.GB_設定.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
