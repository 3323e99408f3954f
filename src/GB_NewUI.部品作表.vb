''' <summary>
''' Draws XL_Cell_Data into the zwDrawCAD document at one snapped point. Setting Draw connects the
''' tool. The next snapped left click draws lines and then characters into the group returned by
''' Ret_Grp_DB. Jyu_End_Ope then disconnects the tool, clears the data and invokes DeleFormActivate.
''' </summary>
Public Class 部品作表
    Inherits CommonForm

    Private S As Integer

    Friend M_form As fm_main
    Friend xlapp As Excel.Application
    Friend cddoc As zwDrawCAD.Document
    Friend WithEvents cad_get As zwDrawCAD.Tool
    Friend ChangedExcelData As 初期設定.spacsv
    Friend XL_Cell_Data()() As 初期設定.XLCellData

#Region " 終了作業 "

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        On Error GoTo L0

        ' Only drops the references this form holds.
        M_form = Nothing
        xlapp = Nothing
        cddoc = Nothing

        Exit Sub
L0:
        MsgBox("Error Dispose(部品作表)")
    End Sub

#End Region

    Friend Property Draw() As Double
        Get
            Return S
        End Get
        Set(ByVal Value As Double)
            ' The assigned value is ignored; any assignment sets S to 9 and connects the tool so
            ' that the next click is picked.
            S = 9
            Me.cad_get.Connect()
        End Set
    End Property

    Friend Sub Jyu_End_Ope(ByVal openo As Integer)

        Try
            With Me

                'PointMarkの全消去
                .cad_get.RemoveAllPointMark()
                .cad_get.DisConnect()

                .ChangedExcelData = Nothing
                .XL_Cell_Data = Nothing

                ' Only 9 invokes DeleFormActivate; other values just end the pick session.
                If openo = 9 Then
                    DeleFormActivate.Invoke(Nothing, Nothing)
                End If

            End With

        Catch ex As Exception
            MsgBox(ex.Message & " Jyu_End_Ope(部品作表)")
        End Try
    End Sub

    Private Sub cad_get_LButtonDown(ByVal vw As zwDrawCAD.View, ByVal DownPoint As zwDrawCAD.DPoint) Handles cad_get.LButtonDown

        On Error GoTo L0

        If vw.Document.Snap.Snapping(DownPoint, vw) = True Then  'Snap有効？

            CAD_getdat(cddoc, cddoc.Application)

            Set_Mrk_Chr_Size(cddoc)

            Dim Kami_Grp As Integer = Ret_Grp_DB(cddoc)

            CAD_Tbl_Line_Draw(Me.XL_Cell_Data, Kami_Grp, cddoc, DownPoint)  'H252.03.06

            ' A result of 100 from the character pass also runs the MX character pass; any other
            ' result draws nothing more.
            Select Case CAD_Tbl_Char_Draw(Me.XL_Cell_Data, Kami_Grp, cddoc, DownPoint)

                Case 100
                    CAD_Tbl_MX_Char_Draw(Me.XL_Cell_Data, Kami_Grp, cddoc, DownPoint)    'H252.05.25

            End Select

            ' One snapped click completes the job, while a click that does not snap keeps the tool
            ' connected.
            Jyu_End_Ope(9)

        End If

        Exit Sub

' An error shows a message, then ends the operation through Jyu_End_Ope.
L0:
        MsgBox(Err.Description & " cad_get_LButtonDown(部品作表)")
        Jyu_End_Ope(9)

    End Sub

End Class
