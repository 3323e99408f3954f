Partial Class SheetManager
    Inherits CommonForm

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Friend WithEvents Bt_終了 As System.Windows.Forms.Button
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label


    Friend WithEvents Lb_Sht As System.Windows.Forms.Label
    Friend WithEvents Lb_Dt As System.Windows.Forms.Label
    Friend WithEvents Lb_CAD基準点 As System.Windows.Forms.Label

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

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Bt_終了 = New System.Windows.Forms.Button
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.Lb_Sht = New System.Windows.Forms.Label
        Me.Lb_Dt = New System.Windows.Forms.Label
        Me.Lb_CAD基準点 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Bt_終了
        '
        Me.Bt_終了.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_終了.Location = New System.Drawing.Point(381, 24)
        Me.Bt_終了.Name = "Bt_終了"
        Me.Bt_終了.Size = New System.Drawing.Size(95, 24)
        Me.Bt_終了.TabIndex = 0
        Me.Bt_終了.Text = "終了"
        '
        'Lb_Msg
        '
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(478, 48)
        Me.Lb_Msg.TabIndex = 1
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_Sht
        '
        Me.Lb_Sht.Location = New System.Drawing.Point(40, 0)
        Me.Lb_Sht.Name = "Lb_Sht"
        Me.Lb_Sht.Size = New System.Drawing.Size(64, 16)
        Me.Lb_Sht.TabIndex = 2
        Me.Lb_Sht.Text = "ｼｰﾄ名"
        Me.Lb_Sht.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Lb_Dt
        '
        Me.Lb_Dt.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Dt.Name = "Lb_Dt"
        Me.Lb_Dt.Size = New System.Drawing.Size(32, 16)
        Me.Lb_Dt.TabIndex = 3
        Me.Lb_Dt.Text = "ﾃﾞｰﾀ"
        Me.Lb_Dt.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Lb_CAD基準点
        '
        Me.Lb_CAD基準点.Location = New System.Drawing.Point(152, 0)
        Me.Lb_CAD基準点.Name = "Lb_CAD基準点"
        Me.Lb_CAD基準点.Size = New System.Drawing.Size(304, 16)
        Me.Lb_CAD基準点.TabIndex = 4
        Me.Lb_CAD基準点.Text = "測点　　   　  　CAD基準点　  　 　回転(度)         倍率"
        Me.Lb_CAD基準点.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ｼｰﾄ管理
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(478, 48)
        Me.ControlBox = False
        Me.Controls.Add(Me.Lb_CAD基準点)
        Me.Controls.Add(Me.Lb_Dt)
        Me.Controls.Add(Me.Lb_Sht)
        Me.Controls.Add(Me.Bt_終了)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ｼｰﾄ管理"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "ｼｰﾄ管理"
        Me.ResumeLayout(False)

    End Sub

End Class
