' Lets the user pick text, multiline-text or dimension primitives in a connected zwDrawCAD
' drawing, reads a number from each pick, and adds it to or subtracts it from a running total
' depending on which radio button is checked. Activated connects the cad_get tool, and its CAD
' events are marshalled onto the form's thread with Invoke before StatusChange handles them. Each
' accepted pick is appended to Add_Red with its database position, value and add/subtract flag.
' That list lets CAD_DB_Chk reject a repeated pick and lets Bt_Cancel undo the latest one, while
' the end button and form closing disconnect the tool and reshow the main form.
Option Strict Off
Option Explicit On
Imports zwDrawCAD
Public Class NumberCountForm

    Public Sub New()
        MyBase.New()

        'Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Main form that the end button makes visible and activates again.
    ''' </summary>
    Friend M_form As fm_main
    ''' <summary>
    ''' Must be set before the form is activated, because Activated and the Connect handler use it
    ''' without a null check.
    ''' </summary>
    Friend Z1cddoc As zwDrawCAD.Document
    ''' <summary>
    ''' Its StatusChange, Connect and DisConnect events drive the form; Bt_終了 disconnects it and
    ''' sets it to Nothing.
    ''' </summary>
    Friend WithEvents cad_get As zwDrawCAD.Tool
    ''' <summary>
    ''' Gates the StatusChange and DisConnect handlers so that events arriving after the end button
    ''' has run are ignored.
    ''' </summary>
    Friend CadConnected As Boolean = False
    ''' <summary>
    ''' When it is 9, Activated ends the form instead of connecting.
    ''' </summary>
    Friend PartsEndFlg As Integer = -9
    Private XL_Parts() As 初期設定.spacsv
    Private XLParts As 初期設定.XLPartsForm

    ''' <summary>
    ''' Database position of the last selected primitive, or of the innermost one for a group; it is
    ''' the key for duplicate detection.
    ''' </summary>
    Private CAD_DB As Integer
    Private CAD_Char As 初期設定.CADChar
    ''' <summary>
    ''' Passed to ChangeMode on connect and handed back to the tool in the DisConnect handler.
    ''' </summary>
    Private Tool_Mode As ZwToolMode
    ''' <summary>
    ''' View from the latest status event, reused whenever the tool is re-armed with Change_Mode.
    ''' </summary>
    Private TMP_vw As zwDrawCAD.View
    Private ChgNewFlg As Integer
    ''' <summary>
    ''' Signed running total; Bt_Clear sets it to 0, and the Cancel button reverses the last entry's
    ''' effect on it.
    ''' </summary>
    Dim AllNo As Double '合計
    ''' <summary>
    ''' Nothing until the first accepted pick, then one entry per pick in pick order.
    ''' </summary>
    Friend Add_Red() As 初期設定.AddRedDtl

    Private Sub 数値ｶｳﾝﾄ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        With Me
            .Bt_終了.Focus()
            .Bt_終了.BringToFront()
            .Lb_Msg.Visible = False
        End With
        Fm_Color_Ctl(Me)
        Form_Clear()
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error 数値ｶｳﾝﾄ_Load(数値ｶｳﾝﾄ)", 1)
    End Sub
    Private Sub Form_Clear()
        Me.Lb_Fm_数値.Text = ""
        Me.Lb_Fm_合計.Text = ""
        Me.CountLabel.Text = ""

        Me.Lb_Fm_数値.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
    End Sub
    ''' <summary>
    ''' If disconnecting fails, the error message is shown and control still reaches L1, so the main
    ''' form comes back either way.
    ''' </summary>
    Private Sub Bt_終了_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_終了.Click
        On Error GoTo L0
        With Me
            .CadConnected = False
            .cad_get.DisConnect()
            .cad_get = Nothing
        End With
        GoTo L1
L0:
        Msg_Box(Lb_Msg, "Error Bt_終了_Click(数値ｶｳﾝﾄ)", 1)
L1:
        Me.M_form.Visible = True
        Me.M_form.Activate()
    End Sub

    Private Sub 数値ｶｳﾝﾄ_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        On Error GoTo L0
        ' An xlHld value of -100 suppresses all activation handling.
        If runapp.xlHld = -100 Then Exit Sub
        If runapp.cdapp = -9 Or runapp.cddoc = -9 Or runapp.xldoc = -9 Or runapp.xlapp = -9 Or Me.PartsEndFlg = 9 Then
            Call Bt_終了_Click(Nothing, Nothing)
            Exit Sub
        End If
        With Me
            If .TopMost = False Then .TopMost = True
            ' Connects only when not already connected and puts the tool into polyline mode on the
            ' document's first view.
            If .CadConnected = False Then
                .CadConnected = .cad_get.Connect
                Call ChangeMode(ZwToolMode.ZwToolMode_Pline, Z1cddoc.Views.Item(0), Me.cad_get, Tool_Mode)
            End If
        End With
        Dim TaskWinndow1 As Long
        Dim R1 As Long
        Dim ClassName As String
        ClassName = vbNullString
        ' Looks up a window by the fixed caption and brings it to the foreground.
        TaskWinndow1 = API関係.FindWindow(ClassName, CStr("数値ｶｳﾝﾄ"))
        R1 = API関係.SetForegroundWindow(TaskWinndow1)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error 数値ｶｳﾝﾄ_Activated", 1)
    End Sub

    Private Sub cad_get_Connect(ByVal vw As zwDrawCAD.View) Handles cad_get.Connect
        Call CAD_getdat(Z1cddoc, Z1cddoc.Application)
        If Z1cddoc.Application.GroupMode = True Then
            Call Msg_Box(Lb_Msg, "一時的にｸﾞﾙｰﾌﾟ編集ﾓｰﾄﾞを解除します。" & vbCrLf & "OK?", 0)
            Z1cddoc.Application.SetGroupMode(False)
        End If
    End Sub
    ''' <summary>
    ''' set_propa runs even when the form is no longer connected; the delegate call and the mode
    ''' restore run only while it is connected.
    ''' </summary>
    Private Sub cad_get_DisConnect(ByVal vw As zwDrawCAD.View) Handles cad_get.DisConnect
        On Error GoTo L0
        Call set_propa(Z1cddoc.Application)
        If CadConnected = False Then Exit Sub
        Dim ff As String = Me.Text
        Me.Invoke(New Dele_DisConnect(AddressOf DisConnect), New Object() {vw, ff})
        Me.cad_get.ChangeMode(Tool_Mode, vw)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error cad_get_DisConnect(数値ｶｳﾝﾄ)", 1)
    End Sub
    Private Sub StatusChange(ByVal vw As zwDrawCAD.View, ByVal lStatus As Integer)
        On Error GoTo L1
        ' While a message is showing, the pick is ignored and the tool is only re-armed.
        If Lb_Msg.Visible = True Then
            Call Change_Mode(Me.cad_get, TMP_vw, Z1cddoc)
            Exit Sub
        End If
        Dim sHS As String : sHS = ""
        Dim No As Double
        Dim msg As String

        TMP_vw = vw
        ' Only status 1 is processed; every other status leaves the tool as it is.
        If lStatus = 1 Then
            Dim pri As zwDrawCAD.Primitive
            pri = GetSelectPrimitive(vw)
            If pri Is Nothing Then
                Call Change_Mode(Me.cad_get, TMP_vw, Z1cddoc)
                Exit Sub
            End If
            ' The duplicate check runs before the type filter, so re-picking any already counted
            ' position shows the message.
            If CAD_DB_Chk() = -9 Then
                Call Change_Mode(Me.cad_get, TMP_vw, Z1cddoc)
                Msg_Box(Lb_Msg, "カウント済みです。" & vbCrLf & "OK?", 3)
                Exit Sub
            End If
            Select Case pri.ClassType
                Case zwDrawCAD.ZwClassType.ZwClassType_Text, ZwClassType.ZwClassType_MText, ZwClassType.ZwClassType_Dimension
                    If pri.ClassType = zwDrawCAD.ZwClassType.ZwClassType_Dimension Then
                        msg = Dim_Data_Get(pri)
                    Else
                        msg = pri.text
                    End If
                    ' If no number can be parsed, nothing is recorded and the tool is simply
                    ' re-armed.
                    If Call_NoMake(msg, "=, ,　,:", No, sHS) = True Then
                        If Add_Red Is Nothing Then
                            ReDim Add_Red(0)
                            Add_Red(0).CAD_DB = CAD_DB
                            Add_Red(0).No = No
                            Add_Red(0).AddFLg = RB_Add.Checked
                        Else
                            ReDim Preserve Add_Red(UBound(Add_Red) + 1)
                            Add_Red(UBound(Add_Red)).CAD_DB = CAD_DB
                            Add_Red(UBound(Add_Red)).No = No
                            Add_Red(UBound(Add_Red)).AddFLg = RB_Add.Checked
                        End If
                        ' Example: with a total of 10 and subtract checked, a parsed 2.5 leaves
                        ' 7.5; with add checked it would give 12.5.
                        If Add_Red(UBound(Add_Red)).AddFLg = True Then
                            AllNo = AllNo + No
                        Else
                            AllNo = AllNo - No
                        End If
                        Me.Lb_Fm_数値.Text = Format(No, "")
                        AllNo = RoundToDecimalPlaces(AllNo, 4)
                        ' The total is shown with the digit count from XlsSettings.桁数, while the
                        ' single value uses Format with an empty pattern.
                        Me.Lb_Fm_合計.Text = Format(AllNo, MakeFormatPattern(XlsSettings.桁数))

                        Call No_Color_Ctl(9)

                    End If
            End Select
            ' Reached for unsupported primitive types too, so the tool is always re-armed after a
            ' status-1 event.
            Call Change_Mode(Me.cad_get, TMP_vw, Z1cddoc)
        End If
        Exit Sub
L1:
        Msg_Box(Lb_Msg, "Error cad_get_StatusChange(数値ｶｳﾝﾄ)", 1)

    End Sub
    ''' <summary>
    ''' The tool raises this event; Invoke runs StatusChange synchronously on the form's thread so
    ''' it can touch the controls.
    ''' </summary>
    Private Sub cad_get_StatusChange(ByVal vw As zwDrawCAD.View, ByVal lStatus As Integer) Handles cad_get.StatusChange
        If Me.CadConnected = False Then Exit Sub
        Me.Invoke(New Dele_StatusChange(AddressOf StatusChange), New Object() {vw, lStatus})
    End Sub
    ''' <summary>
    ''' Only the head of the selection is used, and a position of 0 means nothing is selected, so
    ''' Nothing is returned.
    ''' </summary>
    Private Function GetSelectPrimitive(ByRef vw As zwDrawCAD.View) As zwDrawCAD.Primitive
        Dim db As zwDrawCAD.CADDB = vw.Document.DataBase
        Dim pos As Long
        Dim pri As zwDrawCAD.Primitive = Nothing
        pos = db.GetSelectHeadPosition
        If pos = 0 Then Exit Function
        CAD_DB = pos
        pri = db.GetAt(pos)
        If pri.ClassType = zwDrawCAD.ZwClassType.ZwClassType_Group Then
            pri = GetSelectGroupPrimitive(pri)
        End If
        GetSelectPrimitive = pri
    End Function
    ''' <summary>
    ''' Recurses into nested groups and overwrites CAD_DB at each level, so the deepest selected
    ''' position becomes the duplicate key.
    ''' </summary>
    Private Function GetSelectGroupPrimitive(ByRef grp As zwDrawCAD.GroupData) As zwDrawCAD.Primitive
        Dim pos As Long
        Dim pri As zwDrawCAD.Primitive = Nothing
        pos = grp.GetSelectHeadPosition
        If pos = 0 Then Exit Function
        CAD_DB = pos
        pri = grp.GetAt(pos)
        If pri.ClassType = zwDrawCAD.ZwClassType.ZwClassType_Group Then
            pri = GetSelectGroupPrimitive(pri)
        End If
        GetSelectGroupPrimitive = pri
    End Function

    Protected Overrides Sub WndProc(ByRef m As Message)
        Dim TaskWinndow1 As Long
        Dim Caption As String
        Select Case m.Msg
            ' On this message, TopMost is dropped before the window is passed to CloseWindow;
            ' Activated turns TopMost back on the next time the form is activated.
            Case &HA3 'WM_NCLBUTTONDBLCLK
                MyBase.WndProc(m)
                Caption = Me.Text
                TaskWinndow1 = API関係.FindWindow(vbNullString, Caption)
                Me.TopMost = False
                API関係.CloseWindow(TaskWinndow1)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' Closing the form takes the same path as the end button.
    ''' </summary>
    Private Sub Ctl_Box_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Call Bt_終了_Click(Nothing, Nothing)
    End Sub

    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown
        On Error GoTo L0
        Exit Sub
L0:
    End Sub

    Private Sub Rb_add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Add.Click
        ' With Option Strict Off, Checked is compared with 0 as False. Switching mode clears the
        ' last value and its colour but leaves the total and list unchanged.
        If RB_Add.Checked = 0 Then
            RB_Add.Checked = True
            RB_Red.Checked = False
            Me.Lb_Fm_数値.Text = ""
            Call No_Color_Ctl(-9)
        End If
    End Sub

    Private Sub Rb_red_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Red.Click
        If RB_Red.Checked = 0 Then
            RB_Add.Checked = False
            RB_Red.Checked = True
            Me.Lb_Fm_数値.Text = ""
            Call No_Color_Ctl(-9)
        End If
    End Sub

    Friend Sub Lb_Msg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        Lb_Msg.Visible = False
    End Sub

    ''' <summary>
    ''' A flag of 9 colours the value label and refreshes the count. A flag of 3 does the same only
    ''' if entries exist, and any other flag resets the background.
    ''' </summary>
    Friend Sub No_Color_Ctl(ByVal opeFlg As Integer)
        Dim Flg As Integer
        On Error GoTo L1
        If opeFlg = 9 Then
            Flg = 9
        ElseIf opeFlg = 3 Then
            If Add_Red Is Nothing Then
            Else
                Flg = 9
            End If
        Else
            Flg = -9
        End If
        If Flg = 9 Then
            If RB_Add.Checked = True Then
                ' Light cyan marks an added value; the pink in the other branch marks a subtracted
                ' one.
                Me.Lb_Fm_数値.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
            Else
                Me.Lb_Fm_数値.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(215, Byte), Integer))
            End If
            Me.CountLabel.Text = Format(Add_Red.Length(), "")
            Exit Sub
        Else
            Me.Lb_Fm_数値.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
        End If
        Exit Sub
L1:
        Msg_Box(Lb_Msg, "Error No_Color_Ctl(数値ｶｳﾝﾄ)", 1)

    End Sub
    ''' <summary>
    ''' Returns 9 for an unseen CAD_DB and -9 for a duplicate, scanning the list linearly.
    ''' </summary>
    Private Function CAD_DB_Chk() As Integer
        Dim i As Integer
        Dim ccc As Integer : ccc = 9
        If Add_Red Is Nothing Then Return ccc
        For i = 0 To Add_Red.Length - 1
            If CAD_DB = Add_Red(i).CAD_DB Then
                ccc = -9
                Exit For
            End If
        Next
        Return ccc

    End Function
    ''' <summary>
    ''' Drops every entry and the total; radio button state is kept.
    ''' </summary>
    Private Sub Bt_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Clear.Click
        Add_Red = Nothing
        AllNo = 0
        Call Form_Clear()
    End Sub

    Private Sub Bt_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Cancel.Click
        On Error GoTo L0
        If Add_Red Is Nothing Then Exit Sub
        If Add_Red.Length = 0 Then Exit Sub
        Dim x As Integer
        x = Add_Red.Length - 1
        ' Applies the opposite sign to undo the last pick. Example: entries +5 and -2 give a total
        ' of 3, and cancelling the -2 restores 5.
        If Add_Red(x).AddFLg = True Then
            AllNo = AllNo - Add_Red(x).No
        Else
            AllNo = AllNo + Add_Red(x).No
        End If
        ' When only one entry remains, x - 1 is -1 and the array becomes empty, which the length
        ' check below treats as cleared.
        ReDim Preserve Add_Red(x - 1)
        If Add_Red.Length = 0 Then
            Me.Lb_Fm_合計.Text = ""
            Me.CountLabel.Text = ""
        Else
            AllNo = RoundToDecimalPlaces(AllNo, 4)
            Me.Lb_Fm_合計.Text = Format(AllNo, MakeFormatPattern(XlsSettings.桁数))
            Me.CountLabel.Text = Format(Add_Red.Length(), "")
        End If
        Me.Lb_Fm_数値.Text = ""
        Call No_Color_Ctl(-9)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Bt_Cancel_Click(数値ｶｳﾝﾄ)", 1)
    End Sub

End Class
