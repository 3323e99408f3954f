' Shows point names and formatted x, y, z values in WinForms controls, and fills a combo box with
' point names. It also turns a picked CAD point into a coordinate: the point is rotated and scaled
' from the frame of one reference point pair into the frame of a second pair, and an offset is
' applied. It can write a text and a mark at a point in a CAD document. Errors are reported in a
' message box and the routine then returns.
Option Explicit On
Module 断面から座標計算部品
    ''' <summary>
    ''' Puts the name in the text box and each coordinate through the Format pattern Keta. The _CB
    ''' and _LB variants below differ only in the control that receives the name.
    ''' </summary>
    Public Sub Dsp_DZFm_Data(ByVal Dspxyz As Point3D, ByVal TBox As System.Windows.Forms.TextBox, ByVal Lbx As System.Windows.Forms.Label, ByVal Lby As System.Windows.Forms.Label, ByVal Lbz As System.Windows.Forms.Label, ByVal Keta As String)
        On Error GoTo Err_
        With Dspxyz
            TBox.Text = .sten
            Lbx.Text = Format(.x, Keta)
            Lby.Text = Format(.y, Keta)
            Lbz.Text = Format(.z, Keta)
        End With
        Exit Sub
Err_:
        MsgBox("Error Dsp_ZFm_Data(断面から座標計算部品)")

    End Sub
    Public Sub Dsp_DZFm_Data_CB(ByVal Dspxyz As Point3D, ByVal Lbs As System.Windows.Forms.ComboBox, ByVal Lbx As System.Windows.Forms.Label, ByVal Lby As System.Windows.Forms.Label, ByVal Lbz As System.Windows.Forms.Label, ByVal Keta As String)
        Try
            With Dspxyz
                Lbs.Text = .sten
                Lbx.Text = Format(.x, Keta)
                Lby.Text = Format(.y, Keta)
                Lbz.Text = Format(.z, Keta)
            End With
        Catch ex As Exception
            MsgBox(ex.Message & " Dsp_ZFm_Data_LB(断面から座標計算部品)")
        End Try
    End Sub

    Public Sub Dsp_DZFm_Data_LB(ByVal Dspxyz As Point3D, ByVal Lbs As System.Windows.Forms.Label, ByVal Lbx As System.Windows.Forms.Label, ByVal Lby As System.Windows.Forms.Label, ByVal Lbz As System.Windows.Forms.Label, ByVal Keta As String)
        On Error GoTo Err_
        With Dspxyz
            Lbs.Text = .sten
            Lbx.Text = Format(.x, Keta)
            Lby.Text = Format(.y, Keta)
            Lbz.Text = Format(.z, Keta)
        End With
        Exit Sub
Err_:
        MsgBox("Error Dsp_ZFm_Data_LB(断面から座標計算部品)")
    End Sub

    Public Sub Dsp_DZTo_Data(ByVal chgdata As spacsv, ByVal To_x As System.Windows.Forms.Label, ByVal To_y As System.Windows.Forms.Label, ByVal To_z As System.Windows.Forms.Label)

        Dim Keta As String

        ' The format pattern is built from the digit setting, so these labels follow that setting
        ' rather than a pattern passed in by the caller.
        Keta = 関数.MakeFormatPattern(XlsSettings.桁数)

        To_x.Text = Format(chgdata.x, Keta)
        To_y.Text = Format(chgdata.y, Keta)
        To_z.Text = Format(chgdata.z, Keta)

    End Sub

    Public Sub CBox_ENT(ByVal Get_Data() As Point3D, ByVal CBox As System.Windows.Forms.ComboBox)

        Dim i As Integer

        CBox.Items.Clear()

        ' The count is read from element 0's ctrl3. The array must hold at least that many points,
        ' and a count of zero leaves the list empty.
        For i = 0 To Get_Data(0).ctrl3 - 1
            CBox.Items.Add(Get_Data(i).sten)
        Next i

    End Sub
    Public Function ComputeExcelCoordinates(ByVal cdget As zwDrawCAD.DPoint, ByVal OFSet As Double, ByVal H_GP()() As Point3D) As spacsv
        Dim p0 As Point3D
        Dim rslt As Point3D
        Dim bng As Double
        Dim atr As Double
        Dim cpd As Point3D
        Dim DPDAta() As Point3D
        Dim ret_P1b As Point3D

        Dim XLR As Double

        On Error GoTo Err_

        ' XLR is the cal_lng of the second pair's points divided by that of the first pair's
        ' points. It scales the rotated result into the second frame.
        XLR = cal_lng(H_GP(0)(1), H_GP(1)(1), True) / _
                          cal_lng(H_GP(0)(0), H_GP(1)(0), False)

        p0 = New Point3D
        ret_P1b = New Point3D

        bng = cal_ang(H_GP(0)(0), H_GP(1)(0))

        p0.x = cdget.x
        p0.y = cdget.y

        rslt = Cal_Zzrte(H_GP(0)(0), p0, bng)

        ' The rotated y becomes z, and the y slot takes the offset.
        ret_P1b.x = rslt.x * XLR
        ret_P1b.z = rslt.y * XLR
        ret_P1b.y = OFSet

        ReDim DPDAta(0 To 1)
        ' DPDAta(0) is cleared so it can serve as the pivot for the Y rotation below.
        XYZ_Clear(DPDAta, 0)

        'get stationing rotation
        atr = cal_ang(H_GP(0)(1), H_GP(1)(1))

        ' When bng lies in (π/2, 3π/2], atr is turned by π. For example, bng = π and atr = 0.5
        ' give atr = 0.5 − π.
        If bng > Math.PI / 2 And _
          bng <= (3 / 2) * Math.PI Then
            atr = (atr - Math.PI)
        End If

        'offset
        cpd = cal_Yrote(DPDAta(0), ret_P1b, -bng)

        'stationing rotation
        cpd = cal_Zrote(H_GP(0)(1), cpd, atr)

        ComputeExcelCoordinates.x = cpd.x
        ComputeExcelCoordinates.y = cpd.y
        ComputeExcelCoordinates.z = cpd.z

        ' On error, the result keeps only the fields already set.
        Exit Function
Err_:
        MsgBox("Error CDGt_DZ_XLDat(断面から座標計算部品)")
        Exit Function
    End Function
    Public Sub WriteCadStationMarks(ByVal caddoc As zwDrawCAD.Document, ByVal H_GP() As Point3D, ByVal Sten As String)
        Dim grp_Nm As Double
        On Error GoTo Err_

        'CADに接続
        CAD_getdat(caddoc, caddoc.Application)
        'マークとコメント文字の大きさを文字の高さから算出
        set_Mrk_Chr_Size(caddoc)

        ' One group number is shared by the text and the mark, so both land in the same group at
        ' point H_GP(0).
        grp_Nm = Ret_Grp_DB(caddoc)

        'コメント文字の出力
        caddoc.AddGroupfixedtext(grp_Nm, Sten, H_GP(0).x, H_GP(0).y, CadParameters.文字角, 0)

        caddoc.AddGroupmark2(grp_Nm, H_GP(0).x, H_GP(0).y, CadParameters.ﾏｰｸ)

        Call set_propa(caddoc.Application)

        Exit Sub
Err_:
        MsgBox("Error CAD_Wrt_DZ_MkStn(断面から座標計算部品)")
    End Sub

End Module
