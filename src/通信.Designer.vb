<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 通信
    Inherits CommonForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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
        Me.components = New System.ComponentModel.Container
        Me.Bt_終了 = New System.Windows.Forms.Button
        Me.GetDt = New System.Windows.Forms.Button
        Me.NumberLabel = New System.Windows.Forms.Label
        Me.SendButton = New System.Windows.Forms.Button
        Me.DataLengthLabel = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GB_通信条件 = New System.Windows.Forms.GroupBox
        Me.Cb_StBits = New System.Windows.Forms.ComboBox
        Me.Cb_Parity = New System.Windows.Forms.ComboBox
        Me.Cb_DtLen = New System.Windows.Forms.ComboBox
        Me.SendSelectedButton = New System.Windows.Forms.Button
        Me.Lb_Msg = New System.Windows.Forms.Label
        Me.PortComboBox = New System.Windows.Forms.ComboBox
        Me.PortGroup = New System.Windows.Forms.GroupBox
        Me.SerialPort = New System.IO.Ports.SerialPort(Me.components)
        Me.TransferDataGroup = New System.Windows.Forms.GroupBox
        Me.Gb_通信速度 = New System.Windows.Forms.GroupBox
        Me.Speed19200Radio = New System.Windows.Forms.RadioButton
        Me.Speed9600Radio = New System.Windows.Forms.RadioButton
        Me.Speed4800Radio = New System.Windows.Forms.RadioButton
        Me.GB_通信条件.SuspendLayout()
        Me.PortGroup.SuspendLayout()
        Me.TransferDataGroup.SuspendLayout()
        Me.Gb_通信速度.SuspendLayout()
        Me.SuspendLayout()
        '
        'Bt_終了
        '
        Me.Bt_終了.Location = New System.Drawing.Point(247, 138)
        Me.Bt_終了.Name = "Bt_終了"
        Me.Bt_終了.Size = New System.Drawing.Size(104, 28)
        Me.Bt_終了.TabIndex = 0
        Me.Bt_終了.Text = "終了"
        '
        'GetDt
        '
        Me.GetDt.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GetDt.Location = New System.Drawing.Point(8, 10)
        Me.GetDt.Name = "GetDt"
        Me.GetDt.Size = New System.Drawing.Size(87, 28)
        Me.GetDt.TabIndex = 1
        Me.GetDt.Text = "受信"
        Me.GetDt.UseVisualStyleBackColor = False
        '
        'NumberLabel
        '
        Me.NumberLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.NumberLabel.Location = New System.Drawing.Point(10, 18)
        Me.NumberLabel.Name = "NumberLabel"
        Me.NumberLabel.Size = New System.Drawing.Size(138, 22)
        Me.NumberLabel.TabIndex = 10
        Me.NumberLabel.Text = "     000 : No.**+**.****"
        Me.NumberLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SendButton
        '
        Me.SendButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SendButton.Location = New System.Drawing.Point(266, 10)
        Me.SendButton.Name = "SendButton"
        Me.SendButton.Size = New System.Drawing.Size(87, 28)
        Me.SendButton.TabIndex = 11
        Me.SendButton.Text = "送信"
        Me.SendButton.UseVisualStyleBackColor = False
        '
        'DataLengthLabel
        '
        Me.DataLengthLabel.Location = New System.Drawing.Point(6, 22)
        Me.DataLengthLabel.Name = "DataLengthLabel"
        Me.DataLengthLabel.Size = New System.Drawing.Size(70, 16)
        Me.DataLengthLabel.TabIndex = 13
        Me.DataLengthLabel.Text = "ﾃﾞ-ﾀ長　   ："
        Me.DataLengthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 16)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "ﾊﾟﾘﾃｨ-　   ："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "ｽﾄｯﾌﾟﾋﾞｯﾄ ："
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GB_通信条件
        '
        Me.GB_通信条件.Controls.Add(Me.Cb_StBits)
        Me.GB_通信条件.Controls.Add(Me.Cb_Parity)
        Me.GB_通信条件.Controls.Add(Me.Cb_DtLen)
        Me.GB_通信条件.Controls.Add(Me.DataLengthLabel)
        Me.GB_通信条件.Controls.Add(Me.Label2)
        Me.GB_通信条件.Controls.Add(Me.Label3)
        Me.GB_通信条件.Location = New System.Drawing.Point(96, 80)
        Me.GB_通信条件.Name = "GB_通信条件"
        Me.GB_通信条件.Size = New System.Drawing.Size(142, 86)
        Me.GB_通信条件.TabIndex = 16
        Me.GB_通信条件.TabStop = False
        Me.GB_通信条件.Text = "通信条件"
        '
        'Cb_StBits
        '
        Me.Cb_StBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_StBits.FormattingEnabled = True
        Me.Cb_StBits.Items.AddRange(New Object() {"   1", "   2"})
        Me.Cb_StBits.Location = New System.Drawing.Point(80, 60)
        Me.Cb_StBits.Name = "Cb_StBits"
        Me.Cb_StBits.Size = New System.Drawing.Size(56, 20)
        Me.Cb_StBits.TabIndex = 34
        '
        'Cb_Parity
        '
        Me.Cb_Parity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_Parity.FormattingEnabled = True
        Me.Cb_Parity.Items.AddRange(New Object() {" 無し", " 奇数", " 偶数"})
        Me.Cb_Parity.Location = New System.Drawing.Point(80, 40)
        Me.Cb_Parity.Name = "Cb_Parity"
        Me.Cb_Parity.Size = New System.Drawing.Size(56, 20)
        Me.Cb_Parity.TabIndex = 33
        '
        'Cb_DtLen
        '
        Me.Cb_DtLen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_DtLen.FormattingEnabled = True
        Me.Cb_DtLen.Items.AddRange(New Object() {"   7", "   8"})
        Me.Cb_DtLen.Location = New System.Drawing.Point(80, 20)
        Me.Cb_DtLen.Name = "Cb_DtLen"
        Me.Cb_DtLen.Size = New System.Drawing.Size(56, 20)
        Me.Cb_DtLen.TabIndex = 32
        '
        'SendSelectedButton
        '
        Me.SendSelectedButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SendSelectedButton.Location = New System.Drawing.Point(266, 44)
        Me.SendSelectedButton.Name = "SendSelectedButton"
        Me.SendSelectedButton.Size = New System.Drawing.Size(87, 28)
        Me.SendSelectedButton.TabIndex = 17
        Me.SendSelectedButton.Text = "選択範囲送信"
        Me.SendSelectedButton.UseVisualStyleBackColor = False
        '
        'Lb_Msg
        '
        Me.Lb_Msg.BackColor = System.Drawing.SystemColors.Control
        Me.Lb_Msg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lb_Msg.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lb_Msg.Location = New System.Drawing.Point(0, 0)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(361, 176)
        Me.Lb_Msg.TabIndex = 29
        Me.Lb_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PortComboBox
        '
        Me.PortComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PortComboBox.FormattingEnabled = True
        Me.PortComboBox.Location = New System.Drawing.Point(6, 20)
        Me.PortComboBox.Name = "PortComboBox"
        Me.PortComboBox.Size = New System.Drawing.Size(96, 20)
        Me.PortComboBox.TabIndex = 30
        '
        'PortGroup
        '
        Me.PortGroup.Controls.Add(Me.PortComboBox)
        Me.PortGroup.Location = New System.Drawing.Point(244, 80)
        Me.PortGroup.Name = "PortGroup"
        Me.PortGroup.Size = New System.Drawing.Size(110, 50)
        Me.PortGroup.TabIndex = 31
        Me.PortGroup.TabStop = False
        Me.PortGroup.Text = "COMﾎﾟｰﾄ選択"
        '
        'SerialPort
        '
        Me.SerialPort.BaudRate = 19200
        Me.SerialPort.PortName = "COM4"
        Me.SerialPort.ReadTimeout = 3000
        Me.SerialPort.WriteTimeout = 3000
        '
        'TransferDataGroup
        '
        Me.TransferDataGroup.BackColor = System.Drawing.SystemColors.Control
        Me.TransferDataGroup.Controls.Add(Me.NumberLabel)
        Me.TransferDataGroup.Location = New System.Drawing.Point(102, 18)
        Me.TransferDataGroup.Name = "TransferDataGroup"
        Me.TransferDataGroup.Size = New System.Drawing.Size(156, 46)
        Me.TransferDataGroup.TabIndex = 32
        Me.TransferDataGroup.TabStop = False
        Me.TransferDataGroup.Text = "送受信ﾃﾞｰﾀ"
        '
        'Gb_通信速度
        '
        Me.Gb_通信速度.Controls.Add(Me.Speed19200Radio)
        Me.Gb_通信速度.Controls.Add(Me.Speed9600Radio)
        Me.Gb_通信速度.Controls.Add(Me.Speed4800Radio)
        Me.Gb_通信速度.Location = New System.Drawing.Point(8, 80)
        Me.Gb_通信速度.Name = "Gb_通信速度"
        Me.Gb_通信速度.Size = New System.Drawing.Size(82, 86)
        Me.Gb_通信速度.TabIndex = 33
        Me.Gb_通信速度.TabStop = False
        Me.Gb_通信速度.Text = "通信速度"
        '
        'Speed19200Radio
        '
        Me.Speed19200Radio.AutoSize = True
        Me.Speed19200Radio.Location = New System.Drawing.Point(10, 62)
        Me.Speed19200Radio.Name = "Speed19200Radio"
        Me.Speed19200Radio.Size = New System.Drawing.Size(63, 16)
        Me.Speed19200Radio.TabIndex = 2
        Me.Speed19200Radio.Text = " : 19200"
        Me.Speed19200Radio.UseVisualStyleBackColor = True
        '
        'Speed9600Radio
        '
        Me.Speed9600Radio.AutoSize = True
        Me.Speed9600Radio.Location = New System.Drawing.Point(10, 42)
        Me.Speed9600Radio.Name = "Speed9600Radio"
        Me.Speed9600Radio.Size = New System.Drawing.Size(61, 16)
        Me.Speed9600Radio.TabIndex = 1
        Me.Speed9600Radio.Text = " :  9600"
        Me.Speed9600Radio.UseVisualStyleBackColor = True
        '
        'Speed4800Radio
        '
        Me.Speed4800Radio.AutoSize = True
        Me.Speed4800Radio.Checked = True
        Me.Speed4800Radio.Location = New System.Drawing.Point(10, 22)
        Me.Speed4800Radio.Name = "Speed4800Radio"
        Me.Speed4800Radio.Size = New System.Drawing.Size(61, 16)
        Me.Speed4800Radio.TabIndex = 0
        Me.Speed4800Radio.TabStop = True
        Me.Speed4800Radio.Text = " :  4800"
        Me.Speed4800Radio.UseVisualStyleBackColor = True
        '
        '通信
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(361, 176)
        Me.ControlBox = False
        Me.Controls.Add(Me.Gb_通信速度)
        Me.Controls.Add(Me.TransferDataGroup)
        Me.Controls.Add(Me.PortGroup)
        Me.Controls.Add(Me.GB_通信条件)
        Me.Controls.Add(Me.SendSelectedButton)
        Me.Controls.Add(Me.SendButton)
        Me.Controls.Add(Me.GetDt)
        Me.Controls.Add(Me.Bt_終了)
        Me.Controls.Add(Me.Lb_Msg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "通信"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "通信"
        Me.GB_通信条件.ResumeLayout(False)
        Me.PortGroup.ResumeLayout(False)
        Me.TransferDataGroup.ResumeLayout(False)
        Me.Gb_通信速度.ResumeLayout(False)
        Me.Gb_通信速度.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GetDt As System.Windows.Forms.Button
    Friend WithEvents NumberLabel As System.Windows.Forms.Label
    Friend WithEvents Bt_終了 As System.Windows.Forms.Button
    Friend WithEvents SendButton As System.Windows.Forms.Button
    Friend WithEvents DataLengthLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GB_通信条件 As System.Windows.Forms.GroupBox
    Friend WithEvents SendSelectedButton As System.Windows.Forms.Button
    Friend WithEvents PortComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PortGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SerialPort As System.IO.Ports.SerialPort
    Friend WithEvents Cb_StBits As System.Windows.Forms.ComboBox
    Friend WithEvents Cb_Parity As System.Windows.Forms.ComboBox
    Friend WithEvents Cb_DtLen As System.Windows.Forms.ComboBox
    Friend WithEvents TransferDataGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Gb_通信速度 As System.Windows.Forms.GroupBox
    Friend WithEvents Speed19200Radio As System.Windows.Forms.RadioButton
    Friend WithEvents Speed9600Radio As System.Windows.Forms.RadioButton
    Friend WithEvents Speed4800Radio As System.Windows.Forms.RadioButton
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
End Class
