' Copies the second-to-last point's NSok onto the last point when the two lie closer than 100
' times the CAD precision; errors only show a message.
Option Strict Off
Option Explicit On
Module 路線計算部品２
#Region "PropagateNsokToLastPoint"
	Sub PropagateNsokToLastPoint(ByRef ChkP() As 初期設定.Point3D)
		Const シﾀﾂﾌﾟｽﾄﾘﾝｸﾞ As String = "RR_SP_Ope"

		If ChkP Is Nothing Then Exit Sub

		If ChkP.Length < 2 Then Exit Sub

		Try
			' For example, with 精度 0.001 the threshold is 0.1, so points 0.05 apart are treated as
			' coincident.
			If 関数.cal_lng(ChkP(ChkP.Length - 1), ChkP(ChkP.Length - 2), False) < 初期設定.CadParameters.精度 * 100 Then
				ChkP(ChkP.Length - 1).NSok = ChkP(ChkP.Length - 2).NSok
			End If
		Catch ex As Exception
			MsgBox(ex.Message & " " & シﾀﾂﾌﾟｽﾄﾘﾝｸﾞ)
		End Try
	End Sub
#End Region
End Module
