<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class spa_csv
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

    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents csv_get As System.Windows.Forms.Button
    Friend WithEvents 測点設定 As System.Windows.Forms.Label
    Friend WithEvents set_snm1 As System.Windows.Forms.CheckBox
    Friend WithEvents set_snm12 As System.Windows.Forms.CheckBox
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CancelButton = New System.Windows.Forms.Button
        Me.csv_get = New System.Windows.Forms.Button
        Me.測点設定 = New System.Windows.Forms.Label
        Me.set_snm1 = New System.Windows.Forms.CheckBox
        Me.set_snm12 = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(50, 58)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(80, 24)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "キャンセル"
        '
        'csv_get
        '
        Me.csv_get.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.csv_get.Location = New System.Drawing.Point(138, 58)
        Me.csv_get.Name = "csv_get"
        Me.csv_get.Size = New System.Drawing.Size(80, 24)
        Me.csv_get.TabIndex = 3
        Me.csv_get.Text = "取り込み"
        '
        '測点設定
        '
        Me.測点設定.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.測点設定.Location = New System.Drawing.Point(8, 8)
        Me.測点設定.Name = "測点設定"
        Me.測点設定.Size = New System.Drawing.Size(72, 20)
        Me.測点設定.TabIndex = 4
        Me.測点設定.Text = "測点設定"
        Me.測点設定.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'set_snm1
        '
        Me.set_snm1.AutoCheck = False
        Me.set_snm1.Checked = True
        Me.set_snm1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.set_snm1.Location = New System.Drawing.Point(96, 8)
        Me.set_snm1.Name = "set_snm1"
        Me.set_snm1.Size = New System.Drawing.Size(128, 20)
        Me.set_snm1.TabIndex = 5
        Me.set_snm1.Text = "測点名１のみ使用"
        '
        'set_snm12
        '
        Me.set_snm12.AutoCheck = False
        Me.set_snm12.Location = New System.Drawing.Point(96, 32)
        Me.set_snm12.Name = "set_snm12"
        Me.set_snm12.Size = New System.Drawing.Size(128, 20)
        Me.set_snm12.TabIndex = 6
        Me.set_snm12.Text = "測点名１+測点名２"
        '
        'spa_csv
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(226, 88)
        Me.ControlBox = False
        Me.Controls.Add(Me.set_snm12)
        Me.Controls.Add(Me.set_snm1)
        Me.Controls.Add(Me.測点設定)
        Me.Controls.Add(Me.csv_get)
        Me.Controls.Add(Me.CancelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "spa_csv"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "ﾃﾞｷｽﾊﾟｰﾄｃｓｖ出力ﾃﾞｰﾀ取り込み"
        Me.ResumeLayout(False)

    End Sub

End Class
