<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RowMoveDeleteForm
    Inherits CommonForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Lb_ActSten As System.Windows.Forms.Label
    Friend WithEvents Act_StenNo As System.Windows.Forms.TextBox
    Friend WithEvents Lb_ActTex As System.Windows.Forms.Label
    Friend WithEvents Bt_OK As System.Windows.Forms.Button
    Friend WithEvents Bt_NG As System.Windows.Forms.Button
    Friend WithEvents Rcv_StenNo As System.Windows.Forms.TextBox
    Friend WithEvents Lb_RcvTex As System.Windows.Forms.Label
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lb_ActSten = New System.Windows.Forms.Label
        Me.Act_StenNo = New System.Windows.Forms.TextBox
        Me.Lb_ActTex = New System.Windows.Forms.Label
        Me.Bt_OK = New System.Windows.Forms.Button
        Me.Bt_NG = New System.Windows.Forms.Button
        Me.Rcv_StenNo = New System.Windows.Forms.TextBox
        Me.Lb_RcvTex = New System.Windows.Forms.Label
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Lb_ActSten
        '
        Me.Lb_ActSten.Location = New System.Drawing.Point(8, 8)
        Me.Lb_ActSten.Name = "Lb_ActSten"
        Me.Lb_ActSten.Size = New System.Drawing.Size(32, 23)
        Me.Lb_ActSten.TabIndex = 0
        Me.Lb_ActSten.Text = "測点"
        Me.Lb_ActSten.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Act_StenNo
        '
        Me.Act_StenNo.Location = New System.Drawing.Point(40, 8)
        Me.Act_StenNo.MaxLength = 3
        Me.Act_StenNo.Name = "Act_StenNo"
        Me.Act_StenNo.Size = New System.Drawing.Size(32, 19)
        Me.Act_StenNo.TabIndex = 1
        Me.Act_StenNo.Text = "1"
        Me.Act_StenNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_ActTex
        '
        Me.Lb_ActTex.Location = New System.Drawing.Point(80, 8)
        Me.Lb_ActTex.Name = "Lb_ActTex"
        Me.Lb_ActTex.Size = New System.Drawing.Size(80, 23)
        Me.Lb_ActTex.TabIndex = 2
        Me.Lb_ActTex.Text = "を削除します。"
        Me.Lb_ActTex.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Bt_OK
        '
        Me.Bt_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_OK.Location = New System.Drawing.Point(144, 32)
        Me.Bt_OK.Name = "Bt_OK"
        Me.Bt_OK.TabIndex = 3
        Me.Bt_OK.Text = "OK"
        '
        'Bt_NG
        '
        Me.Bt_NG.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_NG.Location = New System.Drawing.Point(64, 32)
        Me.Bt_NG.Name = "Bt_NG"
        Me.Bt_NG.TabIndex = 4
        Me.Bt_NG.Text = "ｷｬﾝｾﾙ"
        '
        'Rcv_StenNo
        '
        Me.Rcv_StenNo.Location = New System.Drawing.Point(104, 8)
        Me.Rcv_StenNo.MaxLength = 3
        Me.Rcv_StenNo.Name = "Rcv_StenNo"
        Me.Rcv_StenNo.Size = New System.Drawing.Size(32, 19)
        Me.Rcv_StenNo.TabIndex = 5
        Me.Rcv_StenNo.Text = "1"
        Me.Rcv_StenNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_RcvTex
        '
        Me.Lb_RcvTex.Location = New System.Drawing.Point(144, 8)
        Me.Lb_RcvTex.Name = "Lb_RcvTex"
        Me.Lb_RcvTex.Size = New System.Drawing.Size(80, 23)
        Me.Lb_RcvTex.TabIndex = 6
        Me.Lb_RcvTex.Text = "に移動します。"
        Me.Lb_RcvTex.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.Lb_Msg.Size = New System.Drawing.Size(224, 64)
        Me.Lb_Msg.TabIndex = 29
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RowMoveDeleteForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(224, 62)
        Me.ControlBox = False
        Me.Controls.Add(Me.Lb_RcvTex)
        Me.Controls.Add(Me.Rcv_StenNo)
        Me.Controls.Add(Me.Bt_NG)
        Me.Controls.Add(Me.Bt_OK)
        Me.Controls.Add(Me.Lb_ActTex)
        Me.Controls.Add(Me.Act_StenNo)
        Me.Controls.Add(Me.Lb_ActSten)
        Me.Controls.Add(Me.Lb_Msg)
        Me.MaximizeBox = False
        Me.Name = "ﾍﾛﾝ行移動削除"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "ﾍﾛﾝ行移動削除"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
