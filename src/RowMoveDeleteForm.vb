' Deletes or moves one row of the work table, picked by the number typed into Act_StenNo and, for
' a move, Rcv_StenNo, then redraws the table into the CAD document. Loading disables the owner
' form, and cancel or a completed OK re-enables it. OK reads the Z check, digit count and CAD
' attribute array from whichever owner is set. It then clears the CAD work table, edits
' Del_Mov_WkTbl and writes the table back to CAD. Last, it refreshes the owner's total area and
' next-number fields.
Imports IxleVan.関数
Imports IxleVan.CAD部品
Imports IxleVan.HeronFormParts

Partial Public Class RowMoveDeleteForm
    Inherits CommonForm

    ''' <summary>
    ''' Each handler picks the owner by which fields are Nothing: HNew_Form when the other two are
    ''' Nothing, H_Form when HNew_Form and HNewC_Form are Nothing, otherwise HNewC_Form.
    ''' </summary>
    Friend H_Form As HeronForm                  'ﾍﾛﾝﾌｫｰﾑ
    Friend HNew_Form As HeronNewPointForm       'ﾍﾛﾝﾌｫｰﾑ新点
    Friend HNewC_Form As HeronNewPointForm2     'ﾍﾛﾝﾌｫｰﾑ新ｸﾘｯﾌﾟ

    Friend Del_Mov_WkTbl As DataTable           'ﾜｰｸﾃｰﾌﾞﾙ
    ''' <summary>
    ''' -1 selects delete; any other value selects move, which also reads Rcv_StenNo.
    ''' </summary>
    Friend Del_Mov_Flg As Integer               '削除・移動ﾌﾗｸﾞ

    Friend DM_cddoc As zwDrawCAD.Document       'ドキュメント
    Friend DM_xlapp As Excel.Application

    ''' <summary>
    ''' Refilled from the owner on every OK and passed to both the CAD clear and the CAD write.
    ''' </summary>
    Private CAD_DB() As Integer                 'CAD属性変換ﾃﾞｰﾀ

#Region "ﾌｫｰﾑ・ｺﾝﾄﾛｰﾙｲﾍﾞﾝﾄ"

    Private Sub ﾍﾛﾝ行移動削除_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The owner stays disabled while this dialog is open, so its table cannot change
        ' underneath the edit.
        If H_Form Is Nothing And HNewC_Form Is Nothing Then
            HNew_Form.Enabled = False
        ElseIf HNew_Form Is Nothing And HNewC_Form Is Nothing Then
            H_Form.Enabled = False
        Else
            HNewC_Form.Enabled = False
        End If
        Lb_Msg.Visible = False

    End Sub

    Private Sub ﾍﾛﾝ行移動削除_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        On Error GoTo ErrorHandle

        Exit Sub

ErrorHandle:
        Msg_Box(Lb_Msg, "Error ﾍﾛﾝ行移動削除_Closed(ﾍﾛﾝ行移動削除)", 1)

    End Sub

    Private Sub Bt_NG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_NG.Click

        If H_Form Is Nothing And HNewC_Form Is Nothing Then
            HNew_Form.Enabled = True
        ElseIf HNew_Form Is Nothing And HNewC_Form Is Nothing Then
            H_Form.Enabled = True
        Else
            HNewC_Form.Enabled = True
        End If
        ' Cancel re-enables the owner and leaves the table and CAD untouched.
        Dispose()

    End Sub

    Private Sub Bt_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_OK.Click

        On Error GoTo ErrorHandle

        Dim RowIDX As Integer
        Dim CIndex As Integer
        Dim D_Keta As Integer
        Dim Z_Flg As Boolean
        Dim All_Area As Double

        RowIDX = Get_ID_FmSten(Del_Mov_WkTbl, Act_StenNo.Text)
        If H_Form Is Nothing And HNewC_Form Is Nothing Then
            Z_Flg = HNew_Form.Z_Check
            D_Keta = Integer.Parse(HNew_Form.TBox_Keta.Text)
            CAD_DB = HNew_Form.CAD_DB_NLC
        ElseIf HNew_Form Is Nothing And HNewC_Form Is Nothing Then
            Z_Flg = H_Form.Z_Check
            D_Keta = Integer.Parse(H_Form.TBox_Keta.Text)
            CAD_DB = H_Form.CadDbIds
        Else
            Z_Flg = HNewC_Form.Z_Check
            D_Keta = Integer.Parse(HNewC_Form.TBox_Keta.Text)
            CAD_DB = HNewC_Form.CAD_DB_NLC
        End If

        ' -9 is the no-match value; exiting here keeps this form open and the owner disabled so
        ' another number can be entered.
        If RowIDX = -9 Then
            Exit Sub
        End If

        If Del_Mov_Flg = -1 Then
            'ＣＡＤのワークテーブル削除
            CAD_WrkTbl_Del(DM_cddoc, CAD_DB)
            ' Delete only marks the row; AcceptChanges removes it, so Rows.Count and row indices
            ' match the new table before the CAD rewrite and the area sum.
            Del_Mov_WkTbl.Rows(RowIDX).Delete()
            Del_Mov_WkTbl.AcceptChanges()
            'ＣＡＤへ書込
            GetTbl_CAD_Wrt(Del_Mov_WkTbl, DM_cddoc, DM_xlapp.ActiveSheet.index, Z_Flg, D_Keta, CAD_DB)
            '総面積 
            All_Area = Get_All_Area(Del_Mov_WkTbl)
            If H_Form Is Nothing And HNewC_Form Is Nothing Then
                ' The total area is shown with the pattern MakeFormatPattern builds from
                ' XlsSettings.桁数.
                HNew_Form.Calc_AllArea.Text = Format(All_Area, MakeFormatPattern(XlsSettings.桁数))
            ElseIf HNew_Form Is Nothing And HNewC_Form Is Nothing Then
                H_Form.Calc_AllArea.Text = Format(All_Area, MakeFormatPattern(XlsSettings.桁数))
            Else
                HNewC_Form.Calc_AllArea.Text = Format(All_Area, MakeFormatPattern(XlsSettings.桁数))
            End If
        Else
            CIndex = Get_ID_FmSten(Del_Mov_WkTbl, Rcv_StenNo.Text)
            ' Moving a row onto itself, or to a number with no match, changes nothing and keeps
            ' the dialog open.
            If RowIDX = CIndex Then
                Exit Sub
            End If
            If CIndex = -9 Then
                Exit Sub
            End If
            'ＣＡＤのワークテーブル削除
            CAD_WrkTbl_Del(DM_cddoc, CAD_DB)
            'ワークテーブル変更
            Wktbl_Chg_FmTo(Del_Mov_WkTbl, RowIDX, CIndex)
            'ＣＡＤへ書込
            GetTbl_CAD_Wrt(Del_Mov_WkTbl, DM_cddoc, DM_xlapp.ActiveSheet.index, Z_Flg, D_Keta, CAD_DB)
        End If

        ' After a completed delete or move, the owner is re-enabled and focused; this form is not
        ' disposed here.
        If H_Form Is Nothing And HNewC_Form Is Nothing Then
            HNew_Form.Enabled = True
            HNew_Form.Activate()
            If Del_Mov_WkTbl.Rows.Count > 0 Then
                ' The next number is the last row's column 1 plus one, so a last value of 7 gives
                ' "8"; an empty table leaves the field as it was.
                HNew_Form.Calc_Sten.Text = Format(Integer.Parse(Del_Mov_WkTbl.Rows(Del_Mov_WkTbl.Rows.Count - 1).ItemArray(1)) + 1, "")
            End If
        ElseIf HNew_Form Is Nothing And HNewC_Form Is Nothing Then
            H_Form.Enabled = True
            H_Form.Activate()
            If Del_Mov_WkTbl.Rows.Count > 0 Then
                H_Form.Calc_Sten.Text = Format(Integer.Parse(Del_Mov_WkTbl.Rows(Del_Mov_WkTbl.Rows.Count - 1).ItemArray(1)) + 1, "")
            End If
        Else
            HNewC_Form.Enabled = True
            HNewC_Form.Activate()
            If Del_Mov_WkTbl.Rows.Count > 0 Then
                HNewC_Form.Calc_Sten.Text = Format(Integer.Parse(Del_Mov_WkTbl.Rows(Del_Mov_WkTbl.Rows.Count - 1).ItemArray(1)) + 1, "")
            End If
        End If

        Exit Sub

' Any runtime error in OK is shown in Lb_Msg, which a click hides again.
ErrorHandle:
        Msg_Box(Lb_Msg, "Error Bt_OK_Click(ﾍﾛﾝ行移動削除)", 1)

    End Sub

    Private Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click

        Lb_Msg.Visible = False

    End Sub

    Private Sub Act_StenNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Act_StenNo.KeyPress

        On Error GoTo ErrorHandle

        If e.KeyChar = Chr(Keys.Enter) Then       '改行が入力されたら
            ' Handled stops the Enter key from reaching the text box; delete mode jumps straight
            ' to OK because only one number is needed.
            e.Handled = True
            If Del_Mov_Flg = -1 Then
                Bt_OK.Select()
            Else
                Rcv_StenNo.Select()
            End If
        End If

        Exit Sub

ErrorHandle:
        MsgBox("Error Act_StenNo_KeyPress(ﾍﾛﾝ行移動削除)")

    End Sub

    Private Sub Rcv_StenNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
     Handles Rcv_StenNo.KeyPress

        On Error GoTo ErrorHandle

        If e.KeyChar = Chr(Keys.Enter) Then       '改行が入力されたら
            e.Handled = True
            Bt_OK.Select()
        End If

        Exit Sub

ErrorHandle:
        MsgBox("Error Act_StenNo_KeyPress(ﾍﾛﾝ行移動削除)")

    End Sub


#End Region

End Class
