' Looks up the point name typed into Tb_基点１ with ExcelParts.Same_Sten_Get_Tbl and shows each
' returned Point3D as a row of five bordered labels: the ctl and ctrl0 fields, then x, y and z
' rounded to four decimals. RB_Set rebuilds the table. It disposes the previous rows, restores the
' form and Lb_Msg heights recorded at Load, resizes the five parallel label arrays to the result
' count, and has Tbl_Set_Data create and place each row. Activating the form re-runs the lookup
' for the current text and colours the rows; deactivating disables input and greys them. Clear and
' cancel both dispose the rows, and cancel also shows M_form again.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Public Class 測点検索
    Inherits CommonForm

#Region "        フォーム内定数"
    ''' <summary>
    ''' Main form that the cancel button and the Activated handler make visible and activate again.
    ''' </summary>
    Friend M_form As fm_main
    ''' <summary>
    ''' Excel instance passed to every ExcelParts call. It is not assigned in this class, so it has
    ''' to be set before any lookup runs.
    ''' </summary>
    Friend xlapp As Excel.Application
    ''' <summary>
    ''' Result of the last lookup. Nothing means no match or a cleared form, and RB_Set does nothing
    ''' while it is Nothing.
    ''' </summary>
    Friend GetSten() As Point3D
    ''' <summary>
    ''' Form and Lb_Msg heights taken at Load, before any result row is added. RB_Set and Form_Clear
    ''' restore them so that row growth always starts from the same base.
    ''' </summary>
    Dim OpenFormSize As Integer
    Dim OpenLbSize As Integer

    ''' <summary>
    ''' Five parallel arrays, one per column, all indexed by result row. They are resized together
    ''' in RB_Set, and a Nothing in ShtNameTbl(i) is taken to mean the whole row is gone.
    ''' </summary>
    Friend ShtNameTbl() As System.Windows.Forms.Label
    Friend LineTbl() As System.Windows.Forms.Label
    Friend xTbl() As System.Windows.Forms.Label
    Friend yTbl() As System.Windows.Forms.Label
    Friend zTbl() As System.Windows.Forms.Label
#End Region

#Region "        Form Control"

    Private Sub 測点検索_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err_chek
        With Me
            .Lb_Msg.Visible = False
            ' Read here, before RB_Set has grown the form, so these values serve as the baseline
            ' heights.
            .OpenFormSize = .Height
            .OpenLbSize = .Lb_Msg.Height
        End With

        With Me
            ' Focus starts on the cancel button; Activated moves it to the text box once Excel is
            ' available.
            .Bt_中止.Focus()
            .Bt_中止.BringToFront()
            .Lb_Msg.Visible = False
        End With

        Call Fm_Color_Ctl(Me)
        Exit Sub
Err_chek:
        Call Msg_Box(Lb_Msg, "Error 測点検索_Load(測点検索)", 1)
    End Sub

    Private Sub Bt_中止_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_中止.Click
        Dim i As Integer
        On Error GoTo Err_chek1
        With Me
            ' Each row is disposed, but the arrays keep their length with Nothing entries, which
            ' Tbl_Dispose and Label_Color_Ctl skip.
            If .ShtNameTbl Is Nothing = False Then
                For i = 0 To .ShtNameTbl.Length - 1
                    Call Tbl_Dispose(i)
                Next
            End If
        End With

        GoTo End_sub
Err_chek1:
        Call Msg_Box(Lb_Msg, "Error Bt_中止_Click(測点検索)", 1)
' Reached after an error too, so the main form is shown again whatever happens during disposal.
End_sub:
        M_form.Visible = True
        M_form.Activate()
    End Sub

    ''' <summary>
    ''' Empties the input, removes every result row and returns the form to its opening height.
    ''' Activated also calls this when a re-query finds nothing, and then puts the typed text back.
    ''' </summary>
    Private Sub Form_Clear()
        Dim i As Integer

        With Me
            .Tb_基点１.Text = ""

            If .ShtNameTbl Is Nothing = False Then
                For i = 0 To .ShtNameTbl.Length - 1
                    Call Tbl_Dispose(i)
                Next
            End If
            ' Dropping the result stops a later RB_Set from rebuilding rows for a cleared search.
            .GetSten = Nothing
            .Height = .OpenFormSize
            .Lb_Msg.Height = .OpenLbSize
            .Tb_基点１.Select()
        End With
    End Sub

    Private Sub 測点検索_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim i As Integer
        ' A value of -100 in xlHld makes activation do nothing, so the controls stay as they are.
        If runapp.xlHld = -100 Then Exit Sub
        ' Points timer-driven messages at this form's label and registers this form's timer
        ' callbacks, which are then passed to CheckLineState.
        Public_Timer_Msg.Label = Lb_Msg
        DeleTimerON = AddressOf Idx_Make_Timer_ON
        DeleTimerOFF = AddressOf Idx_Make_Timer_OFF

        ' And evaluates both operands, so CheckLineState runs even when xldoc is -9. Its -9 result
        ' is reported through JmpErrMsg only when xldoc is not -9.
        If runapp.xldoc <> -9 And ExcelParts.CheckLineState(DeleTimerON, DeleTimerOFF, xlapp) = -9 Then
            Call Msg_Box(Lb_Msg, JmpErrMsg.ErrMsg, JmpErrMsg.ErrNo)
        Else
            ' With no Excel document or application (-9), nothing can be looked up, so control
            ' returns to the main form.
            If runapp.xldoc = -9 Or runapp.xlapp = -9 Then
                With Me
                    .M_form.Visible = True
                    .M_form.Activate()
                End With
            Else
                ' Repeats the lookup on every activation so the rows match what ExcelParts returns
                ' now. An empty box leaves the existing rows untouched.
                If Me.Tb_基点１.Text <> "" Then
                    GetSten = ExcelParts.Same_Sten_Get_Tbl(xlapp, Me.Tb_基点１.Text)
                    ' No match now: the old rows are cleared, but the typed text is kept so the
                    ' user can edit it.
                    If GetSten Is Nothing = True Then
                        Dim Typed As String = Me.Tb_基点１.Text
                        Call Form_Clear()
                        Me.Tb_基点１.Text = Typed
                    End If
                End If
                Call RB_Set()
                With Me
                    .Tb_基点１.Enabled = True
                    .Tb_基点１.Select()
                    .Bt_クリア.Enabled = True

                    ' Restores the per-column colours that Deactivate replaced with grey.
                    If .ShtNameTbl Is Nothing = False Then
                        For i = 0 To .ShtNameTbl.Length - 1
                            Call Label_Color_Ctl(i, True)
                        Next
                    End If

                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disables input and greys every row while another window is active; Activated reverses both.
    ''' </summary>
    Private Sub 測点検索_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Dim i As Integer

        With Me
            .Tb_基点１.Enabled = False
            .Bt_クリア.Enabled = False

            If .ShtNameTbl Is Nothing = False Then
                For i = 0 To .ShtNameTbl.Length - 1
                    Call Label_Color_Ctl(i, False)
                Next
            End If

        End With
    End Sub

    Private Sub Tb_基点１_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_基点１.KeyPress
        Dim wk_xstr As String
        On Error GoTo Err_chek
        ' Only Enter starts a search. The key is marked handled so the text box does not process
        ' it itself.
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            wk_xstr = Tb_基点１.Text

            If wk_xstr <> "" Then
                GetSten = ExcelParts.Same_Sten_Get_Tbl(xlapp, wk_xstr)
                ' A match rebuilds the rows. On no match GetSten becomes Nothing, the old rows
                ' stay on screen, and the box is emptied after the message.
                If GetSten Is Nothing = False Then
                    Call RB_Set()
                Else
                    Me.Activate()
                    Call Msg_Box(Lb_Msg, "入力された測点は存在しません。OK?", 0)
                    Tb_基点１.Text = ""
                    Tb_基点１.Select()
                End If
            End If
        End If

        Exit Sub
Err_chek:
        Call Msg_Box(Lb_Msg, "Error Tb_基点１_KeyPress(測点検索)", 1)
    End Sub


    ''' <summary>
    ''' Disposes and forgets the five labels of row i; a disposed WinForms control leaves its
    ''' parent, so the row disappears from the form. Only ShtNameTbl(i) is checked, so the five
    ''' arrays must be filled in step.
    ''' </summary>
    Private Sub Tbl_Dispose(ByVal i As Integer)
        Try
            With Me
                If .ShtNameTbl(i) Is Nothing = True Then
                    Exit Sub
                End If

                .ShtNameTbl(i).Dispose()
                .LineTbl(i).Dispose()
                .xTbl(i).Dispose()
                .yTbl(i).Dispose()
                .zTbl(i).Dispose()
                .ShtNameTbl(i) = Nothing
                .LineTbl(i) = Nothing
                .xTbl(i) = Nothing
                .yTbl(i) = Nothing
                .zTbl(i) = Nothing
            End With
        Catch ex As Exception
            Call Msg_Box(Lb_Msg, ex.Message & "Tbl_Dispose(測点検索)", 1)
        End Try
    End Sub

    ''' <summary>
    ''' Creates row i's labels from GetSten(i) and grows the form. The caller must already have
    ''' sized the arrays to GetSten and adds the labels to Controls afterwards. Growth is 16 extra
    ''' pixels once, for row 0, then 24 per row, so three rows add 16 + 3 × 24 = 88 pixels to both
    ''' the form and Lb_Msg.
    ''' </summary>
    Private Sub Tbl_Set_Data(ByVal i As Integer)
        Dim ht As Integer
        Dim wd As Integer
        Dim wk_wd1 As Integer
        Dim wk_wd2 As Integer
        Try
            With Me
                ' 測点検索
                .ShtNameTbl(i) = New System.Windows.Forms.Label
                .LineTbl(i) = New System.Windows.Forms.Label
                .xTbl(i) = New System.Windows.Forms.Label
                .yTbl(i) = New System.Windows.Forms.Label
                .zTbl(i) = New System.Windows.Forms.Label

                If i = 0 Then
                    .Height += 16
                    .Lb_Msg.Height += 16
                End If

                .Height += 24
                .Lb_Msg.Height += 24

                ht = 19
                wd = 152

                With .ShtNameTbl(i)
                    .Text = GetSten(i).ctl
                    ' Rows start at 48 and sit 24 pixels apart, with labels 19 pixels high, so row
                    ' 2 is at y = 96.
                    .Location = New System.Drawing.Point(0, 48 + 24 * i)
                    .Height = ht
                    .Width = wd
                    .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                End With

                wk_wd1 = 32
                With .LineTbl(i)
                    .Text = GetSten(i).ctrl0
                    ' Columns sit edge to edge: ctrl0 at x = 152, x at 184, y at 272 and z at 360,
                    ' so the z column ends at 448.
                    .Location = New System.Drawing.Point(wd, 48 + 24 * i)
                    .Height = ht
                    .Width = wk_wd1
                    .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                End With

                wk_wd2 = 88
                With .xTbl(i)
                    ' Rounds to four decimals, with midpoint values going away from zero rather
                    ' than to even; y and z use the same rule.
                    .Text = System.Math.Round(GetSten(i).x, 4, MidpointRounding.AwayFromZero).ToString
                    .Location = New System.Drawing.Point(wd + wk_wd1, 48 + 24 * i)
                    .Height = ht
                    .Width = wk_wd2
                    .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                End With

                With .yTbl(i)
                    .Text = System.Math.Round(GetSten(i).y, 4, MidpointRounding.AwayFromZero).ToString
                    .Location = New System.Drawing.Point(wd + wk_wd1 + wk_wd2, 48 + 24 * i)
                    .Height = ht
                    .Width = wk_wd2
                    .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                End With

                With .zTbl(i)
                    .Text = System.Math.Round(GetSten(i).z, 4, MidpointRounding.AwayFromZero).ToString
                    .Location = New System.Drawing.Point(wd + wk_wd1 + wk_wd2 * 2, 48 + 24 * i)
                    .Height = ht
                    .Width = wk_wd2
                    .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                    .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                End With

                Call Label_Color_Ctl(i, True)
            End With
        Catch ex As Exception
            Call Msg_Box(Lb_Msg, ex.Message & "Tbl_Set_Data(測点検索)", 1)
        End Try
    End Sub

    ''' <summary>
    ''' SW True gives each column its own active colour; False greys all five with one shared
    ''' colour. Rows already disposed are skipped.
    ''' </summary>
    Private Sub Label_Color_Ctl(ByVal i As Integer, ByVal SW As Boolean)
        Try
            With Me
                If .ShtNameTbl(i) Is Nothing = True Then
                    Exit Sub
                End If

                If SW = True Then
                    .ShtNameTbl(i).BackColor = System.Drawing.Color.FromArgb(255, 192, 255, 255)
                    .LineTbl(i).BackColor = System.Drawing.Color.FromArgb(255, 255, 192, 192)
                    .xTbl(i).BackColor = System.Drawing.Color.FromArgb(255, 255, 224, 192)
                    .yTbl(i).BackColor = System.Drawing.Color.FromArgb(255, 255, 224, 192)
                    .zTbl(i).BackColor = System.Drawing.Color.FromArgb(255, 255, 224, 192)
                Else
                    .ShtNameTbl(i).BackColor = System.Drawing.Color.FromArgb(255, 220, 220, 240)
                    .LineTbl(i).BackColor = System.Drawing.Color.FromArgb(255, 220, 220, 240)
                    .xTbl(i).BackColor = System.Drawing.Color.FromArgb(255, 220, 220, 240)
                    .yTbl(i).BackColor = System.Drawing.Color.FromArgb(255, 220, 220, 240)
                    .zTbl(i).BackColor = System.Drawing.Color.FromArgb(255, 220, 220, 240)
                End If
            End With
        Catch ex As Exception
            Call Msg_Box(Lb_Msg, ex.Message & " Label_Color_Ctl(ｼｰﾄ管理)", 1)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole result table from GetSten. It is called after a successful Enter lookup
    ''' and on every activation.
    ''' </summary>
    Private Sub RB_Set()
        Dim i As Integer
        On Error GoTo Err_chek

        If GetSten Is Nothing = True Then
            Exit Sub
        End If

        With Me
            ' Old rows are removed and the heights reset before Tbl_Set_Data adds its per-row
            ' growth; otherwise each rebuild would keep enlarging the form.
            If .ShtNameTbl Is Nothing = False Then

                For i = 0 To .ShtNameTbl.Length - 1
                    Call Tbl_Dispose(i)
                Next
                .Height = .OpenFormSize
                .Lb_Msg.Height = .OpenLbSize
            End If

            ' One slot per result, so a lookup returning 3 points gives indices 0 to 2 in each
            ' array.
            ReDim .ShtNameTbl(GetSten.Length - 1)
            ReDim .LineTbl(GetSten.Length - 1)
            ReDim .xTbl(GetSten.Length - 1)
            ReDim .yTbl(GetSten.Length - 1)
            ReDim .zTbl(GetSten.Length - 1)

            ' Layout is suspended while the labels are created and added, so the form is laid out
            ' once. ResumeLayout(False) resumes without forcing an immediate layout pass.
            .SuspendLayout()
            .Lb_Msg.Width = .Width - 2

            For i = 0 To GetSten.Length - 1
                Call Tbl_Set_Data(i)
            Next

            ' Labels join Controls only after every row exists, one column array at a time.
            .Controls.AddRange(.ShtNameTbl)
            .Controls.AddRange(.LineTbl)
            .Controls.AddRange(.xTbl)
            .Controls.AddRange(.yTbl)
            .Controls.AddRange(.zTbl)

            .ResumeLayout(False)

        End With
        Exit Sub
Err_chek:
        Call Msg_Box(Lb_Msg, "Error RB_Set(ｼｰﾄ管理)", 1)
    End Sub

    Private Sub Bt_クリア_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_クリア.Click
        Call Form_Clear()
    End Sub

    ''' <summary>
    ''' Clicking the message hides it only when Public_Timer_Msg.Msg is empty. An xlHld of -100
    ''' makes the click do nothing.
    ''' </summary>
    Friend Sub Lb_Msg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lb_Msg.Click
        If runapp.xlHld = -100 Then Exit Sub
        If Public_Timer_Msg.Msg = "" Then
            Lb_Msg.Visible = False
        End If
    End Sub

#End Region
End Class
