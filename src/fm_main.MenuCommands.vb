' Main-form menu commands that open tool dialogs working over Excel and the CAD drawing, plus a
' few commands that act on Excel directly. The usual path checks that the active sheet is a data
' sheet and hides this form. It then creates a new dialog and hands it this form as M_form, the
' Excel application and, where the dialog uses CAD, the active document and the shared cadTool.
' Finally it shows the dialog on top, stores a command number in OperationNo and calls
' ExcelParts.XL_Line_INOUT. The shared cadDoc field is refreshed from cadapp.ActiveDocument
' whenever a CAD document is handed on, and OperationNo keeps the number of the command last
' started. Failures go through On Error GoTo L0 or Try/Catch to Msg_Box on Lb_Msg with code 1,
' while most rejected starts are reported with code 0.
Option Strict On
Imports System.Math
Imports zwDrawCAD
Imports System.Runtime.InteropServices

Partial Public Class fm_main
    Inherits CommonForm
    '外抜き出し変数

    '内抜き出し変数

    Private Sub CAD_sz_get_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CAD_sz_get.Click
        ' Any runtime error below, including a failed cadapp.ActiveDocument call when CAD cannot
        ' be reached, jumps to L0. Assignments made before the error are not undone.
        On Error GoTo L0

        ' While LineIPGetFlg equals 座標取得 or 測点取得, the data-sheet check is skipped. AndAlso then
        ' never indexes XLIdx, so this command also opens from a sheet that has no data-sheet entry.
        If 初期設定.LineIPGetFlg <> 初期設定.処理種別.座標取得 AndAlso 初期設定.LineIPGetFlg <> 初期設定.処理種別.測点取得 AndAlso 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            ' Code 0 marks a user notice here, while the L0 handlers in this file pass 1. The exit
            ' happens before the form is hidden, so this form stays usable.
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
               "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        ' TopMost is cleared before hiding so that the child, which is set TopMost afterwards, is
        ' the only window forced to the front.
        Me.TopMost = False
        Me.Visible = False
        ' A station pickup asked for by 路線計算 uses the 測点取得 subclass.
        cad_clip = If(初期設定.LineIPGetFlg = 初期設定.処理種別.測点取得, New 測点取得, New 座標取得)
        ' The child gets this form as M_form, which gives it a reference back to the hidden main
        ' form.
        cad_clip.M_form = Me
        cad_clip.Z1xlapp = xlapp
        ' cadDoc is a form-level field, so it is re-read on each click and the child receives
        ' whichever CAD document is active at that moment.
        cadDoc = cadapp.ActiveDocument
        cad_clip.Z1cddoc = cadDoc
        cad_clip.cad_get = Me.cadTool

        ' Visible is set before TopMost here and in every other handler that shows a dialog.
        cad_clip.Visible = True
        cad_clip.TopMost = True
        ' OperationNo records which command is running. The numbers are distinct per command: 11
        ' to 14 for Excel tools, 20 to 24 for CAD pickup and output, 30 to 40 for calculations, 50
        ' to 56 for parts and 70 for the help-menu dialog.
        OperationNo = 20
        ' Every handler in this file that opens a dialog ends with this call, except
        ' ComData_Click.
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error CAD_sz_get_Click", 1)
    End Sub


    ''' <summary>
    ''' Opens the 斜距離作図 dialog after the data-sheet check, with OperationNo 21.
    ''' </summary>
    Private Sub CAD_Slen_Draw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CAD_Slen_Draw.Click
        On Error GoTo L0

        ' Get_ActId gives the id of the active sheet, and that id indexes XLIdx. A ctrl(1) value
        ' of 1 is what marks the sheet as a data sheet; any other value stops the command.
        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
          "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Me.TopMost = False
        Me.Visible = False
        ' A fresh dialog is created on every click and stored in SLenDra, replacing the reference
        ' to any earlier instance.
        SLenDra = New 斜距離作図
        SLenDra.M_form = Me
        SLenDra.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        SLenDra.Z1cddoc = cadDoc
        SLenDra.cad_get = Me.cadTool

        SLenDra.Visible = True
        SLenDra.TopMost = True

        OperationNo = 21
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error CAD_Slen_Draw_Click", 1)
    End Sub


    ''' <summary>
    ''' Unlike its neighbours, this handler makes no data-sheet check, so the continuous-line dialog
    ''' opens from any active sheet.
    ''' </summary>
    Private Sub CAD_LC_Draw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CAD_LC_Draw.Click
        On Error GoTo L0

        Me.TopMost = False
        Me.Visible = False
        LCDraw = New 連続線
        LCDraw.M_form = Me
        ' This dialog takes xlapp and cddoc rather than the Z1xlapp and Z1cddoc properties used by
        ' the coordinate dialogs.
        LCDraw.xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        LCDraw.cddoc = cadDoc
        LCDraw.cad_get = Me.cadTool

        LCDraw.Visible = True
        LCDraw.TopMost = True

        OperationNo = 22
        ExcelParts.XL_Line_INOUT(xlapp)

        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error CAD_LC_Draw_Click", 1)
    End Sub


    ''' <summary>
    ''' Opens the 縦断出力 dialog after the data-sheet check, with OperationNo 23.
    ''' </summary>
    Private Sub CAD_JD_Out_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CAD_JD_Out.Click
        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
       "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Me.TopMost = False
        Me.Visible = False
        Jyu_Out = New 縦断出力
        Jyu_Out.M_form = Me
        Jyu_Out.xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        Jyu_Out.cddoc = cadDoc
        Jyu_Out.cad_get = Me.cadTool

        Jyu_Out.Visible = True
        Jyu_Out.TopMost = True
        OperationNo = 23
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub

L0:
        Msg_Box(Lb_Msg, "Error CAD_JD_Out_Click", 1)

    End Sub

    ''' <summary>
    ''' Opens the 断面出力 dialog after the data-sheet check, with OperationNo 24. It uses the same
    ''' xlapp, cddoc and cad_get hand-over as 縦断出力.
    ''' </summary>
    Private Sub CAD_DM_Out_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CAD_DM_Out.Click
        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
      "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Me.TopMost = False
        Me.Visible = False
        DM_Out = New 断面出力
        DM_Out.M_form = Me
        DM_Out.xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        DM_Out.cddoc = cadDoc
        DM_Out.cad_get = Me.cadTool

        DM_Out.Visible = True
        DM_Out.TopMost = True
        OperationNo = 24
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error CAD_DM_Out_Click", 1)

    End Sub




    '*******************************************
    '  ﾍﾛﾝﾌｫｰﾑ計算 
    '*******************************************
    ''' <summary>
    ''' No data-sheet check here, so this dialog opens from any active sheet.
    ''' </summary>
    Private Sub M_Calc_He_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Calc_He_New.Click
        On Error GoTo L0

        Me.TopMost = False
        Me.Visible = False
        ' The field has the same name as its type, and each click replaces it with a new instance.
        HeronNewPointForm = New HeronNewPointForm
        HeronNewPointForm.M_form = Me
        ' The Heron dialogs take Hxlapp and Hcddoc rather than the Z1 property names.
        HeronNewPointForm.Hxlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        HeronNewPointForm.Hcddoc = cadDoc
        HeronNewPointForm.cad_get = Me.cadTool

        HeronNewPointForm.Visible = True
        HeronNewPointForm.TopMost = True

        OperationNo = 38
        ExcelParts.XL_Line_INOUT(xlapp)


        Exit Sub
L0:

        Msg_Box(Lb_Msg, "Error M_Calc_He_New_Click", 1)

    End Sub
    ''' <summary>
    ''' Second Heron new-point dialog (HeronNewPointForm2), also opened without a data-sheet check,
    ''' with OperationNo 39.
    ''' </summary>
    Private Sub M_Calc_He_NewC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Calc_He_NewC.Click
        On Error GoTo L0

        Me.TopMost = False
        Me.Visible = False
        HNewCcalc = New HeronNewPointForm2
        HNewCcalc.M_form = Me
        HNewCcalc.Hxlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        HNewCcalc.Hcddoc = cadDoc
        HNewCcalc.cad_get = Me.cadTool

        HNewCcalc.Visible = True
        HNewCcalc.TopMost = True

        OperationNo = 39
        ExcelParts.XL_Line_INOUT(xlapp)

        Exit Sub
L0:

        Msg_Box(Lb_Msg, "Error M_Calc_He_NewC_Click", 1)

    End Sub

    ''' <summary>
    ''' Heron calculation on a data sheet, with OperationNo 30.
    ''' </summary>
    Private Sub M_Calc_He_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Calc_He.Click
        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
         "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        Me.TopMost = False
        Me.Visible = False
        HeronForm = New HeronForm
        HeronForm.M_form = Me
        ' HeronForm receives Excel and CAD through ExcelApplication and CadDocument, the only
        ' dialog here with those property names.
        HeronForm.ExcelApplication = xlapp
        cadDoc = cadapp.ActiveDocument
        HeronForm.CadDocument = cadDoc
        HeronForm.cad_get = Me.cadTool

        HeronForm.Visible = True
        HeronForm.TopMost = True

        OperationNo = 30
        ExcelParts.XL_Line_INOUT(xlapp)


        Exit Sub
L0:

        Msg_Box(Lb_Msg, "Error M_Calc_He_Click", 1)

    End Sub


    ''' <summary>
    ''' The 標高 commands (1, 2 and 3 points) and the 3Ver command share one pattern and differ only
    ''' in dialog type and OperationNo (31 to 34).
    ''' </summary>
    Private Sub M_Calc_1標高_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Calc_1標高.Click
        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
       "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Me.TopMost = False
        Me.Visible = False
        ' OnePointCoordinateForm is stored in Z1calc and receives the Z1-prefixed Excel and CAD
        ' properties.
        Z1calc = New OnePointCoordinateForm
        Z1calc.M_form = Me
        Z1calc.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        Z1calc.Z1cddoc = cadDoc
        Z1calc.cad_get = Me.cadTool

        Z1calc.Visible = True
        Z1calc.TopMost = True

        OperationNo = 31
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:

        Msg_Box(Lb_Msg, "Error M_Calc_1標高_Click", 1)
    End Sub

    Private Sub M_Calc_2標高_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Calc_2標高.Click
        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
       "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Me.TopMost = False
        Me.Visible = False
        ' The two-point dialog uses the Z1xlapp and Z1cddoc property names too.
        Z2calc = New TwoPointCoordinateForm
        Z2calc.M_form = Me
        Z2calc.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        Z2calc.Z1cddoc = cadDoc
        Z2calc.cad_get = Me.cadTool

        Z2calc.Visible = True
        Z2calc.TopMost = True
        OperationNo = 32
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error M_Calc_2標高_Click", 1)
    End Sub

    Private Sub M_Calc_3標高_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Calc_3標高.Click
        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
       "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Me.TopMost = False
        Me.Visible = False
        ' ThreePointCoordinateForm is stored in Z3calc, with OperationNo 33.
        Z3calc = New ThreePointCoordinateForm
        Z3calc.M_form = Me
        Z3calc.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        Z3calc.Z1cddoc = cadDoc
        Z3calc.cad_get = Me.cadTool

        Z3calc.Visible = True
        Z3calc.TopMost = True
        OperationNo = 33
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error M_Calc_3標高_Click", 1)
    End Sub

    Private Sub M_Calc_3Ver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Calc_3Ver.Click
        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
       "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Me.TopMost = False
        Me.Visible = False
        ' LongitudinalRelaxationForm is stored in Z3calcVer, with OperationNo 34.
        Z3calcVer = New LongitudinalRelaxationForm
        Z3calcVer.M_form = Me
        Z3calcVer.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        Z3calcVer.Z1cddoc = cadDoc
        Z3calcVer.cad_get = Me.cadTool

        Z3calcVer.Visible = True
        Z3calcVer.TopMost = True
        OperationNo = 34
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error M_Calc_3Ver_Click", 1)
    End Sub


    ''' <summary>
    ''' Single-point direction calculation on a data sheet, with OperationNo 35. Its error text
    ''' carries the suffix (Eldatec2).
    ''' </summary>
    Private Sub M_Calc_1座標_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Calc_1座標.Click
        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
       "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Me.TopMost = False
        Me.Visible = False
        OnePointDirectionForm = New SinglePointDirectionForm
        OnePointDirectionForm.M_form = Me
        OnePointDirectionForm.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        OnePointDirectionForm.Z1cddoc = cadDoc
        OnePointDirectionForm.cad_get = Me.cadTool

        OnePointDirectionForm.Visible = True
        OnePointDirectionForm.TopMost = True
        OperationNo = 35
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error M_Calc_1座標_Click(Eldatec2)", 1)
    End Sub


    ''' <summary>
    ''' The 断面から座標計算 dialog, opened after the data-sheet check, with OperationNo 36.
    ''' </summary>
    Private Sub M_Calc_D座標_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Calc_D座標.Click
        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
       "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Me.TopMost = False
        Me.Visible = False
        CrossSectionCalcForm = New 断面から座標計算
        CrossSectionCalcForm.M_form = Me
        CrossSectionCalcForm.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        CrossSectionCalcForm.Z1cddoc = cadDoc
        CrossSectionCalcForm.cad_get = Me.cadTool

        CrossSectionCalcForm.Visible = True
        CrossSectionCalcForm.TopMost = True
        OperationNo = 36
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error M_Calc_D座標_Click(Eldatec2)", 1)
    End Sub


    ''' <summary>
    ''' The 既知点から新点 dialog, opened after the data-sheet check, with OperationNo 37.
    ''' </summary>
    Private Sub M_Calc_新点_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Calc_新点.Click

        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
       "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Me.TopMost = False
        Me.Visible = False
        KnownPointForm = New 既知点から新点
        KnownPointForm.M_form = Me
        KnownPointForm.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        KnownPointForm.Z1cddoc = cadDoc
        KnownPointForm.cad_get = Me.cadTool

        KnownPointForm.Visible = True
        KnownPointForm.TopMost = True

        OperationNo = 37
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error M_Calc_新点_Click", 1)
    End Sub

    ''' <summary>
    ''' Instead of the ctrl(1) test, this command lets ExcelParts.CheckLineState judge the active
    ''' sheet. It first sets the timer label and the two timer delegates in 初期設定, because
    ''' CheckLineState receives those delegates.
    ''' </summary>
    Private Sub Bt_HMen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMenuButton.Click
        On Error GoTo L0
        初期設定.Public_Timer_Msg.Label = Msg_Label_Get()
        初期設定.DeleTimerON = AddressOf Idx_Make_Timer_ON
        初期設定.DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
        ' A result of -9 stops the command. The message and its code then come from 初期設定.JmpErrMsg
        ' rather than a fixed text, and the exit happens before this form is hidden.
        If ExcelParts.CheckLineState(初期設定.DeleTimerON, 初期設定.DeleTimerOFF, xlapp) = -9 Then
            Msg_Box(Lb_Msg, 初期設定.JmpErrMsg.ErrMsg, 初期設定.JmpErrMsg.ErrNo)
            Exit Sub
        End If

        Me.TopMost = False
        Me.Visible = False
        ' The dialog opened is 作業平面設定, with OperationNo 70.
        WorkPlaneForm = New 作業平面設定
        WorkPlaneForm.M_form = Me
        WorkPlaneForm.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        WorkPlaneForm.Z1cddoc = cadDoc
        WorkPlaneForm.cad_get = Me.cadTool

        WorkPlaneForm.Visible = True
        WorkPlaneForm.TopMost = True
        OperationNo = 70
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Bt_HMen_Click(Eldatec2)", 1)
    End Sub

    ''' <summary>
    ''' Opens the 通信 dialog on a data sheet. It is given only this form and Excel, gets no CAD
    ''' document or tool, and does not call XL_Line_INOUT.
    ''' </summary>
    Private Sub ComData_Click(ByVal sender As System.Object, _
       ByVal e As System.EventArgs) Handles ComData.Click
        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
       "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If

        Me.TopMost = False
        Me.Visible = False
        SndGet = New 通信
        SndGet.M_form = Me
        SndGet.xlapp = xlapp
        SndGet.Visible = True
        SndGet.TopMost = True

        OperationNo = 11
        Exit Sub
L0:
        ' The reported name is SndData_Click, not the name of this handler.
        Msg_Box(Lb_Msg, "Error SndData_Click(Eldatec2)", 1)
    End Sub

    ''' <summary>
    ''' The sheet manager opens from any sheet and receives Excel only, with OperationNo 13.
    ''' </summary>
    Private Sub xl_Sht_Ctl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xl_Ctrl_sheet.Click

        On Error GoTo L0

        Me.TopMost = False
        Me.Visible = False
        SheetManagerForm = New SheetManager
        SheetManagerForm.M_form = Me
        SheetManagerForm.xlapp = xlapp
        SheetManagerForm.Visible = True
        SheetManagerForm.TopMost = True
        OperationNo = 13
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error xl_Sht_Ctl_Click(Eldatec2)", 1)

    End Sub

    ''' <summary>
    ''' Station search opens from any sheet and receives Excel only, with OperationNo 14.
    ''' </summary>
    Private Sub xl_Stn_Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xl_Stn_Search.Click
        On Error GoTo L0

        Me.TopMost = False
        Me.Visible = False
        StnSearch = New 測点検索
        StnSearch.M_form = Me
        StnSearch.xlapp = xlapp
        StnSearch.Visible = True
        StnSearch.TopMost = True

        OperationNo = 14

        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub

L0:
        Msg_Box(Lb_Msg, "Error xl_Stn_Search_Click(Eldatec2)", 1)
    End Sub


    ''' <summary>
    ''' Coordinate conversion (座標変換) needs a data sheet and receives Excel only, with OperationNo
    ''' 12.
    ''' </summary>
    Private Sub xl_Z_conv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xl_Z_conv.Click

        On Error GoTo L0

        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
          "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Me.TopMost = False
        Me.Visible = False
        ZConv = New 座標変換
        ZConv.M_form = Me
        ZConv.xlapp = xlapp
        ZConv.Visible = True
        ZConv.TopMost = True
        OperationNo = 12

        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:

        Msg_Box(Lb_Msg, "Error xl_Z_conv_Click(Eldatec2)", 1)

    End Sub

    ''' <summary>
    ''' Two menu items share this handler and are told apart by the menu text, so renaming either
    ''' item changes which Operation is passed. The data-sheet check runs before the Try, so an
    ''' error there is not caught by it.
    ''' </summary>
    Private Sub xl_J_conv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xl_J_conv.Click, xl_J_conv_Range.Click
        Dim Count As Integer
        If 初期設定.XLIdx(ExcelParts.Get_ActId(xlapp)).ctrl(1) <> 1 Then
            Msg_Box(Lb_Msg, "ﾃﾞｰﾀｼｰﾄではありません！" & ControlChars.CrLf & _
          "ﾃﾞｰﾀｼｰﾄを開いてから作業してください。OK?", 0)
            Exit Sub
        End If
        Try
            Dim M_item As System.Windows.Forms.MenuItem
            M_item = CType(sender, System.Windows.Forms.MenuItem)
            Dim ope As 初期設定.Operation
            ' The full conversion reads with Operation.ALL and the selected-range item with
            ' Operation.ADD. Any other text leaves ope at its default value.
            Select Case M_item.Text
                Case "平面座標→縦断座標変換"
                    ope = 初期設定.Operation.ALL
                Case "選択範囲平面座標→縦断座標変換"
                    ope = 初期設定.Operation.ADD
                Case Else

            End Select
            ' Reads Point3D values from the active sheet. A Nothing result means no usable data,
            ' and the handler exits before anything is written.
            Dim xyz() As 初期設定.Point3D = DAO関係.XLS_Sht_Rng_Read(xlapp, ExcelParts.Get_ActId(xlapp), Count, ope) '初期設定.Point3D が取得される

            If xyz Is Nothing Then
                Msg_Box(Lb_Msg, "有効なﾃﾞｰﾀではありません。", 0)
                Exit Sub
            End If

            ' The horizontal points are converted into a new array, v_xyz, which is what gets
            ' written back.
            Dim v_xyz() As 初期設定.Point3D = ExcelOperations.ConvertHorizontalToVertical(xyz)
            ExlSht_Make(Nothing)
            ExcelParts.ExlKmK_Write(xlapp, -999)

            初期設定.ExlEvnt_ONF(False)
            ExcelOperations.xl_Range_Write(xlapp, v_xyz)
            初期設定.Public_Timer_Msg.Label = Msg_Label_Get()
            初期設定.DeleTimerON = AddressOf Idx_Make_Timer_ON
            初期設定.DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
            ' As in OnPartsSheetShowClick, the timer label and delegates are set just before
            ' XLS_idx_add, which receives them.
            DAO関係.XLS_idx_add(初期設定.DeleTimerON, 初期設定.DeleTimerOFF, xlapp)

            ' Wrt_Sft_Data runs while events are still off and before they are switched back on.
            Wrt_Sft_Data()
            初期設定.ExlEvnt_ONF(True)

        Catch ex As Exception
            初期設定.ExlEvnt_ONF(True)
            Msg_Box(Lb_Msg, ex.Message & " xl_J_conv_Click", 1)
        End Try
    End Sub


    ''' <summary>
    ''' Route calculation needs no data sheet. ExcelPartsB.DMY_Write runs first, and an exception
    ''' from any step outside the inner Try goes to the outer Catch.
    ''' </summary>
    Private Sub M_Calc_路線計算_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles M_Calc_路線計算.Click
        Try
            ExcelPartsB.DMY_Write(xlapp, Me)
            Me.TopMost = False
            Me.Visible = False
            RouteCalc = New 路線計算
            RouteCalc.M_form = Me
            RouteCalc.Z1xlapp = xlapp
            ' CAD is optional for route calculation. If ActiveDocument fails, the dialog still
            ' opens without a CAD document, shows the warning and sets FromEldatecMsg.
            Try
                cadDoc = cadapp.ActiveDocument
                RouteCalc.Z1cddoc = cadDoc
                RouteCalc.cad_get = Me.cadTool
                RouteCalc.Lb_Msg.Visible = False
            Catch ex As Exception
                ' On this path Z1cddoc and cad_get are left unassigned and the dialog keeps its
                ' own message label visible.
                RouteCalc.Line_Lb_Msg("CADが起動していないので、CADからのIP点選択、CADへの作図は行えません。OK?", 初期設定.MessageControl.通常ｴﾗｰ)
                RouteCalc.FromEldatecMsg = True
            End Try

            RouteCalc.Visible = True
            RouteCalc.TopMost = True
            OperationNo = 40
            ' Bt_SKGet is hidden when route calculation is started from this menu.
            RouteCalc.Bt_SKGet.Visible = False
            ExcelParts.XL_Line_INOUT(xlapp)
            Exit Sub

        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " M_Calc_路線計算_Click", 1)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the ｶﾞﾌﾞ部品表 sheet and builds it on first use. A positive result from XL_Sheet_Exist is
    ''' used as the sheet id to activate.
    ''' </summary>
    Private Sub OnPartsSheetShowClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartsShowSheetItem.Click
        On Error GoTo L0
        Dim work_sheet As Excel.Worksheet
        Dim myRange As Excel.Range
        Dim cnt As Integer = ExcelParts.XL_Sheet_Exist(xlapp, "ｶﾞﾌﾞ部品表")
        If cnt > 0 Then
            '既存シートがある場合

            ActivateSheetById(cnt, Nothing)
            ' This exit bypasses L1, but on this path neither COM reference has been assigned.
            Exit Sub
        Else
            ' IntStep is -100 while the sheet is built and 100 once it is finished, and screen
            ' updating is off for the same span.
            IntStep = -100
            xlapp.ScreenUpdating = False
            Dim ｼｰﾄcnt As Integer
            Dim change_sheets As Excel.Sheets
            Dim work_sheets As Excel.Sheets
            work_sheets = xlapp.Sheets
            ' The Sheets collection is released as soon as Add returns, and a new collection
            ' object is fetched for the move.
            work_sheet = CType(work_sheets.Add, Excel.Worksheet)
            Marshal.ReleaseComObject(work_sheets)
            work_sheet.Name = "ｶﾞﾌﾞ部品表"
            change_sheets = xlapp.Sheets

            'シート移動処理
            work_sheet.Move(After:=xlapp.Worksheets(change_sheets.Count))
            ｼｰﾄcnt = work_sheet.Index
            Marshal.ReleaseComObject(change_sheets)

            ' 項目列の左寄せ
            ExcelParts.XL_H_Align(xlapp, ｼｰﾄcnt, "a,b", Excel.XlHAlign.xlHAlignLeft)
            ExcelParts.XL_H_Align(xlapp, ｼｰﾄcnt, "c,d", Excel.XlHAlign.xlHAlignCenter)
            ExcelParts.XL_H_Align(xlapp, ｼｰﾄcnt, "e", Excel.XlHAlign.xlHAlignLeft)


            ' タイトル行の中央寄せ
            myRange = work_sheet.Range("1:1")
            myRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

            ' タイトルの設定
            Dim Rtn_Ary() As String = {"項目", "規格", "単位", "数量", "備考"}

            ' The five titles are written into row 1, the row centred just above.
            ExcelParts.WriteKomokuRow(xlapp, Rtn_Ary, 1)

            ' 列の書式設定を文字列に変えている。
            ExcelParts.XL_C_Format(xlapp, work_sheet.Index, "a,b,c", "@", 初期設定.XlsSettings.桁数)

            初期設定.Public_Timer_Msg.Label = Msg_Label_Get()
            初期設定.DeleTimerON = AddressOf Idx_Make_Timer_ON
            初期設定.DeleTimerOFF = AddressOf Idx_Make_Timer_OFF
            ' Registers the new sheet through XLS_idx_add, with the timer label and delegates set
            ' just before it.
            DAO関係.XLS_idx_add(初期設定.DeleTimerON, 初期設定.DeleTimerOFF, xlapp)

            xlapp.ScreenUpdating = True
            IntStep = 100
        End If

        ' The success path skips the error report and goes straight to the COM release at L1.
        GoTo L1
L0:
        ' The error path switches Excel events back on through ExlEvnt_ONF_Ope before reporting.
        ExlEvnt_ONF_Ope(True)
        Msg_Box(Lb_Msg, "Error Parts_ｼｰﾄ作成_Click", 1)
L1:
        ' Both COM references are released on the creation path. L0 also falls through to here,
        ' where either may not have been assigned yet.
        If Not myRange Is Nothing Then Marshal.ReleaseComObject(myRange)
        If Not work_sheet Is Nothing Then Marshal.ReleaseComObject(work_sheet)
    End Sub

    ''' <summary>
    ''' The parts commands open without a data-sheet check and differ only in dialog and
    ''' OperationNo: 50 for placement, 51 for deletion and 52 for pickup.
    ''' </summary>
    Private Sub Parts_配置_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Parts_配置.Click
        On Error GoTo L0

        Me.TopMost = False
        Me.Visible = False
        PartsSt = New 部品配置
        PartsSt.M_form = Me
        PartsSt.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        PartsSt.Z1cddoc = cadDoc
        PartsSt.cad_get = Me.cadTool

        PartsSt.Visible = True
        PartsSt.TopMost = True
        OperationNo = 50
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Parts_配置_Click", 1)
    End Sub

    Private Sub Parts_削除_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Parts_削除.Click
        On Error GoTo L0

        Me.TopMost = False
        Me.Visible = False
        ' The 部品削除 dialog gets the same Excel, CAD and tool hand-over as placement.
        PartsDl = New 部品削除
        PartsDl.M_form = Me
        PartsDl.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        PartsDl.Z1cddoc = cadDoc
        PartsDl.cad_get = Me.cadTool

        PartsDl.Visible = True
        PartsDl.TopMost = True
        OperationNo = 51
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Parts_削除_Click", 1)
    End Sub

    Private Sub Parts_拾い込み_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Parts_拾い込み.Click
        On Error GoTo L0

        Me.TopMost = False
        Me.Visible = False
        ' The 部品拾い dialog is stored in PartsGt, with OperationNo 52.
        PartsGt = New 部品拾い
        PartsGt.M_form = Me
        PartsGt.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        PartsGt.Z1cddoc = cadDoc
        PartsGt.cad_get = Me.cadTool

        PartsGt.Visible = True
        PartsGt.TopMost = True
        OperationNo = 52
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Parts_拾い込み_Click", 1)
    End Sub

    ''' <summary>
    ''' The counter works on the drawing only, so it is given no Excel.
    ''' </summary>
    Private Sub PartsValueCountItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartsValueCountItem.Click
        On Error GoTo L0

        Me.TopMost = False
        Me.Visible = False
        ' NumberCountForm gets only M_form, Z1cddoc and cad_get, with OperationNo 53.
        NoAdd = New NumberCountForm
        NoAdd.M_form = Me
        cadDoc = cadapp.ActiveDocument
        NoAdd.Z1cddoc = cadDoc
        NoAdd.cad_get = Me.cadTool

        NoAdd.Visible = True
        NoAdd.TopMost = True
        OperationNo = 53
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error PartsValueCountItem_Click", 1)
    End Sub

    ''' <summary>
    ''' No data-sheet check here: the text pickup form refuses data sheets itself.
    ''' </summary>
    Private Sub Parts_TextGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Parts_TextGet.Click
        On Error GoTo L0

        Me.TopMost = False
        Me.Visible = False
        ' TextPickupForm opens with OperationNo 54.
        TextGt = New TextPickupForm
        TextGt.M_form = Me
        TextGt.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        TextGt.Z1cddoc = cadDoc
        TextGt.cad_get = Me.cadTool

        TextGt.Visible = True
        TextGt.TopMost = True
        OperationNo = 54
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Parts_TextGet_Click", 1)
    End Sub

    ''' <summary>
    ''' Text output opens from any sheet, receives Excel and CAD, and runs with OperationNo 55.
    ''' </summary>
    Private Sub Parts_TextOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Parts_TextOut.Click
        On Error GoTo L0

        Me.TopMost = False
        Me.Visible = False
        TextOt = New TextOutputForm
        TextOt.M_form = Me
        TextOt.Z1xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        TextOt.Z1cddoc = cadDoc
        TextOt.cad_get = Me.cadTool

        TextOt.Visible = True
        TextOt.TopMost = True
        OperationNo = 55
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Parts_TextOut_Click", 1)
    End Sub

    ''' <summary>
    ''' The table is the selected range of the active sheet. The form is never shown: this form
    ''' stays up with its menus disabled and carries the prompt on Lb_Msg until the click in CAD
    ''' draws the table and fm_main_Activated (case 56) cleans up.
    ''' </summary>
    Private Sub Parts_部品作表_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Parts_部品作表.Click
        On Error GoTo L0

        ' The selected range is turned into a table and then into cell data. The result is kept in
        ' this form's XL_Cell_Data field and also handed to the 部品作表 object below.
        XL_Cell_Data = ExcelPartsB.Get_XL_Cell_Data(xlapp, ExcelPartsB.Get_XL_Table(ExcelPartsB.Get_Selected_Range(xlapp, False)))
        ' XL_Merge_Chk reports its own error, including a selection that could not be read.
        If ExcelPartsB.XL_Merge_Chk(XL_Cell_Data) <> 9 Then Exit Sub

        PartsTMk = New 部品作表
        PartsTMk.M_form = Me
        PartsTMk.xlapp = xlapp
        cadDoc = cadapp.ActiveDocument
        PartsTMk.cddoc = cadDoc
        PartsTMk.cad_get = Me.cadTool
        PartsTMk.XL_Cell_Data = XL_Cell_Data
        ' Setting Draw connects the tool, so the next click in CAD places the table.
        PartsTMk.Draw = 9

        ' OperationNo 56 is set before the menus are switched with -9 and the prompt is shown, so
        ' the command number is in place when the CAD click arrives.
        OperationNo = 56
        Parts_作表_Menu_Ctrl(-9)
        Msg_Box(Lb_Msg, "作表位置をｸﾘｯｸしてください。", 0)
        ExcelParts.XL_Line_INOUT(xlapp)
        Exit Sub
L0:
        Msg_Box(Lb_Msg, "Error Parts_部品作表_Click", 1)
    End Sub


End Class
