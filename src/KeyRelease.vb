''' <summary>
''' Shows the serial or user ID and takes an unlock key that switches the program between the Temp,
''' Small and paused (一時停止) modes held in FullFLg. On load, the serial from Dsp_Serial_Get is split
''' across four labels, and Full_Temp_Mode lays out the form for the current mode. Clicking a serial
''' label swaps those labels for text boxes, so a 14-character user ID can be typed instead.
''' Bt_IN_Click builds three candidate keys from that ID or serial with EldatecKey_Make and compares
''' the typed key against them. On a match it updates FullFLg and ExeSettings, saves them into
''' My.Settings.ExEProp and reapplies Full_Temp_Mode. Closing hands control back to the form held in
''' M_form.
''' </summary>
Public Class KeyRelease

#Region "フィールド"
    ''' <summary>
    ''' Form made visible again on exit. The caller must assign it before Bt_終了 is pressed, or
    ''' ｷｰ解除終了処理 falls into its error label.
    ''' </summary>
    Friend M_form As fm_main
#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "各ｲﾍﾞﾝﾄ処理"

    Private Sub ｷｰ解除_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This also catches a serial Dsp_Serial_Get could not give (Nothing), because the
        ' Substring calls below would throw.
        On Error GoTo L0
		Dim ser As String = Dsp_Serial_Get(ExeSettings.EldatecKey, ExeSettings.UserID)
		With Me
			.Lb_Msg.Visible = False
			.Lb_Ver.Text = SetVerTex(CInt(FullFLg)) 'ﾊﾞｰｼﾞｮﾝ表示
			' The serial is shown in groups of 4+4+4+2, so it needs at least 14 characters: chars
			' 0-3 go to No0, 4-7 to No1, 8-11 to No2 and 12-13 to NoV.
			.Lb_No0.Text = ser.Substring(0, 4)
			.Lb_No1.Text = ser.Substring(4, 4)
			.Lb_No2.Text = ser.Substring(8, 4)
			.Lb_NoV.Text = ser.Substring(12, 2)

			.Tb_Ky0.Select()
			' Full_Temp_Mode may take a further 50 off this height in paused mode, so it has to
			' run after this line.
			.Height = 200
			' Bt_IN_Click reads the Visible state of these boxes to decide whether a typed user ID
			' replaces the stored serial.
			.Tb_UID0.Visible = False
			.Tb_UID1.Visible = False
			.Tb_UID2.Visible = False
			.Tb_UIDV.Visible = False
			Call Full_Temp_Mode()
		End With

		Exit Sub
L0:
		Msg_Box(Lb_Msg, "Error ｷｰ解除_Load(ｷｰ解除)", 1)
	End Sub
	Private Sub ｷｰ解除終了処理()
		On Error GoTo L0

		With Me
			' Only the main form is shown and activated here; this form is not closed.
			.M_form.Visible = True
			M_form.Activate()
		End With

		Exit Sub
L0:
		Msg_Box(Lb_Msg, "Error ｷｰ解除終了処理(ｷｰ解除)", 1)
	End Sub
	Private Sub Bt_終了_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_終了.Click
		ｷｰ解除終了処理()
	End Sub

	''' <summary>
	''' Clears both the key boxes and the user-ID boxes, and returns focus to the first key box.
	''' </summary>
	Private Sub Form_Cle()
		Tb_Ky0.Text = ""
		Tb_Ky1.Text = ""
		Tb_Ky2.Text = ""
		Tb_Ky0.Select()
		Tb_UID0.Text = ""
		Tb_UID1.Text = ""
		Tb_UID2.Text = ""
		Tb_UIDV.Text = ""
	End Sub
    ''' <summary>
    ''' In paused mode the key-entry controls are hidden and the form shrinks by 50, leaving a
    ''' version-only dialog. Small and Temp only clear the key boxes. Any other FullFLg still gets
    ''' the group title and version label below.
    ''' </summary>
    Private Sub Full_Temp_Mode()

        Select Case FullFLg
            Case 定数.一時停止
                Lb_Ver.BackColor = Color.FromArgb(255, 140, 215, 210)
                Tb_Ky0.Hide()
                Tb_Ky1.Hide()
                Tb_Ky2.Hide()
                Bt_IN.Hide()
                GB_Key.Hide()

                Me.Text = "バージョン情報"
                Me.Height = Me.Height - 50
                Bt_終了.Select()
            Case 定数.Small
                Lb_Ver.BackColor = Color.FromArgb(255, 255, 190, 190)
                Tb_Ky0.Text = ""
                Tb_Ky1.Text = ""
                Tb_Ky2.Text = ""
                Bt_終了.Select()
            Case 定数.Temp
                Lb_Ver.BackColor = Color.FromArgb(255, 255, 255, 190)
                Tb_Ky0.Text = ""
                Tb_Ky1.Text = ""
                Tb_Ky2.Text = ""
                Bt_終了.Select()
        End Select

        ' A stored user ID of exactly 14 characters, the same length Bt_IN_Click demands of a
        ' typed ID, is marked with asterisks.
        If ExeSettings.UserID.Length = 14 Then
            GB_ｼﾘｱﾙ.Text = "※ユーザーID※"
        Else
            GB_ｼﾘｱﾙ.Text = "ユーザーID"
        End If
		' Refreshed here because Bt_IN_Click may have just changed FullFLg.
		Lb_Ver.Text = SetVerTex(CInt(FullFLg)) 'ﾊﾞｰｼﾞｮﾝ表示

    End Sub
    Private Sub Bt_IN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_IN.Click

		Try
            ' "0" has length 1, so when the ID boxes are hidden the length-14 test further down
            ' fails and the stored serial is used.
            Dim uid As String = "0"
            If Tb_UID0.Visible Then
                ' The four parts are joined, e.g. 4+4+4+2 characters give the required 14.
                uid = Tb_UID0.Text & Tb_UID1.Text & Tb_UID2.Text & Tb_UIDV.Text
                If uid.Length <> 14 Then
                    Call Msg_Box(Lb_Msg, "ﾕｰｻﾞｰIDに誤りがあります。" & vbCrLf & vbCrLf & "OK?", 0)
                    Exit Sub
                End If
            End If

            Dim VBuff As String = ""
            Dim VTamp As String = ""
            Dim hTame As String = ""
            Dim KBuff As String = Tb_Ky0.Text & Tb_Ky1.Text & Tb_Ky2.Text

            ' Any other total, including empty boxes, is rejected before key generation. For
            ' example, "1234"+"5678"+"90" is 10 and passes.
            If KBuff.Length = 6 Or KBuff.Length = 8 Or KBuff.Length = 10 Then
            Else
                Call Msg_Box(Lb_Msg, "入力ｷｰに誤りがあります。" & vbCrLf & vbCrLf & "OK?", 0)
                Exit Sub
            End If

            ' A value of 9 marks that a typed user ID was used, so each matching branch also
            ' stores it in ExeSettings.UserID.
            Dim UID_Filg As Integer = -9
            Dim ser As String
            If uid.Length = 14 Then
                ' Closing the ID boxes now means a second press without reopening them falls back
                ' to the stored serial.
                BTN_ONF_UID(False)
                ser = uid
                UID_Filg = 9
                'UID表示
                Lb_No0.Text = Tb_UID0.Text
                Lb_No1.Text = Tb_UID1.Text
                Lb_No2.Text = Tb_UID2.Text
                Lb_NoV.Text = Tb_UIDV.Text
            Else
                ser = Dsp_Serial_Get(ExeSettings.EldatecKey, ExeSettings.UserID)
            End If

            ' The three buffers passed here are the candidates that KBuff is compared against
            ' below.
            Call EldatecKey_Make(ser, VBuff, VTamp, hTame)

            Dim path As String = System.Reflection.Assembly.GetExecutingAssembly.Location
            Dim _StrForOut As String = path.Replace(exeName, "")
            Dim sPath As String = _StrForOut & PrPFile

            ' Select Case takes the first case that matches, so VBuff is checked before VTamp, and
            ' VTamp before hTame.
            Select Case KBuff
                ' Temp key. FSFlg tracks history: -9 nothing yet, 50 Small applied, 25 Temp used,
                ' 75 both. Temp is granted only from -9 or 50, so -9 becomes 25 and 50 becomes 75.
                ' This allows one use; entering this key while already in Temp does nothing.
                Case VBuff
                    If FullFLg <> 定数.Temp Then
                        If ExeSettings.FSFlg = -9 Or ExeSettings.FSFlg = 50 Then
                            If ExeSettings.FSFlg = 50 Then
                                Call Msg_Box(Lb_Msg, _
                                """Temp Version""のご使用は" & vbCrLf & _
                                "1PCにつき1回になります。" & vbCrLf & vbCrLf & _
                                """Temp Version""終了後に" & vbCrLf & _
                                """Small Version""に戻します。" & vbCrLf & vbCrLf & _
                                "OK?", 0)
                            Else
                                Call Msg_Box(Lb_Msg, _
                                """Temp Version""のご使用は" & vbCrLf & _
                                "1PCにつき1回になります。" & vbCrLf & vbCrLf & _
                                "OK?", 0)
                            End If
                            Key_Set(VBuff)
                            FullFLg = 定数.Temp
                            If ExeSettings.FSFlg = 50 Then
                                ExeSettings.FSFlg += 25
                            Else
                                ExeSettings.FSFlg = 25
                            End If
                            If UID_Filg = 9 Then
                                ExeSettings.UserID = uid
                            End If
                            Call Full_Temp_Mode()
                            ' Saved only after FullFLg and ExeSettings are updated, so PrP_String
                            ' serializes the new state.
                            My.Settings.ExEProp = PrP_String() : My.Settings.Save()
                        Else
                            Call Msg_Box(Lb_Msg, _
                            "過去に""Temp Version""が" & vbCrLf & _
                            "使用されています。" & vbCrLf & vbCrLf & _
                            """Temp Version""のご使用は" & vbCrLf & _
                            "1PCにつき1回になります。" & vbCrLf & vbCrLf & _
                            "OK?", 0)
                        End If
                    End If

                ' Small key. In Small already, nothing happens. From Temp, only the message is
                ' shown and FullFLg stays Temp, but FSFlg still advances, e.g. 25 to 75. Otherwise
                ' the key is stored and the mode becomes Small, with -9 becoming 50.
                Case VTamp
                    If FullFLg <> 定数.Small Then

                        If FullFLg = 定数.Temp Then
                            Call Msg_Box(Lb_Msg, _
                            """Temp Version""終了後に" & vbCrLf & _
                            """Small Version""に切り替えます。" & vbCrLf & vbCrLf & _
                            "OK?", 0)
                        Else
                            Key_Set(VTamp)
                            FullFLg = 定数.Small
                        End If
                        Select Case ExeSettings.FSFlg
                            Case -9
                                ExeSettings.FSFlg = 50
                            Case 25
                                ExeSettings.FSFlg += 50
                            Case 75
                        End Select
                        If UID_Filg = 9 Then
                            ExeSettings.UserID = uid
                        End If
                        Call Full_Temp_Mode()
                        My.Settings.ExEProp = PrP_String() : My.Settings.Save()
                    End If

                ' The pause key applies in every mode and leaves FSFlg untouched.
                Case hTame
                    Key_Set(hTame)
                    FullFLg = 定数.一時停止

                    If UID_Filg = 9 Then
                        ExeSettings.UserID = uid
                    End If
                    Call Full_Temp_Mode()
                    My.Settings.ExEProp = PrP_String() : My.Settings.Save()

                Case Else
                    Call Msg_Box(Lb_Msg, "入力ｷｰに誤りがあります。" & vbCrLf & vbCrLf & "OK?", 0)
            End Select


        Catch ex As Exception
            Call Msg_Box(Lb_Msg, ex.Message & "ｷｰ解除_Load(ｷｰ解除)", 1)
        End Try
    End Sub

    Private Sub Tb_Ky0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tb_Ky0.TextChanged
        ' Focus moves on after 4, 4 and then 2 characters, matching a 10-character key. Nothing
        ' here truncates longer input.
        If Tb_Ky0.Text.Length > 3 Then Tb_Ky1.Select()
    End Sub
    Private Sub Tb_Ky1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tb_Ky1.TextChanged
        If Tb_Ky1.Text.Length > 3 Then Tb_Ky2.Select()
    End Sub
    Private Sub Tb_Ky2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tb_Ky2.TextChanged
        If Tb_Ky2.Text.Length > 1 Then Bt_IN.Select()
    End Sub

    Private Sub Lb_Msg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lb_Msg.MouseDown
        ' Clicking the message dismisses it and clears all inputs. A right click with the ID boxes
        ' open also closes them; a left click returns to the first ID box.
        Call Form_Cle()
        Lb_Msg.Visible = False
        If Tb_UID0.Visible Then
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Call BTN_ONF_UID(False)
            Else
                Tb_UID0.Select()
            End If
        End If
    End Sub
    ''' <summary>
    ''' True swaps the serial labels for editable ID boxes; False reverses this and focuses key
    ''' entry. The labels keep their text either way.
    ''' </summary>
    Private Sub BTN_ONF_UID(ByVal UID As Boolean)
        With Me
			If UID Then
				.Lb_No0.Visible = False
				.Lb_No1.Visible = False
				.Lb_No2.Visible = False
				.Lb_NoV.Visible = False
				.Tb_UID0.Visible = True
				.Tb_UID1.Visible = True
				.Tb_UID2.Visible = True
				.Tb_UIDV.Visible = True
				.Tb_UID0.Select()
			Else
				.Lb_No0.Visible = True
				.Lb_No1.Visible = True
				.Lb_No2.Visible = True
				.Lb_NoV.Visible = True
				.Tb_UID0.Visible = False
				.Tb_UID1.Visible = False
				.Tb_UID2.Visible = False
				.Tb_UIDV.Visible = False
				.Tb_Ky0.Select()
			End If
		End With
    End Sub
    Private Sub Lb_No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_No0.Click, _
        Lb_NoV.Click, Lb_No2.Click, Lb_No1.Click
        ' In paused mode the serial cannot be replaced by a typed ID.
        If FullFLg = 定数.一時停止 Then
        Else
            BTN_ONF_UID(True)
        End If
    End Sub
    Private Sub Tb_UID0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tb_UID0.TextChanged
        If Tb_UID0.Text.Length > 3 Then Tb_UID1.Select()
    End Sub
    Private Sub Tb_UID1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tb_UID1.TextChanged
        If Tb_UID1.Text.Length > 3 Then Tb_UID2.Select()
    End Sub
    Private Sub Tb_UID2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tb_UID2.TextChanged
        If Tb_UID2.Text.Length > 3 Then Tb_UIDV.Select()
    End Sub
    Private Sub Tb_UIDv_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tb_UIDV.TextChanged
        ' After the 2-character last part, focus goes back to key entry, completing the 4+4+4+2
        ' user ID.
        If Tb_UIDV.Text.Length > 1 Then
            Tb_Ky0.Select()
        End If
    End Sub
#End Region

End Class
