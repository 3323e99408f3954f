''' <summary>
''' A dialog form that hands the user's choice back through the shared runapp.csvget value and then
''' closes itself: -9 means cancelled and 100 means get. Two check boxes act as a pair of mutually
''' exclusive options. The form also closes with -9 as soon as it activates if runapp.xldoc or
''' runapp.xlapp is -9. D_Activate lets other threads bring the form forward.
''' </summary>
Public Class spa_csv

#Region "おまじない"
    '-------------------------------------------------------------------------------
    '　Windowsフォームをスレッドセーフにする。
    '-------------------------------------------------------------------------------
    Private Delegate Sub Dele_Activate()
    '-------------------------------------------------------------------------------
    '　Windowsフォームをアクティブにする。Invokeで呼ばれる
    '-------------------------------------------------------------------------------
    Friend Sub D_Activate()
        Try
            ' Invoke runs D_Activate_Ope on the thread that owns the form's handle and waits for
            ' it to finish, so other threads can call this safely.
            Me.Invoke(New Dele_Activate(AddressOf D_Activate_Ope))
        Catch ex As Exception
            MsgBox(ex.Message + " D_Activate")
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    '　Windowsフォームをアクティブにする。D_Activateから呼ばれる
    '-------------------------------------------------------------------------------
    Private Sub D_Activate_Ope()
        Try
            Me.Activate()
        Catch ex As Exception
            MsgBox(ex.Message + " D_Activate_Ope")
        End Try
    End Sub
#End Region

    Private Sub cn_sel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' A value of -9 marks cancellation for whoever reads runapp.csvget after the form closes.
        runapp.csvget = -9
        Me.Close()
    End Sub

    Private Sub csv_get_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles csv_get.Click
        ' A value of 100 marks the request to get the data.
        runapp.csvget = 100
        Me.Close()
    End Sub

    Private Sub set_snm1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles set_snm1.Click
        ' Each click forces its own box on and the other off, so exactly one stays checked.
        Me.set_snm1.Checked = True
        Me.set_snm12.Checked = False
    End Sub

    Private Sub set_snm12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles set_snm12.Click
        Me.set_snm1.Checked = False
        Me.set_snm12.Checked = True
    End Sub

    Private Sub spa_csv_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' When either value is -9, the form closes immediately, as if cancelled.
        If (runapp.xldoc = -9) Or (runapp.xlapp = -9) Then
            runapp.csvget = -9
            Me.Close()
        End If
    End Sub

End Class
