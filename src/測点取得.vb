Friend Class 測点取得

    Inherits 座標取得

    ''' <summary>
    ''' No Handles clause here: the base class's Handles Bt_中止.Click already calls this override, so
    ''' a second one would run it twice per click.
    ''' </summary>
    Public Overrides Sub Bt_中止_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            With Me
                .cad_get.RemoveAllPointMark()
                ' CadConnected is cleared before DisConnect, so a failing disconnect still leaves
                ' the form unconnected.
                .CadConnected = False
                .cad_get.DisConnect()
                .cad_get = Nothing
            End With

        Catch ex As Exception
            Msg_Box(Lb_Msg, ex.Message & " Bt_中止_Click(測点取得)", 1)
        End Try
        ' This runs even if the CAD teardown fails.
        If LineIPGetFlg = 処理種別.測点取得 Then
            LineIPGetFlg = 処理種別.路線計算
        End If
        M_form.Visible = True
        M_form.Activate()
    End Sub

End Class
