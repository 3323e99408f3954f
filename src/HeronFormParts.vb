' Keeps a table of triangles, one row each, holding an ID, a 測点 name, three side lengths, S and
' area as formatted strings (Heron's formula in H_Anser), the name and x, y, z of vertices P1–P3,
' and a CAD group id. make_table fixes the column order, and most methods read rows by position,
' so H_Anser objects move in and out of rows through Make_Row_Data and Get_Row_Data. Vertices of
' different rows count as the same point when x and y each differ by less than CadParameters.精度 *
' 100; this drives the duplicate checks, the shared-edge flags for CAD drawing and the chaining of
' triangles. Make_Local_Tra must fill a shared Point3D()()() buffer before Conv_Local_to_ABS lays
' all triangles into one plane, each row attached to earlier rows by shared vertices;
' Conv_LBtn_Tbl and Make_Local_TraTable then use the placed coordinates. Rows are also shown in a
' DataGrid, drawn into CAD through three shared groups, and exported to a new Excel sheet.
Option Strict Off
Option Explicit On

Module HeronFormParts

    ''' <summary>
    ''' Blocks the calling thread for HoldTime milliseconds; an error, such as a negative value
    ''' other than -1 that Thread.Sleep rejects, is shown in a message box and then swallowed.
    ''' </summary>
    Public Sub Hold_Ctrl(ByVal HoldTime As Integer)
        On Error GoTo ErrorHandler

        System.Threading.Thread.Sleep(HoldTime)
Exit_ErrorHandler:
        Exit Sub
ErrorHandler:
        MsgBox("Error Hold_Ctrl(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Sub
    ''' <summary>
    ''' Matches the signature of a System.Timers.Timer Elapsed handler, so it can be attached with
    ''' AddHandler.
    ''' </summary>
    Public Sub XLS_OnTimer(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        On Error GoTo ErrorHandler

Exit_ErrorHandler:
        Exit Sub
ErrorHandler:
        MsgBox("Error XLS_OnTimer(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Sub
    ''' <summary>
    ''' Draws one triangle PP into CAD: its 測点 label through No_Wrt_PP, then its lines and the C
    ''' output through L_Wrt_PP and C_Wrt_PP, each into one of the three group ids held in DB_NLC.
    ''' </summary>
    Sub CAD_GRP_Write_CLC(ByVal DB_NLC() As Integer, ByVal workTable As System.Data.DataTable, ByVal PP() As Point3D, ByVal cadDoc As zwDrawCAD.Document, ByVal ShtIdx As Integer, ByVal ID_Name As String, ByVal Z_Ck As Boolean, ByVal Keta As Integer)
        ' With an empty table the three CAD groups are created; on later calls the ids kept in
        ' DB_NLC are reused, so the caller must keep that array between calls and give it at least
        ' three slots.
        If workTable.Rows.Count = 0 Then
            DB_NLC(0) = Ret_Grp_DB(cadDoc)
            DB_NLC(1) = Ret_Grp_DB(cadDoc)
            DB_NLC(2) = Ret_Grp_DB(cadDoc)
        End If
        ' No_Wrt_PP runs before Same_P_ONOFF, so it gets the ctrl0 values the caller set, while
        ' the two later writers get the shared-edge flags computed next.
        No_Wrt_PP(cadDoc, DB_NLC(0), ID_Name, PP, ShtIdx)
        ' Passing Rows.Count - 1 compares PP with every stored row; with an empty table this is
        ' -1, the loop is skipped and all three points keep ctrl0 = 10.
        Same_P_ONOFF(workTable, workTable.Rows.Count - 1, PP)
        L_Wrt_PP(cadDoc, DB_NLC(1), PP, ShtIdx)
        C_Wrt_PP(cadDoc, DB_NLC(2), PP, ShtIdx, Z_Ck, Keta)
    End Sub
    ''' <summary>
    ''' Flags edges of PP that an earlier row already has: for each row up to TblIdx it collects
    ''' which PP points lie within tolerance of that row's vertices, and when exactly two match, the
    ''' point that closes that edge gets ctrl0 = -10. PP is changed in place, so the caller sees the
    ''' flags.
    ''' </summary>
    Sub Same_P_ONOFF(ByVal workTable As System.Data.DataTable, ByVal TblIdx As Integer, ByVal PP() As Point3D)
        On Error GoTo ErrorHandler

        Dim worker As System.Data.DataRow
        Dim i, j, k, Sten_Max As Integer
        Dim Sten_Anser_str As String
        Dim Sten_Anser() As String
        Dim Ans_L As Integer

        Sten_Max = workTable.Rows.Count
        Sten_Anser_str = ""
        ReDim Sten_Anser(1)
        Ans_L = 0
        ' All three points start at 10; a point set to -10 by one row is never set back by a later
        ' row.
        PP(0).ctrl0 = 10
        PP(1).ctrl0 = 10
        PP(2).ctrl0 = 10


        For i = 0 To TblIdx
            worker = workTable.Rows(i)
            For j = 0 To 2
                For k = 0 To 2
                    ' The tolerance is a square box, 精度 * 100 on x and on y separately;
                    ' ItemArray(8 + k*4) and (9 + k*4) are the x and y columns of P1, P2 and P3.
                    If Math.Abs(PP(j).x - worker.ItemArray(8 + (k * 4))) < CadParameters.精度 * 100 And Math.Abs(PP(j).y - worker.ItemArray(9 + (k * 4))) < CadParameters.精度 * 100 Then
                        ' Index j is appended once per matching stored vertex, so a PP point that
                        ' matches two vertices of the same row is counted twice.
                        Sten_Anser_str = Sten_Anser_str + Format(j, "") + ","
                    End If
                Next
            Next
            ' A length of 4 means exactly two matches, such as "0,2,", i.e. this row shares one
            ' edge with PP; one or three matches leave the flags alone.
            If Sten_Anser_str.Length = 4 Then
                Sten_Anser = Sten_Anser_str.Split(",")
                ' Split leaves a trailing empty item, so only the first two entries are summed:
                ' edge 0-1 gives 1, edge 0-2 gives 2, edge 1-2 gives 3.
                Ans_L = Integer.Parse(Sten_Anser(0)) + Integer.Parse(Sten_Anser(1))
                ' The sum is mapped to the end of the edge in the cycle 0→1→2→0: 1 stays 1, 2
                ' becomes 0, 3 becomes 2. Example: PP(1) and PP(2) match a stored row, the sum is
                ' 3, so PP(2).ctrl0 becomes -10.
                Select Case Ans_L
                    Case 3
                        Ans_L = 2
                    Case 2
                        Ans_L = 0
                    Case 1

                End Select
                PP(Ans_L).ctrl0 = -10
            End If
            Sten_Anser_str = ""
            worker = Nothing
        Next i
Exit_ErrorHandler:
        Exit Sub
ErrorHandler:
        MsgBox("Error Same_P_ONOFF(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Sub
    ''' <summary>
    ''' Returns -9 as soon as one stored row collects three matches between H_Ans's vertices and
    ''' that row's vertices, using the same tolerance box as Same_P_ONOFF, and 9 when no row does.
    ''' After an error the message is shown and the result is 0.
    ''' </summary>
    Public Function Same_PSet_Chk(ByVal workTable As System.Data.DataTable, ByVal H_Ans As H_Anser) As Integer
        '回答時、同一席かのチェック
        On Error GoTo ErrorHandler
        Dim worker As System.Data.DataRow
        Dim i, m, n, tbl_MAX As Integer
        Dim Sten_Max As Integer = 9
        Dim SP_CTR As Integer = 0

        tbl_MAX = workTable.Rows.Count

        For i = 0 To tbl_MAX - 1
            worker = workTable.Rows(i)
            ' The counter restarts for each row, so matches spread over different rows never add
            ' up to 3.
            SP_CTR = 0
            For m = 0 To 2
                For n = 0 To 2
                    If Math.Abs(H_Ans.H_Sten(m).x - worker.ItemArray(8 + (n * 4))) < CadParameters.精度 * 100 And Math.Abs(H_Ans.H_Sten(m).y - worker.ItemArray(9 + (n * 4))) < CadParameters.精度 * 100 Then
                        SP_CTR += 1
                        If SP_CTR = 3 Then
                            Return -9
                        End If
                    End If
                Next
            Next
            worker = Nothing
        Next i
        Same_PSet_Chk = Sten_Max
Exit_ErrorHandler:
        Exit Function
ErrorHandler:
        MsgBox("Error Same_PSet_Chk(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Function


    ''' <summary>
    ''' Looks up Tmp_Data among the vertices of all rows, scanning rows in order and P1 to P3 within
    ''' a row; the first vertex inside the tolerance box wins.
    ''' </summary>
    Public Function Same_P_Wtbl_Chk(ByVal workTable As System.Data.DataTable, ByVal Tmp_Data As Point3D) As Point3D
        Dim i, j, Sten_Max As Integer
        Dim worker As System.Data.DataRow
        Dim Get_Dt As Point3D = Nothing

        On Error GoTo ErrorHandler

        Sten_Max = workTable.Rows.Count

        For i = 0 To Sten_Max - 1
            worker = workTable.Rows(i)
            For j = 0 To 2
                If Math.Abs(Tmp_Data.x - worker.ItemArray(8 + (j * 4))) < CadParameters.精度 * 100 And Math.Abs(Tmp_Data.y - worker.ItemArray(9 + (j * 4))) < CadParameters.精度 * 100 Then
                    ' The stored name, x and y replace the picked values, so a point entered near
                    ' an existing vertex takes that vertex's exact position and name; z is set to
                    ' 0 rather than read from the row.
                    Get_Dt.sten = worker.ItemArray(7 + (j * 4))
                    Get_Dt.x = worker.ItemArray(8 + (j * 4))
                    Get_Dt.y = worker.ItemArray(9 + (j * 4))
                    Get_Dt.z = 0
                    Get_Dt.ctrl0 = 9
                    Return Get_Dt
                End If
            Next
            worker = Nothing
        Next i

        ' ctrl0 = -9 on the returned input means no stored vertex was near it, while a match comes
        ' back with ctrl0 = 9.
        Tmp_Data.ctrl0 = -9
        Return Tmp_Data
Exit_ErrorHandler:
        Exit Function
ErrorHandler:
        MsgBox("Error Same_P_Wtbl_Chk(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Function
    ''' <summary>
    ''' Compares the first point of chkP with the first point of each earlier entry, from
    ''' H_GetPoi(Indx - 2) down to H_GetPoi(0), using plain 精度, a tolerance 100 times tighter than
    ''' the table checks. Example: Indx = 3 checks H_GetPoi(1)(0) and H_GetPoi(0)(0); Indx of 0 or 1
    ''' checks nothing and returns 9. Any match gives -9.
    ''' </summary>
    Function Same_P_Chk(ByVal H_GetPoi As Point3D()(), ByVal chkP As Point3D(), ByVal Indx As Integer) As Integer
        '座標が全く同座標に入っていないかのチェック
        Dim RetCode As Integer = 9
        Dim i As Integer

        For i = Indx - 1 To 1 Step -1
            If Math.Abs(H_GetPoi(i - 1)(0).x - chkP(0).x) < CadParameters.精度 And Math.Abs(H_GetPoi(i - 1)(0).y - chkP(0).y) < CadParameters.精度 Then
                RetCode = -9
            End If
        Next i
        Same_P_Chk = RetCode
    End Function
    ''' <summary>
    ''' Defines 20 columns in the fixed order the rest of the module reads by position: 0 ID, 1 測点,
    ''' 2 to 4 辺長, 5 S, 6 面積, then name, x, y, z of P1 (7 to 10), P2 (11 to 14), P3 (15 to 18), and
    ''' 19 CADDB. Calling it on a table that already has these columns makes Columns.Add throw,
    ''' which the handler reports.
    ''' </summary>
    Public Sub make_table(ByVal workTable As System.Data.DataTable)
        On Error GoTo ErrorHandler

        workTable.Columns.Add("ID", System.Type.GetType("System.Int32"))
        workTable.Columns.Add("測点", System.Type.GetType("System.String"))
        ' Lengths, S and 面積 are stored as strings formatted by the 桁数 pattern, so readers convert
        ' them back and get only the written precision.
        workTable.Columns.Add("辺長1", System.Type.GetType("System.String"))
        workTable.Columns.Add("辺長2", System.Type.GetType("System.String"))
        workTable.Columns.Add("辺長3", System.Type.GetType("System.String"))
        workTable.Columns.Add("S", System.Type.GetType("System.String"))
        workTable.Columns.Add("面積", System.Type.GetType("System.String"))
        workTable.Columns.Add("P1", System.Type.GetType("System.String"))
        workTable.Columns.Add("P1x", System.Type.GetType("System.Double"))
        workTable.Columns.Add("P1y", System.Type.GetType("System.Double"))
        workTable.Columns.Add("P1z", System.Type.GetType("System.Double"))
        workTable.Columns.Add("P2", System.Type.GetType("System.String"))
        workTable.Columns.Add("P2x", System.Type.GetType("System.Double"))
        workTable.Columns.Add("P2y", System.Type.GetType("System.Double"))
        workTable.Columns.Add("P2z", System.Type.GetType("System.Double"))
        workTable.Columns.Add("P3", System.Type.GetType("System.String"))
        workTable.Columns.Add("P3x", System.Type.GetType("System.Double"))
        workTable.Columns.Add("P3y", System.Type.GetType("System.Double"))
        workTable.Columns.Add("P3z", System.Type.GetType("System.Double"))
        workTable.Columns.Add("CADDB", System.Type.GetType("System.Int32"))
Exit_ErrorHandler:
        Exit Sub
ErrorHandler:
        MsgBox("Error make_table")
        Resume Exit_ErrorHandler
    End Sub
    ''' <summary>
    ''' Appends one row built from H_Ans and commits it. Ex_Ans is the same object as H_Ans, so the
    ''' S and area that Make_Row_Data recomputes are also left on the caller's object.
    ''' </summary>
    Public Sub make_data(ByVal workTable As System.Data.DataTable, ByVal H_Ans As H_Anser)
        On Error GoTo ErrorHandler

        Dim newRow As System.Data.DataRow
        Dim Ex_Ans As H_Anser = H_Ans
        newRow = workTable.NewRow()

        Make_Row_Data(newRow, Ex_Ans)

        workTable.Rows.Add(newRow)
        ' AcceptChanges sets every row to Unchanged, so the table holds no pending Added or
        ' Deleted rows when other methods index rows by position.
        workTable.AcceptChanges()
Exit_ErrorHandler:
        Exit Sub
ErrorHandler:
        MsgBox("Error make_data(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Sub
    ''' <summary>
    ''' opeFlg 1 inserts a new row at Idx, pushing the old row at Idx and all later rows down by
    ''' one; opeFlg 5 replaces the row at Idx in place. Any other opeFlg builds the row but adds
    ''' nothing, and the table is committed in every case.
    ''' </summary>
    Public Sub Mk_Dt_WithIdx(ByRef workTable As System.Data.DataTable, ByVal H_Ans As H_Anser, ByVal Idx As Integer, ByVal opeFlg As Integer)
        On Error GoTo ErrorHandler

        Dim newRow As System.Data.DataRow
        newRow = workTable.NewRow()

        Make_Row_Data(newRow, H_Ans)

        Select Case opeFlg
            Case 1
                workTable.Rows.InsertAt(newRow, Idx)
            Case 5
                ' Inserting first pushes the old row to Idx + 1, which is then removed, so the
                ' replacement keeps the old row's position.
                workTable.Rows.InsertAt(newRow, Idx)
                workTable.Rows.RemoveAt(Idx + 1)
        End Select
        workTable.AcceptChanges()
Exit_ErrorHandler:
        Exit Sub
ErrorHandler:
        MsgBox("Error Mk_Dt_WithIdx(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Sub
    ''' <summary>
    ''' Moves row MvIdx by inserting a copy at RvIdx and deleting the original. After the insert the
    ''' original keeps index MvIdx when it lay before RvIdx, else it has shifted to MvIdx + 1.
    ''' Example: MvIdx 4, RvIdx 1 puts the copy at 1 and deletes index 5, so the row ends at 1;
    ''' MvIdx 1, RvIdx 4 puts the copy at 4 and deletes index 1, so it ends at 3.
    ''' </summary>
    Public Sub Wktbl_Chg_FmTo(ByVal workTable As System.Data.DataTable, ByVal MvIdx As Integer, ByVal RvIdx As Integer)
        On Error GoTo ErrorHandler

        Dim Move_D As New H_Anser

        Get_Row_Data(workTable.Rows(MvIdx), Move_D)

        Mk_Dt_WithIdx(workTable, Move_D, RvIdx, 1)
        If MvIdx < RvIdx Then
            workTable.Rows(MvIdx).Delete()
        Else
            workTable.Rows(MvIdx + 1).Delete()
        End If
        ' Delete only marks the row; AcceptChanges removes it from Rows, so positional indexes are
        ' continuous again.
        workTable.AcceptChanges()
Exit_ErrorHandler:
        Exit Sub
ErrorHandler:
        MsgBox("Error Wktbl_Chg_FmTo(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Sub
    ''' <summary>
    ''' Writes every H_Anser field into workRow by column name, formatting lengths, S and area with
    ''' the pattern MakeFormatPattern builds from XlsSettings.桁数. The values assigned to Get_S and
    ''' Get_H_Ans are ignored by their setters, which recompute from H_length, and S must be set
    ''' first because the area setter reads it. Example: sides 3, 4, 5 give S = 6 and area
    ''' √(6·3·2·1) = 6.
    ''' </summary>
    Public Sub Make_Row_Data(ByVal workRow As System.Data.DataRow, ByVal H_Ans As H_Anser)
        On Error GoTo ErrorHandler

        Dim TblChr As String = MakeFormatPattern(CInt(XlsSettings.桁数))
        Dim Ex_ANS As H_Anser = H_Ans

        workRow("ID") = Ex_ANS.ID
        workRow("測点") = Ex_ANS.ID_Name
        workRow("辺長1") = Format(Ex_ANS.H_length(0), TblChr)
        workRow("辺長2") = Format(Ex_ANS.H_length(1), TblChr)
        workRow("辺長3") = Format(Ex_ANS.H_length(2), TblChr)
        Ex_ANS.Get_S() = 0
        workRow("S") = Format(Ex_ANS.Get_S(), TblChr)
        Ex_ANS.Get_H_Ans() = 0
        workRow("面積") = Format(Ex_ANS.Get_H_Ans, TblChr)
        workRow("P1") = Ex_ANS.H_Sten(0).sten
        workRow("P1x") = Ex_ANS.H_Sten(0).x
        workRow("P1y") = Ex_ANS.H_Sten(0).y
        workRow("P1z") = Ex_ANS.H_Sten(0).z
        workRow("P2") = Ex_ANS.H_Sten(1).sten
        workRow("P2x") = Ex_ANS.H_Sten(1).x
        workRow("P2y") = Ex_ANS.H_Sten(1).y
        workRow("P2z") = Ex_ANS.H_Sten(1).z
        workRow("P3") = Ex_ANS.H_Sten(2).sten
        workRow("P3x") = Ex_ANS.H_Sten(2).x
        workRow("P3y") = Ex_ANS.H_Sten(2).y
        workRow("P3z") = Ex_ANS.H_Sten(2).z
        ' CADDB stores whatever group id the caller placed in CadDbId; GetTbl_CAD_Wrt fills it
        ' from Ret_Grp_DB.
        workRow("CADDB") = Ex_ANS.CadDbId

        ' Only the local reference is cleared; the caller's object stays as it is.
        Ex_ANS = Nothing
Exit_ErrorHandler:
        Exit Sub
ErrorHandler:
        MsgBox("Error Make_Row_Data(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Sub
    ''' <summary>
    ''' Reverse of Make_Row_Data: fills an already created H_Anser by column position, so the object
    ''' and its arrays must exist. Only name, x, y and z of each vertex are assigned, so ctrl fields
    ''' keep whatever the reused object held from an earlier row.
    ''' </summary>
    Public Sub Get_Row_Data(ByVal workRow As System.Data.DataRow, ByRef Get_H_ans As H_Anser)
        '行からデータを取得
        On Error GoTo ErrorHandler
        Dim TblChr As String = MakeFormatPattern(CInt(XlsSettings.桁数))

        Dim SetRow As System.Data.DataRow = workRow

        Get_H_ans.ID = SetRow.ItemArray(0)
        Get_H_ans.ID_Name = SetRow.ItemArray(1)
        ' The lengths are parsed from the stored formatted strings, so they carry only the
        ' precision written by Make_Row_Data.
        Get_H_ans.H_length(0) = Double.Parse(SetRow.ItemArray(2))
        Get_H_ans.H_length(1) = Double.Parse(SetRow.ItemArray(3))
        Get_H_ans.H_length(2) = Double.Parse(SetRow.ItemArray(4))
        ' Assigning 0 runs the setters, recomputing S and then the area from the lengths just
        ' parsed; the stored S and 面積 strings are not read back.
        Get_H_ans.Get_S() = 0
        Get_H_ans.Get_H_Ans() = 0
        Get_H_ans.H_Sten(0).sten = SetRow.ItemArray(7)
        Get_H_ans.H_Sten(0).x = SetRow.ItemArray(8)
        Get_H_ans.H_Sten(0).y = SetRow.ItemArray(9)
        Get_H_ans.H_Sten(0).z = SetRow.ItemArray(10)
        Get_H_ans.H_Sten(1).sten = SetRow.ItemArray(11)
        Get_H_ans.H_Sten(1).x = SetRow.ItemArray(12)
        Get_H_ans.H_Sten(1).y = SetRow.ItemArray(13)
        Get_H_ans.H_Sten(1).z = SetRow.ItemArray(14)
        Get_H_ans.H_Sten(2).sten = SetRow.ItemArray(15)
        Get_H_ans.H_Sten(2).x = SetRow.ItemArray(16)
        Get_H_ans.H_Sten(2).y = SetRow.ItemArray(17)
        Get_H_ans.H_Sten(2).z = SetRow.ItemArray(18)
        Get_H_ans.CadDbId = SetRow.ItemArray(19)

        SetRow = Nothing
Exit_ErrorHandler:
        Exit Sub
ErrorHandler:
        MsgBox("Error Get_Row_Data(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Sub
    ''' <summary>
    ''' Adds workTable to Gri_Dt_Set and binds C_Dtgrid to the member "H_Table", so the table's
    ''' TableName must be "H_Table" for both the binding and the style below to apply. A DataTable
    ''' can belong to only one DataSet, so a second call with the same table throws, and the handler
    ''' reports it.
    ''' </summary>
    Public Sub Gri_Pro_Set(ByVal C_Dtgrid As System.Windows.Forms.DataGrid, ByVal Gri_Dt_Set As System.Data.DataSet, ByVal workTable As System.Data.DataTable)
        On Error GoTo ErrorHandler

        Gri_Dt_Set.Tables.Add(workTable)
        C_Dtgrid.SetDataBinding(Gri_Dt_Set, "H_Table")



        Dim TableStyle As New System.Windows.Forms.DataGridTableStyle()
        Dim column1 As System.Windows.Forms.DataGridTextBoxColumn
        Dim column2 As System.Windows.Forms.DataGridTextBoxColumn
        Dim column3 As System.Windows.Forms.DataGridTextBoxColumn
        Dim column4 As System.Windows.Forms.DataGridTextBoxColumn
        Dim column5 As System.Windows.Forms.DataGridTextBoxColumn
        Dim column6 As System.Windows.Forms.DataGridTextBoxColumn
        Dim column7 As System.Windows.Forms.DataGridTextBoxColumn
        Dim column8 As System.Windows.Forms.DataGridTextBoxColumn
        Dim column9 As System.Windows.Forms.DataGridTextBoxColumn

        ' The style lists nine read-only columns with sorting off; ID, the coordinate columns and
        ' CADDB are not in it, so the grid does not show them.
        TableStyle.MappingName = "H_Table"
        TableStyle.AllowSorting = False
        TableStyle.ReadOnly = True
        '測点
        column2 = New System.Windows.Forms.DataGridTextBoxColumn()
        column2.MappingName = "測点"
        column2.HeaderText = "測点"
        column2.Width = 30
        column2.ReadOnly = True
        column2.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(column2)
        '辺長1
        column3 = New System.Windows.Forms.DataGridTextBoxColumn()
        column3.MappingName = "辺長1"
        column3.HeaderText = "辺長1"
        column3.Width = 50
        column3.ReadOnly = True
        column3.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(column3)
        '辺長2
        column4 = New System.Windows.Forms.DataGridTextBoxColumn()
        column4.MappingName = "辺長2"
        column4.HeaderText = "辺長2"
        column4.Width = 50
        column4.ReadOnly = True
        column4.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(column4)
        '辺長3
        column5 = New System.Windows.Forms.DataGridTextBoxColumn()
        column5.MappingName = "辺長3"
        column5.HeaderText = "辺長3"
        column5.Width = 50
        column5.ReadOnly = True
        column5.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(column5)
        'S
        column6 = New System.Windows.Forms.DataGridTextBoxColumn()
        column6.MappingName = "S"
        column6.HeaderText = "S"
        column6.Width = 50
        column6.ReadOnly = True
        column6.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(column6)
        '面積
        column7 = New System.Windows.Forms.DataGridTextBoxColumn()
        column7.MappingName = "面積"
        column7.HeaderText = "面積"
        column7.Width = 60
        column7.ReadOnly = True
        column7.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(column7)
        'P1
        column8 = New System.Windows.Forms.DataGridTextBoxColumn()
        column8.MappingName = "P1"
        column8.HeaderText = "P1"
        column8.Width = 60
        column8.ReadOnly = True
        column8.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(column8)
        'P2
        column9 = New System.Windows.Forms.DataGridTextBoxColumn()
        column9.MappingName = "P2"
        column9.HeaderText = "P2"
        column9.Width = 60
        column9.ReadOnly = True
        column9.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(column9)
        'P3
        column1 = New System.Windows.Forms.DataGridTextBoxColumn()
        column1.MappingName = "P3"
        column1.HeaderText = "P3"
        column1.Width = 60
        column1.ReadOnly = True
        column1.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(column1)


        C_Dtgrid.TableStyles.Add(TableStyle)
Exit_ErrorHandler:
        Exit Sub
ErrorHandler:
        MsgBox("Error Gri_Pro_Set(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Sub
    ''' <summary>
    ''' Returns a new three-element array with name, x, y and z of P1 to P3 of row GetIdx, read at
    ''' offsets 7 + i*4 to 10 + i*4; ctrl fields keep default values. An out-of-range GetIdx is
    ''' reported and the function returns Nothing.
    ''' </summary>
    Public Function WrkTbl_to_PP(ByVal workTable As System.Data.DataTable, ByVal GetIdx As Integer) As Point3D()
        '作業用テーブルをデータテーブルに変換
        On Error GoTo ErrorHandler

        Dim i As Integer
        Dim worker(2) As Point3D

        For i = 0 To 2
            With worker(i)
                .sten = workTable.Rows(GetIdx).ItemArray(7 + (i * 4))
                .x = workTable.Rows(GetIdx).ItemArray(8 + (i * 4))
                .y = workTable.Rows(GetIdx).ItemArray(9 + (i * 4))
                .z = workTable.Rows(GetIdx).ItemArray(10 + (i * 4))
            End With
        Next
        Return worker
Exit_ErrorHandler:
        Exit Function
ErrorHandler:
        MsgBox("Error WrkTbl_to_PP(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Function
    ''' <summary>
    ''' For each row, stores the three original vertices in Tra_tmp_Tbl(row)(0) and their
    ''' coordinates in a local frame in Tra_tmp_Tbl(row)(1), then returns the Z angle found for row
    ''' 0. Tra_tmp_Tbl must already hold, for every row, two inner arrays of three points. An empty
    ''' table returns 0.
    ''' </summary>
    Public Function Make_Local_Tra(ByVal INTbl As System.Data.DataTable, ByVal Tra_tmp_Tbl As Point3D()()()) As Double
        Dim Tbl_Cnt, cnt1 As Integer
        Dim Retdata() As Point3D
        Dim To_Tra_Data As H_Anser = New H_Anser
        Dim workpoint(1) As Point3D
        Dim ZL_Data As Point3D = Nothing
        Dim angZ As Double
        Dim retAng_X, retAng_Y As Double
        Dim First_Angz As Double = Nothing

        ZL_Data.x = 0
        ZL_Data.y = 0
        ZL_Data.z = 1

        Tbl_Cnt = INTbl.Rows.Count

        Try
            ReDim Retdata(2)
            For cnt1 = 0 To Tbl_Cnt - 1

                ' Retdata(0) is reset through XYZ_Clear on each pass and serves as the base point
                ' of the local frame; the rotations below are taken about it.
                XYZ_Clear(Retdata, 0)
                'データの３つの座標を変換
                Get_Row_Data(INTbl.Rows(cnt1), To_Tra_Data)
                Tra_tmp_Tbl(cnt1)(0)(0) = To_Tra_Data.H_Sten(0)
                Tra_tmp_Tbl(cnt1)(0)(1) = To_Tra_Data.H_Sten(1)
                Tra_tmp_Tbl(cnt1)(0)(2) = To_Tra_Data.H_Sten(2)

                '計算をし易くする為に１と２の座標をZ軸回転して、Y軸を０にする
                angZ = CalcAngleXY(cal_del(Tra_tmp_Tbl(cnt1)(0)(1), Tra_tmp_Tbl(cnt1)(0)(0)))
                ' Only row 0's angle is kept for the return value; the other rows' angles are used
                ' only inside this loop.
                If cnt1 = 0 Then
                    First_Angz = angZ
                End If
                workpoint(0) = Cal_Zzrte(Tra_tmp_Tbl(cnt1)(0)(0), Tra_tmp_Tbl(cnt1)(0)(1), angZ)
                'y
                retAng_X = -CalcAngleXZ(workpoint(0))
                Retdata(1) = RotateAboutYBack(Retdata(0), workpoint(0), retAng_X)
                '3つめの座標
                workpoint(0) = Cal_Zzrte(Tra_tmp_Tbl(cnt1)(0)(0), Tra_tmp_Tbl(cnt1)(0)(2), angZ)
                workpoint(1) = RotateAboutYBack(Retdata(0), workpoint(0), retAng_X)
                'x軸回転
                retAng_Y = CalcAngleYZ(workpoint(1))
                ' The +Z unit vector ZL_Data is turned about X by retAng_Y as a test; if it ends
                ' with negative z, π is added before P3 is turned with the final angle.
                Retdata(2) = Cal_Xxrte(Retdata(0), ZL_Data, retAng_Y)
                If Retdata(2).z < 0 Then
                    retAng_Y += Math.PI
                End If
                Retdata(2) = Cal_Xxrte(Retdata(0), workpoint(1), retAng_Y)

                ' Slot (1) receives the local coordinates that Make_Tra_1 measures distances on
                ' and Make_Tra_2 turns as offsets.
                Tra_tmp_Tbl(cnt1)(1)(0) = Retdata(0)
                Tra_tmp_Tbl(cnt1)(1)(1) = Retdata(1)
                Tra_tmp_Tbl(cnt1)(1)(2) = Retdata(2)
            Next
        Catch ex As Exception
            MsgBox(ex.Message + " Make_Rocal_Tra(ﾍﾛﾝﾌｫｰﾑ部品)")

        End Try
        To_Tra_Data.Dispose()
        Return First_Angz
    End Function
    ''' <summary>
    ''' Writes placed coordinates for every row into Tra_tmp_Tbl(row)(0). Row 0 is placed at its
    ''' local coordinates; each later row attaches only to rows before it, so row order decides the
    ''' layout. Vertices shared with earlier rows are copied from their placed positions and marked
    ''' ctrl3 = 9, and the rest are computed by Make_Tra_1 or Make_Tra_2 depending on how many were
    ''' shared.
    ''' </summary>
    Public Sub Conv_Local_to_ABS(ByVal INTbl As System.Data.DataTable, ByVal Tra_tmp_Tbl As Point3D()()())
        Dim Ex_Data As H_Anser = New H_Anser
        Dim In_Data As H_Anser = New H_Anser
        Dim rows_MAX As Integer = INTbl.Rows.Count
        Dim RowIdx, idxData, UseTblIdx As Integer
        Dim Ans_Idx() As Integer
        Dim itbl() As Point3D
        Dim First_Tra() As Point3D
        Dim Use_Sting_Pos, LOOP1 As Integer
        Dim Use_Tra_Idx As Integer

        Try
            ReDim itbl(2)
            ReDim First_Tra(2)
            '１回目の配置
            First_Tra(0) = XYZ_Copy(Tra_tmp_Tbl(0)(1)(0))
            First_Tra(1) = XYZ_Copy(Tra_tmp_Tbl(0)(1)(1))
            First_Tra(2) = XYZ_Copy(Tra_tmp_Tbl(0)(1)(2))
            ' Only x, y and z are taken from the local frame, so row 0's points keep their names
            ' and other fields.
            XYZ_Parts_Copy(First_Tra(0), Tra_tmp_Tbl(0)(0)(0), "xyz")
            XYZ_Parts_Copy(First_Tra(1), Tra_tmp_Tbl(0)(0)(1), "xyz")
            XYZ_Parts_Copy(First_Tra(2), Tra_tmp_Tbl(0)(0)(2), "xyz")

            '２回目以降の変換
            For RowIdx = 1 To rows_MAX - 1
                ' All three vertices start as unplaced (-9); a vertex becomes 9 only when it
                ' matches a vertex of an earlier row.
                Tra_tmp_Tbl(RowIdx)(0)(0).ctrl3 = -9
                Tra_tmp_Tbl(RowIdx)(0)(1).ctrl3 = -9
                Tra_tmp_Tbl(RowIdx)(0)(2).ctrl3 = -9
                '対象データ取得
                Get_Row_Data(INTbl.Rows(RowIdx), Ex_Data)

                itbl(0) = Ex_Data.H_Sten(0)
                itbl(1) = Ex_Data.H_Sten(1)
                itbl(2) = Ex_Data.H_Sten(2)

                ' Ans_Idx starts as a single -9 entry; the first match overwrites it and each
                ' further match grows the array by one, so it lists one earlier-row index per
                ' match, repeats included.
                ReDim Ans_Idx(0)
                Ans_Idx(0) = -9

                For idxData = 0 To RowIdx - 1
                    'データを取ってくる
                    Get_Row_Data(INTbl.Rows(idxData), In_Data)
                    '同じ空席をもつかをチェック
                    If FindMatchingPoint(itbl(0), In_Data.H_Sten, UseTblIdx) Then
                        '同座標の場所にデータをコピー
                        Tra_tmp_Tbl(RowIdx)(0)(0) = XYZ_Copy(Tra_tmp_Tbl(idxData)(0)(UseTblIdx))
                        Tra_tmp_Tbl(RowIdx)(0)(0).ctrl3 = 9
                        If Ans_Idx(0) <> -9 Then
                            ReDim Preserve Ans_Idx(Ans_Idx.Length)
                        End If
                        Ans_Idx(Ans_Idx.Length - 1) = idxData
                    End If
                    If FindMatchingPoint(itbl(1), In_Data.H_Sten, UseTblIdx) Then
                        '同座標の場所にデータをコピー
                        Tra_tmp_Tbl(RowIdx)(0)(1) = XYZ_Copy(Tra_tmp_Tbl(idxData)(0)(UseTblIdx))
                        Tra_tmp_Tbl(RowIdx)(0)(1).ctrl3 = 9
                        If Ans_Idx(0) <> -9 Then
                            ReDim Preserve Ans_Idx(Ans_Idx.Length)
                        End If
                        Ans_Idx(Ans_Idx.Length - 1) = idxData
                    End If
                    If FindMatchingPoint(itbl(2), In_Data.H_Sten, UseTblIdx) Then
                        '同座標の場所にデータをコピー
                        Tra_tmp_Tbl(RowIdx)(0)(2) = XYZ_Copy(Tra_tmp_Tbl(idxData)(0)(UseTblIdx))
                        Tra_tmp_Tbl(RowIdx)(0)(2).ctrl3 = 9
                        If Ans_Idx(0) <> -9 Then
                            ReDim Preserve Ans_Idx(Ans_Idx.Length)
                        End If
                        Ans_Idx(Ans_Idx.Length - 1) = idxData
                    End If
                Next
                '一致ＰＣＳの数をカウントする
                Use_Sting_Pos = 0
                For LOOP1 = 0 To 2
                    If Tra_tmp_Tbl(RowIdx)(0)(LOOP1).ctrl3 = 9 Then
                        Use_Sting_Pos = Use_Sting_Pos + 1
                    End If
                Next
                ' Use_ID_JG picks the earlier row to align with: the first index listed more than
                ' once, which is a row sharing two or more vertices, otherwise the last one
                ' listed. With no matches it returns -9, and only case 0 runs then, which does not
                ' use it.
                Use_Tra_Idx = Use_ID_JG(Ans_Idx)
                ' With two shared vertices the third is found from side lengths; with one or
                ' three, the local triangle is turned about a shared vertex by Make_Tra_2.
                Select Case Use_Sting_Pos
                    Case 3
                        Make_Tra_2(INTbl, Tra_tmp_Tbl(Use_Tra_Idx)(0), Tra_tmp_Tbl(RowIdx), RowIdx)
                    Case 2
                        Make_Tra_1(Tra_tmp_Tbl(Use_Tra_Idx)(0), Tra_tmp_Tbl(RowIdx))
                    Case 1
                        Make_Tra_2(INTbl, Tra_tmp_Tbl(Use_Tra_Idx)(0), Tra_tmp_Tbl(RowIdx), RowIdx)
                    Case 0
                        '最も近い座標を求める
                        Dim NP_Idx(1) As Integer
                        Dim L_Tra_Idx As Integer
                        Dim H_T_L_Data()() As Point3D
                        ' Get_NearP_Tra returns the earlier row holding the vertex nearest this
                        ' row's P1, and NP_Idx gives that vertex and a second one from the same
                        ' row.
                        L_Tra_Idx = Get_NearP_Tra(INTbl, RowIdx, NP_Idx)

                        ReDim H_T_L_Data(1)
                        ReDim H_T_L_Data(0)(2)
                        ReDim H_T_L_Data(1)(2)
                        '一列目を作る
                        Get_Row_Data(INTbl.Rows(RowIdx), Ex_Data)
                        H_T_L_Data(0)(0) = XYZ_Copy(Ex_Data.H_Sten(0))
                        H_T_L_Data(0)(1) = XYZ_Copy(Tra_tmp_Tbl(L_Tra_Idx)(0)(NP_Idx(0)))
                        H_T_L_Data(0)(1).ctrl3 = 9
                        H_T_L_Data(0)(2) = XYZ_Copy(Tra_tmp_Tbl(L_Tra_Idx)(0)(NP_Idx(1)))
                        H_T_L_Data(0)(2).ctrl3 = 9
                        '２列目を作る
                        Get_Row_Data(INTbl.Rows(RowIdx), Ex_Data)
                        H_T_L_Data(1)(0) = XYZ_Copy(Ex_Data.H_Sten(0))
                        Get_Row_Data(INTbl.Rows(L_Tra_Idx), Ex_Data)
                        H_T_L_Data(1)(1) = XYZ_Copy(Ex_Data.H_Sten(NP_Idx(0)))
                        H_T_L_Data(1)(2) = XYZ_Copy(Ex_Data.H_Sten(NP_Idx(1)))
                        '２列目回転
                        '１ラインの場合
                        Make_Tra_1(Tra_tmp_Tbl(L_Tra_Idx)(0), H_T_L_Data)
                        ' P1 is marked placed before the copy so Make_Tra_2 below can anchor on it
                        ' and position P2 and P3 from the local offsets.
                        H_T_L_Data(0)(0).ctrl3 = 9
                        '１列目を代入
                        Tra_tmp_Tbl(RowIdx)(0)(0) = XYZ_Copy(H_T_L_Data(0)(0))
                        '３列目の設定
                        Make_Tra_2(INTbl, Tra_tmp_Tbl(L_Tra_Idx)(0), Tra_tmp_Tbl(RowIdx), RowIdx)
                End Select
            Next
        Catch ex As Exception
            MsgBox(ex.Message + " Conv_Rocal_to_ABS(ﾍﾛﾝﾌｫｰﾑ部品)")
        End Try
        In_Data.Dispose()
        Ex_Data.Dispose()

    End Sub
    ''' <summary>
    ''' Finds the vertex, among rows 0 to ID - 1, nearest to row ID's P1 (tmpData), and a second
    ''' vertex from the same row. It returns that row index and writes both vertex indexes into
    ''' NPTbl, which needs two slots.
    ''' </summary>
    Public Function Get_NearP_Tra(ByVal INTbl As System.Data.DataTable, ByVal ID As Integer, ByRef NPTbl As Integer()) As Integer
        Dim idIdx, idIdx2 As Integer
        Dim H_Ans As H_Anser = New H_Anser
        Dim tmpData As Point3D
        Dim idLng, MinLng As Double

        Try
            Dim MAX_idx(3) As Integer
            Get_Row_Data(INTbl.Rows(ID), H_Ans)
            tmpData = XYZ_Copy(H_Ans.H_Sten(0))
            For idIdx = 0 To ID - 1
                Get_Row_Data(INTbl.Rows(idIdx), H_Ans)
                For idIdx2 = 0 To 2
                    idLng = cal_lng(tmpData, H_Ans.H_Sten(idIdx2), False)
                    ' And binds tighter than Or, so the first candidate (row 0, vertex 0) always
                    ' seeds MinLng even at zero distance; after that only nonzero distances not
                    ' above the current minimum replace it, so on ties the last one scanned wins.
                    If idLng <= MinLng And idLng <> 0 Or idIdx = 0 And idIdx2 = 0 Then
                        MinLng = idLng
                        MAX_idx(0) = idIdx
                        MAX_idx(1) = idIdx2
                    End If
                Next
            Next
            Get_Row_Data(INTbl.Rows(MAX_idx(0)), H_Ans)
            ' Of the other two vertices of the chosen row, the one closer to tmpData becomes the
            ' second choice and the farther one the fallback.
            Select Case MAX_idx(1)
                Case 0
                    If cal_lng(tmpData, H_Ans.H_Sten(1), True) <= cal_lng(tmpData, H_Ans.H_Sten(2), True) Then
                        MAX_idx(2) = 1
                        MAX_idx(3) = 2
                    Else
                        MAX_idx(2) = 2
                        MAX_idx(3) = 1
                    End If
                Case 1
                    If cal_lng(tmpData, H_Ans.H_Sten(2), True) <= cal_lng(tmpData, H_Ans.H_Sten(0), True) Then
                        MAX_idx(2) = 2
                        MAX_idx(3) = 0
                    Else
                        MAX_idx(2) = 0
                        MAX_idx(3) = 2
                    End If
                Case 2
                    If cal_lng(tmpData, H_Ans.H_Sten(0), True) <= cal_lng(tmpData, H_Ans.H_Sten(1), True) Then
                        MAX_idx(2) = 0
                        MAX_idx(3) = 1
                    Else
                        MAX_idx(2) = 1
                        MAX_idx(3) = 0
                    End If
            End Select
            ' If tmpData, the nearest vertex and the second choice lie on one line, the fallback
            ' vertex is used instead.
            If ArePointsCollinear(tmpData, H_Ans.H_Sten(MAX_idx(1)), H_Ans.H_Sten(MAX_idx(2))) Then
                MAX_idx(2) = MAX_idx(3)
            End If
            ' With ID = 0 the search loop is empty, so row 0 and vertex 0 are returned with the
            ' closer of vertices 1 and 2.
            Get_NearP_Tra = MAX_idx(0)
            NPTbl(0) = MAX_idx(1)
            NPTbl(1) = MAX_idx(2)
        Catch ex As Exception
            MsgBox(ex.Message + " Get_NearP_Tra(ﾍﾛﾝﾌｫｰﾑ部品)")
        End Try
        H_Ans.Dispose()
    End Function
    ''' <summary>
    ''' Returns the first value in idTbl that appears again later in the array, or the last value
    ''' when none repeats. Examples: {2, 5, 2} gives 2, {3, 4} gives 4, {7} gives 7. An empty array
    ''' raises an error inside the Try, which is reported, and the result stays 0.
    ''' </summary>
    Function Use_ID_JG(ByVal idTbl() As Integer) As Integer
        Dim tlb_Len, idIdx, idIdx2 As Integer
        Dim Base_Idx As Integer

        Try
            tlb_Len = idTbl.Length
            If tlb_Len = 1 Then
                Use_ID_JG = idTbl(0)
                Exit Function
            End If
            For idIdx = 0 To tlb_Len - 2
                '基準データ
                Base_Idx = idTbl(idIdx)
                For idIdx2 = idIdx + 1 To tlb_Len - 1
                    If Base_Idx = idTbl(idIdx2) Then
                        Use_ID_JG = Base_Idx
                        Exit Function
                    End If
                Next
            Next
            Use_ID_JG = idTbl(tlb_Len - 1)

        Catch ex As Exception
            MsgBox(ex.Message + " Use_ID_JG(ﾍﾛﾝﾌｫｰﾑ部品)")
        End Try

    End Function
    ''' <summary>
    ''' Replaces every point of Tra_tmp_Tbl(row)(0) with the result of cal_Zrote, using the point
    ''' read from DownPoint through cdget_xldat and ToPoint3D as first argument and angZ as the
    ''' angle. The same centre and angle apply to every vertex of every row; slot (1) is left as it
    ''' is.
    ''' </summary>
    Public Sub Conv_LBtn_Tbl(ByRef Tra_tmp_Tbl As Point3D()()(), ByVal DownPoint As zwDrawCAD.DPoint, ByVal angZ As Double, ByVal ShtIdx As Integer)
        Dim Z_ABT() As Point3D
        Dim H_Data As H_Anser = New H_Anser
        Dim MAX_IDX, IDX_Pos As Integer
        Dim spacsvdt As spacsv
        Dim zerol As Point3D

        MAX_IDX = Tra_tmp_Tbl.Length
        spacsvdt = cdget_xldat(DownPoint, ShtIdx)
        zerol = ToPoint3D(spacsvdt)
        ReDim Z_ABT(2)
        Try

            For IDX_Pos = 0 To MAX_IDX - 1
                Z_ABT(0) = cal_Zrote(zerol, Tra_tmp_Tbl(IDX_Pos)(0)(0), angZ)
                Z_ABT(1) = cal_Zrote(zerol, Tra_tmp_Tbl(IDX_Pos)(0)(1), angZ)
                Z_ABT(2) = cal_Zrote(zerol, Tra_tmp_Tbl(IDX_Pos)(0)(2), angZ)

                Tra_tmp_Tbl(IDX_Pos)(0)(0) = XYZ_Copy(Z_ABT(0))
                Tra_tmp_Tbl(IDX_Pos)(0)(1) = XYZ_Copy(Z_ABT(1))
                Tra_tmp_Tbl(IDX_Pos)(0)(2) = XYZ_Copy(Z_ABT(2))
            Next
        Catch ex As Exception
            MsgBox(ex.Message + "  Conv_LBtn_Tbl(ﾍﾛﾝﾌｫｰﾑ部品)")
        End Try

    End Sub
    ''' <summary>
    ''' Copies each INTbl row into LocalTable with its vertices replaced by TRA_Tbl(row)(0); ID,
    ''' name and lengths are kept, so S and area are still computed from the original lengths. The
    ''' loop runs over TRA_Tbl's length, so INTbl needs at least that many rows, and LocalTable must
    ''' already have the make_table columns.
    ''' </summary>
    Public Sub Make_Local_TraTable(ByVal INTbl As System.Data.DataTable, ByRef LocalTable As System.Data.DataTable, ByVal TRA_Tbl As Point3D()()())
        Dim Ex_Data As H_Anser = New H_Anser
        Dim idIDX, idx_max As Integer
        Try
            idx_max = TRA_Tbl.Length
            For idIDX = 0 To idx_max - 1
                Get_Row_Data(INTbl.Rows(idIDX), Ex_Data)
                Ex_Data.H_Sten(0) = XYZ_Copy(TRA_Tbl(idIDX)(0)(0))
                Ex_Data.H_Sten(1) = XYZ_Copy(TRA_Tbl(idIDX)(0)(1))
                Ex_Data.H_Sten(2) = XYZ_Copy(TRA_Tbl(idIDX)(0)(2))
                ' make_data copies Ex_Data into a new row at once, so reusing the one object for
                ' every row carries nothing into the table from earlier rows.
                make_data(LocalTable, Ex_Data)
            Next
        Catch ex As Exception
            MsgBox(ex.Message + "  Make_Local_TraTable(ﾍﾛﾝﾌｫｰﾑ部品)")
        End Try
        Ex_Data.Dispose()
    End Sub
    ''' <summary>
    ''' Finds the missing vertex of IN_Tbl(0) from the two marked 9, using as radii their distances
    ''' to the missing vertex in IN_Tbl(1). Pairs are checked in the order (0,1), (1,2), (2,0), so
    ''' when all three are marked the first branch wins and vertex 2 is recomputed. When the circles
    ''' do not meet, IN_Tbl is left unchanged.
    ''' </summary>
    Public Sub Make_Tra_1(ByVal JG_Tra As Point3D(), ByRef IN_Tbl As Point3D()())
        '****************************************
        '   作成目的 データから３つめのデータを求める
        '****************************************
        Dim Calc_Data()() As Point3D
        Dim H_Sing_Dou As Integer
        Dim Tmp0 As Integer
        ReDim Calc_Data(2)
        ReDim Calc_Data(0)(0)
        ReDim Calc_Data(1)(0)
        ' Slots 0 and 1 each hold one circle centre with its radius in r; slot 2 is replaced by
        ' Calc_3_With_2L with its two candidates.
        ReDim Calc_Data(2)(1)

        Try
            '初期データ取得
            If IN_Tbl(0)(0).ctrl3 = 9 And IN_Tbl(0)(1).ctrl3 = 9 Then
                ' Tmp0 is the index of the vertex to compute, the one outside the marked pair.
                Tmp0 = 2
                Calc_Data(0)(0) = IN_Tbl(0)(0)
                Calc_Data(0)(0).r = cal_lng(IN_Tbl(1)(0), IN_Tbl(1)(2), True)
                Calc_Data(1)(0) = IN_Tbl(0)(1)
                Calc_Data(1)(0).r = cal_lng(IN_Tbl(1)(1), IN_Tbl(1)(2), True)

            ElseIf IN_Tbl(0)(1).ctrl3 = 9 And IN_Tbl(0)(2).ctrl3 = 9 Then
                Tmp0 = 0
                Calc_Data(0)(0) = IN_Tbl(0)(1)
                Calc_Data(0)(0).r = cal_lng(IN_Tbl(1)(1), IN_Tbl(1)(0), True)
                Calc_Data(1)(0) = IN_Tbl(0)(2)
                Calc_Data(1)(0).r = cal_lng(IN_Tbl(1)(2), IN_Tbl(1)(0), True)

            ElseIf IN_Tbl(0)(2).ctrl3 = 9 And IN_Tbl(0)(0).ctrl3 = 9 Then
                Tmp0 = 1
                Calc_Data(0)(0) = IN_Tbl(0)(2)
                Calc_Data(0)(0).r = cal_lng(IN_Tbl(1)(2), IN_Tbl(1)(1), True)
                Calc_Data(1)(0) = IN_Tbl(0)(0)
                Calc_Data(1)(0).r = cal_lng(IN_Tbl(1)(0), IN_Tbl(1)(1), True)
            End If
            If Calc_3_With_2L(Calc_Data) = 9 Then
                ' Dir_Jg_with_XYZ returns 0 or 1 to pick a candidate by the side test against
                ' JG_Tra; only x, y and z are written into IN_Tbl(0)(Tmp0), so its name stays.
                H_Sing_Dou = Dir_Jg_with_XYZ(JG_Tra, Calc_Data)
                XYZ_Parts_Copy(Calc_Data(2)(H_Sing_Dou), IN_Tbl(0)(Tmp0), "xyz")
            End If
        Catch ex As Exception
            MsgBox(ex.Message + "  Make_Tra_1(ﾍﾛﾝﾌｫｰﾑ部品)")
        End Try

    End Sub
    ''' <summary>
    ''' Places IN_Tra(0) by turning the local triangle IN_Tra(1) about the first vertex marked 9,
    ''' checked in the order 0, 1, 2. The turn is angID - ang0, the difference between the original
    ''' XY directions of P1→P2 in row ID and in row 0; example: 30° in row 0 and 75° in row ID gives
    ''' a 45° turn. Only x, y and z are written back, so names and flags stay.
    ''' </summary>
    Public Sub Make_Tra_2(ByVal INTbl As System.Data.DataTable, ByVal JG_Tra As Point3D(), ByRef IN_Tra As Point3D()(), ByVal ID As Integer)
        'Z軸回転
        'IN_Traの番号０を基準にして回転
        '回転角度は２つの番号０に対してID番目の元の方向を求めて、回転
        '計算は1番目目を基準としてZ回転
        Dim H_Ans As H_Anser = New H_Anser
        Dim Tmp_Tra(2) As Point3D
        Dim H_Trad(2) As Point3D
        Dim ang0, angID As Double

        Get_Row_Data(INTbl.Rows(0), H_Ans)
        H_Trad = H_Ans.H_Sten
        ang0 = CalcAngleXY(cal_del(H_Ans.H_Sten(1), H_Ans.H_Sten(0)))
        Get_Row_Data(INTbl.Rows(ID), H_Ans)
        H_Trad = H_Ans.H_Sten
        '基準線
        angID = CalcAngleXY(cal_del(H_Ans.H_Sten(1), H_Ans.H_Sten(0)))
        Try
            '0をもつ場所を求めて、その番号に対しての3座標を作成
            'ひとつも必ずある
            If IN_Tra(0)(0).ctrl3 = 9 Then
                Tmp_Tra(0) = IN_Tra(0)(0)
                Tmp_Tra(1) = cal_Zrote(Tmp_Tra(0), IN_Tra(1)(1), angID - ang0)
                Tmp_Tra(2) = cal_Zrote(Tmp_Tra(0), IN_Tra(1)(2), angID - ang0)
            ElseIf IN_Tra(0)(1).ctrl3 = 9 Then
                Tmp_Tra(1) = IN_Tra(0)(1)
                Tmp_Tra(2) = cal_Zrote(Tmp_Tra(1), cal_del(IN_Tra(1)(2), IN_Tra(1)(1)), angID - ang0)
                Tmp_Tra(0) = cal_Zrote(Tmp_Tra(1), cal_del(IN_Tra(1)(0), IN_Tra(1)(1)), angID - ang0)
            ElseIf IN_Tra(0)(2).ctrl3 = 9 Then
                Tmp_Tra(2) = IN_Tra(0)(2)
                Tmp_Tra(0) = cal_Zrote(Tmp_Tra(2), cal_del(IN_Tra(1)(0), IN_Tra(1)(2)), angID - ang0)
                Tmp_Tra(1) = cal_Zrote(Tmp_Tra(2), cal_del(IN_Tra(1)(1), IN_Tra(1)(2)), angID - ang0)
            End If
            XYZ_Parts_Copy(Tmp_Tra(0), IN_Tra(0)(0), "xyz")
            XYZ_Parts_Copy(Tmp_Tra(1), IN_Tra(0)(1), "xyz")
            XYZ_Parts_Copy(Tmp_Tra(2), IN_Tra(0)(2), "xyz")
        Catch ex As Exception
            MsgBox(ex.Message + "  Make_Tra_1(ﾍﾛﾝﾌｫｰﾑ部品)")
        End Try
        H_Ans.Dispose()
    End Sub
    ''' <summary>
    ''' Adds a new last worksheet and fills it with one line per table row: 測点, the three lengths
    ''' rounded to CadParameters.桁数, Excel formulas for S and area, and the P1 to P3 names.
    ''' </summary>
    Public Sub Out_Xls_Sheet(ByVal H_xlapp As Excel.Application, ByVal workTbl As System.Data.DataTable)
        On Error GoTo ErrorHandler

        ' runapp.xldoc = -9 means no sheet is open, and the method returns before touching Excel.
        If runapp.xldoc = -9 Then
            MsgBox("ｴﾗｰ　ｼｰﾄがありません")
            Exit Sub
        End If

        ' Screen updating stays off during the writes and is turned back on at Exit_ErrorHandler,
        ' which both the normal path and the error handler reach.
        H_xlapp.ScreenUpdating = False
        Dim H_xlwst As Excel.Worksheet
        Dim H_xlrng As Excel.Range
        Dim beginnum, idx As Integer
        Dim midashi() As String
        Dim H_Align As Excel.Range


        Dim Num_ext As String
        Dim H_xlshts As Excel.Sheets = H_xlapp.Sheets

        With H_xlshts
            H_xlwst = CType(.Add, Excel.Worksheet)
            H_xlwst.Move(After:=.Item(.Count))
            XL_H_Align(H_xlapp, H_xlwst.Index, "a,g,h,i", Excel.Constants.xlCenter)
            H_Align = H_xlwst.Range("1:1")
            H_Align.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

            ReDim midashi(8)
            midashi(0) = "測点"
            midashi(1) = "辺長1"
            midashi(2) = "辺長2"
            midashi(3) = "辺長3"
            midashi(4) = "S"
            midashi(5) = "面積"
            midashi(6) = "P1"
            midashi(7) = "P2"
            midashi(8) = "P3"
            ' WriteKomokuRow writes the header texts into row 1, so data starts at row 2.
            WriteKomokuRow(H_xlapp, midashi, 1)
            XL_C_Format(H_xlapp, H_xlwst.Index, "b,c,d", "0_ ", CadParameters.桁数)
            ' S and area columns get one more decimal place than the lengths.
            XL_C_Format(H_xlapp, H_xlwst.Index, "e,f", "0_ ", CadParameters.桁数 + 1)


            beginnum = workTbl.Rows.Count
            H_xlrng = H_xlwst.Cells
            For idx = 0 To beginnum - 1
                H_xlrng(idx + 2, 1).value = workTbl.Rows(idx).ItemArray(1)
                ' Lengths are rounded before writing, and S and area are left to Excel formulas
                ' over these rounded cells rather than copied from the table.
                H_xlrng(idx + 2, 2).value = RoundToDecimalPlaces(workTbl.Rows(idx).ItemArray(2), CadParameters.桁数)
                H_xlrng(idx + 2, 3).value = RoundToDecimalPlaces(workTbl.Rows(idx).ItemArray(3), CadParameters.桁数)
                H_xlrng(idx + 2, 4).value = RoundToDecimalPlaces(workTbl.Rows(idx).ItemArray(4), CadParameters.桁数)
                Num_ext = Format(idx + 2, "")
                ' Example, idx 0 with 桁数 2: row 2 gets S = round((B2+C2+D2)/2, 3) and area =
                ' round(SQRT(E2*(E2-B2)*(E2-C2)*(E2-D2)), 3), the same formula as H_Anser.
                H_xlrng(idx + 2, 5).Formula = "= round((B" + Num_ext + " + C" + Num_ext + "+ D" + Num_ext + ") / 2," + Format(CadParameters.桁数 + 1, "") + ")"
                H_xlrng(idx + 2, 6).Formula = "= round(SQRT(E" + Num_ext + "*(E" + Num_ext + "-B" + Num_ext + ")*(E" + Num_ext + "-C" + Num_ext + ")*(E" + Num_ext + "-D" + Num_ext + "))," + Format(CadParameters.桁数 + 1, "") + ")"
                H_xlrng(idx + 2, 7).value = workTbl.Rows(idx).ItemArray(7)
                H_xlrng(idx + 2, 8).value = workTbl.Rows(idx).ItemArray(11)
                H_xlrng(idx + 2, 9).value = workTbl.Rows(idx).ItemArray(15)
            Next
        End With
Exit_ErrorHandler:
        ' Each COM wrapper taken here is released explicitly, in reverse order of acquisition,
        ' also after an error.
        If H_xlrng IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(H_xlrng)
        If H_Align IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(H_Align)
        If H_xlwst IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(H_xlwst)
        If H_xlshts IsNot Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(H_xlshts)
        H_xlapp.ScreenUpdating = True
        Exit Sub
ErrorHandler:
        MsgBox("Error Out_Xls_Sheet(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Sub

    ''' <summary>
    ''' Tests on which side of each edge of the triangle in H_GetP the new point In_Data(0) lies,
    ''' and for each edge it lies beyond writes a new triangle into Out_PPP made of that edge's two
    ''' vertices plus In_Data. Returns -9 when it lies beyond no edge, else 9.
    ''' </summary>
    Public Function H_PPP_Set(ByVal H_GetP As Point3D()(), ByVal In_Data As Point3D(), ByRef Out_PPP As Point3D()()()) As Integer
        '出力座標から戻り座標を作る
        'OUT H_GetPを中点としてデータを割り振る
        On Error GoTo ErrorHandler
        Dim idx As Integer
        Dim H_3Data(2) As Point3D
        Dim H_SP_Data(1) As Point3D
        Dim PPP_Max As Integer = 0

        ' Only the first point of each H_GetP entry is a triangle vertex.
        For idx = 0 To 2
            H_3Data(idx) = H_GetP(idx)(0)
        Next
        ' For edge 0→1, the opposite vertex 2 and the new point are rotated about vertex 0 by the
        ' edge angle, and the sign of their y values is compared.
        H_SP_Data(0) = Cal_Zzrte(H_3Data(0), H_3Data(2), cal_ang(H_3Data(0), H_3Data(1)))
        H_SP_Data(1) = Cal_Zzrte(H_3Data(0), In_Data(0), cal_ang(H_3Data(0), H_3Data(1)))
        ' Opposite signs mean the point is across edge 0-1 from the triangle; In_Data takes slot
        ' 2, the slot of the vertex it replaces. A y of exactly 0 never counts.
        If (H_SP_Data(0).y > 0 And H_SP_Data(1).y < 0) Or (H_SP_Data(0).y < 0 And H_SP_Data(1).y > 0) Then
            Out_PPP(PPP_Max)(0) = H_GetP(0)
            Out_PPP(PPP_Max)(1) = H_GetP(1)
            Out_PPP(PPP_Max)(2) = In_Data
            PPP_Max += 1
        End If
        ' Same test for edge 1-2 with opposite vertex 0, so In_Data goes to slot 0; then edge 2-0
        ' puts it in slot 1.
        H_SP_Data(0) = Cal_Zzrte(H_3Data(1), H_3Data(0), cal_ang(H_3Data(1), H_3Data(2)))
        H_SP_Data(1) = Cal_Zzrte(H_3Data(1), In_Data(0), cal_ang(H_3Data(1), H_3Data(2)))
        If (H_SP_Data(0).y > 0 And H_SP_Data(1).y < 0) Or (H_SP_Data(0).y < 0 And H_SP_Data(1).y > 0) Then
            Out_PPP(PPP_Max)(1) = H_GetP(1)
            Out_PPP(PPP_Max)(2) = H_GetP(2)
            Out_PPP(PPP_Max)(0) = In_Data
            PPP_Max += 1
        End If
        H_SP_Data(0) = Cal_Zzrte(H_3Data(2), H_3Data(1), cal_ang(H_3Data(2), H_3Data(0)))
        H_SP_Data(1) = Cal_Zzrte(H_3Data(2), In_Data(0), cal_ang(H_3Data(2), H_3Data(0)))
        If (H_SP_Data(0).y > 0 And H_SP_Data(1).y < 0) Or (H_SP_Data(0).y < 0 And H_SP_Data(1).y > 0) Then
            Out_PPP(PPP_Max)(2) = H_GetP(2)
            Out_PPP(PPP_Max)(0) = H_GetP(0)
            Out_PPP(PPP_Max)(1) = In_Data
            PPP_Max += 1
        End If
        ' A point can lie beyond at most two edges of a non-degenerate triangle, so PPP_Max ends
        ' at 0, 1 or 2 and Out_PPP needs two outer slots.
        If PPP_Max = 0 Then
            '交わっていない
            Return -9
        ElseIf PPP_Max = 1 Then
            ' With one result, Out_PPP(1)(0) becomes a one-point array whose ctrl0 = -9 tells the
            ' caller there is no second triangle; with two, ctrl0 = 9 on its first point marks it
            ' valid.
            Dim work(0) As Point3D
            Out_PPP(1)(0) = work
            Out_PPP(1)(0)(0).ctrl0 = -9
        Else
            '２つ交わっている
            Out_PPP(1)(0)(0).ctrl0 = 9
        End If
        Return 9
Exit_ErrorHandler:
        Exit Function

ErrorHandler:
        MsgBox("Error H_PPP_Set(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Function

    ''' <summary>
    ''' Copies the last row's three vertices into HGpoi(i)(0), recreating each inner array with one
    ''' element; HGpoi needs three outer slots, and because it is the caller's array the new inner
    ''' arrays are visible there. Returns 9, or -9 for an empty table.
    ''' </summary>
    Public Function H_Back_HGP(ByVal HGpoi As Point3D()(), ByVal workTable As System.Data.DataTable) As Integer
        On Error GoTo ErrorHandler
        Dim i, MaxRows As Integer
        H_Back_HGP = -9
        MaxRows = workTable.Rows.Count
        If MaxRows = 0 Then
            Exit Function
        End If
        For i = 0 To 2
            ReDim HGpoi(i)(0)
            With workTable.Rows(MaxRows - 1)
                HGpoi(i)(0).sten = .ItemArray(7 + (i * 4))
                HGpoi(i)(0).x = .ItemArray(8 + (i * 4))
                HGpoi(i)(0).y = .ItemArray(9 + (i * 4))
                HGpoi(i)(0).z = .ItemArray(10 + (i * 4))
            End With
        Next
        Return 9
Exit_ErrorHandler:
        Exit Function
ErrorHandler:
        MsgBox("Error H_Back_HGP(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Function
    ''' <summary>
    ''' Renumbers every row: ID becomes the row index and 測点 becomes consecutive integers from the
    ''' first row's name. Example: names "12", "7", "30" become "12", "13", "14" with IDs 0, 1, 2.
    ''' The first name must parse as an integer, otherwise the handler reports it and -9 is
    ''' returned.
    ''' </summary>
    Public Function WrkTbl_Sten_Chg(ByVal workTable As System.Data.DataTable) As Integer
        On Error GoTo ErrorHandler
        Dim Ex_Ans As H_Anser
        Dim i, MaxRows As Integer
        Dim Main_id As Integer
        WrkTbl_Sten_Chg = -9

        MaxRows = workTable.Rows.Count
        If MaxRows = 0 Then
            Exit Function
        End If

        Ex_Ans = New H_Anser
        Main_id = Integer.Parse(workTable.Rows(0).ItemArray(1))

        For i = 0 To MaxRows - 1
            Get_Row_Data(workTable.Rows(i), Ex_Ans)
            Ex_Ans.ID = i
            Ex_Ans.ID_Name = Format(Main_id, "")
            ' Flag 5 replaces each row in place, which also recomputes S and area from its
            ' lengths.
            Mk_Dt_WithIdx(workTable, Ex_Ans, i, 5)
            Main_id += 1
        Next
        Return 9
Exit_ErrorHandler:
        Exit Function
ErrorHandler:
        MsgBox("Error WrkTbl_Sten_Chg(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Function
    ''' <summary>
    ''' Returns the ID of the first row whose 測点 equals Sname exactly, or -9 when no row matches or
    ''' the table is empty.
    ''' </summary>
    Public Function Get_ID_FmSten(ByVal workTable As System.Data.DataTable, ByVal Sname As String) As Integer
        On Error GoTo ErrorHandler
        Dim Ex_Ans As H_Anser
        Dim i, MaxRows As Integer
        Get_ID_FmSten = -9

        MaxRows = workTable.Rows.Count
        If MaxRows = 0 Then
            Exit Function
        End If

        Ex_Ans = New H_Anser

        For i = 0 To MaxRows - 1
            Get_Row_Data(workTable.Rows(i), Ex_Ans)
            If Sname = Ex_Ans.ID_Name Then
                Return Ex_Ans.ID
            End If
        Next
        Return Get_ID_FmSten
Exit_ErrorHandler:
        Exit Function
ErrorHandler:
        MsgBox("Error Get_ID_FmSten(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Function
    ''' <summary>
    ''' Redraws the whole table into CAD: renumbers it, creates three shared groups in CAD_DB and a
    ''' new group id for each row, then writes each row through No_Wrt_PP, L_Wrt_PP and C_Wrt_PP.
    ''' Row 0 has every ctrl0 set to 10, while each later row goes through Same_P_ONOFF against the
    ''' rows above it so edges already drawn are flagged -10. An empty table returns before any
    ''' group is created.
    ''' </summary>
    Public Sub GetTbl_CAD_Wrt(ByVal workTable As System.Data.DataTable, ByVal cdDoc As zwDrawCAD.Document, ByVal xlIdx As Integer, ByVal Z_Check As Boolean, ByVal Keta As Integer, ByVal CAD_DB() As Integer)
        On Error GoTo ErrorHandler
        Dim Ex_Ans As H_Anser
        Dim ex_Sten(2) As Point3D
        Dim i, MaxRows As Integer

        MaxRows = workTable.Rows.Count
        Ex_Ans = New H_Anser
        If MaxRows = 0 Then
            Exit Sub
        End If
        WrkTbl_Sten_Chg(workTable)
        Get_Row_Data(workTable.Rows(0), Ex_Ans)
        Ex_Ans.H_Sten(0).ctrl0 = 10
        Ex_Ans.H_Sten(1).ctrl0 = 10
        Ex_Ans.H_Sten(2).ctrl0 = 10
        ' Row 0's group id is taken before the three shared ones, so ids are allocated in the
        ' order row 0, shared groups, then rows 1 onward.
        Ex_Ans.CadDbId = Ret_Grp_DB(cdDoc)
        Mk_Dt_WithIdx(workTable, Ex_Ans, 0, 5)

        CAD_DB(0) = Ret_Grp_DB(cdDoc)
        CAD_DB(1) = Ret_Grp_DB(cdDoc)
        CAD_DB(2) = Ret_Grp_DB(cdDoc)
        No_Wrt_PP(cdDoc, CAD_DB(0), Ex_Ans.ID_Name, Ex_Ans.H_Sten, xlIdx)
        L_Wrt_PP(cdDoc, CAD_DB(1), Ex_Ans.H_Sten, xlIdx)
        C_Wrt_PP(cdDoc, CAD_DB(2), Ex_Ans.H_Sten, xlIdx, Z_Check, Keta)
        For i = 1 To MaxRows - 1
            Get_Row_Data(workTable.Rows(i), Ex_Ans)
            ' i - 1 limits the comparison to rows above this one; H_Sten is an array on the
            ' object, so the flags it sets reach the writers below.
            Same_P_ONOFF(workTable, i - 1, Ex_Ans.H_Sten)
            Ex_Ans.CadDbId = Ret_Grp_DB(cdDoc)
            ' Only the new CadDbId reaches the table, since ctrl0 has no column and serves only
            ' this drawing pass.
            Mk_Dt_WithIdx(workTable, Ex_Ans, i, 5)
            No_Wrt_PP(cdDoc, CAD_DB(0), Ex_Ans.ID_Name, Ex_Ans.H_Sten, xlIdx)
            L_Wrt_PP(cdDoc, CAD_DB(1), Ex_Ans.H_Sten, xlIdx)
            C_Wrt_PP(cdDoc, CAD_DB(2), Ex_Ans.H_Sten, xlIdx, Z_Check, Keta)
        Next i
        Ex_Ans.Dispose()
Exit_ErrorHandler:
        Exit Sub
ErrorHandler:
        MsgBox("Error GetTbl_CAD_Wrt(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Sub

    ''' <summary>
    ''' Intersects the circle around H_GP(0)(0), radius in its r, with the one around H_GP(1)(0),
    ''' radius in its r. By the law of cosines cos a = (d² + r0² − r1²) / (2·r0·d), and the two
    ''' results lie r0 from the first centre at angles p1p2ang ± a. Example: centres 4 apart, r0 =
    ''' 3, r1 = 5 give cos a = 0, so a = 90° and the points sit 3 off the line of centres, one on
    ''' each side.
    ''' </summary>
    Public Function Calc_3_With_2L(ByRef H_GP As Point3D()()) As Integer
        'H_GP(0)を中心とするH_GP(1)を通る半径３のデータを作成
        '座標上も計算
        '第一データは必ずセットされている
        On Error GoTo ErrorHandler
        Calc_3_With_2L = -9

        Dim p1p2len As Double = cal_lng(H_GP(0)(0), H_GP(1)(0), False)
        Dim p1p2ang As Double = cal_ang(H_GP(0)(0), H_GP(1)(0))
        Dim Ans_ang As Double
        Dim cos_a As Double = ((p1p2len ^ 2) + (H_GP(0)(0).r ^ 2) - (H_GP(1)(0).r ^ 2)) / (2 * H_GP(0)(0).r * p1p2len)

        ' Returns -9 without touching H_GP unless the circles cross at two points: centres at or
        ' beyond r0 + r1 apart, touching included, or one circle inside the other.
        If p1p2len >= H_GP(0)(0).r + H_GP(1)(0).r Or H_GP(0)(0).r > p1p2len + H_GP(1)(0).r Or H_GP(1)(0).r > p1p2len + H_GP(0)(0).r Then
            Exit Function
        End If
        Ans_ang = Math.Acos(cos_a)

        Dim Workp As Point3D = Nothing
        Dim NewData(1) As Point3D

        Workp.x = H_GP(0)(0).r
        Workp.y = 0
        Workp.z = 0
        NewData(0) = cal_Zrote(H_GP(0)(0), Workp, Ans_ang + p1p2ang)
        NewData(1) = cal_Zrote(H_GP(0)(0), Workp, -Ans_ang + p1p2ang)
        NewData(0).ctrl0 = 9
        NewData(1).ctrl0 = 9

        ' Both candidates replace H_GP(2), each with ctrl0 = 9, and 9 is returned.
        H_GP(2) = NewData
        Return 9

Exit_ErrorHandler:
        Exit Function
ErrorHandler:
        MsgBox("Error Calc_3_With_2L(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Function
    ''' <summary>
    ''' Chooses one of the two candidates in TpDt(2). Each vertex of the last table row is rotated
    ''' about TpDt(0)(0) by the angle of TpDt(0)(0)→TpDt(1)(0), and the signs of their y values are
    ''' summed into PZhugo, with |y| below 精度 counted as 0. Returns 1, the other candidate, when
    ''' candidate 0 is on the same side as the sum, with a zero sum counted as positive, else 0. An
    ''' empty table returns 0.
    ''' </summary>
    Public Function Dir_Jg(ByVal workTable As System.Data.DataTable, ByVal TpDt As Point3D()()) As Integer
        On Error GoTo ErrorHandler
        Dim maxIdx, idx, PZhugo As Integer
        Dim P0_P1_ang As Double
        Dim idPoint As Point3D
        Dim reRotePoint As Point3D

        Dir_Jg = False
        maxIdx = workTable.Rows.Count
        If maxIdx < 1 Then
            Exit Function
        End If
        Dim workrow As System.Data.DataRow


        P0_P1_ang = cal_ang(TpDt(0)(0), TpDt(1)(0))
        PZhugo = 0
        workrow = workTable.Rows(maxIdx - 1)
        For idx = 0 To 2
            With idPoint
                .x = workrow.ItemArray(8 + (idx * 4))
                .y = workrow.ItemArray(9 + (idx * 4))
                .z = Nothing
            End With
            reRotePoint = Cal_Zzrte(TpDt(0)(0), idPoint, P0_P1_ang)


            '格納順によって二度とも変わるようにする
            If Math.Abs(reRotePoint.y) < CadParameters.精度 Then
                reRotePoint.y = 0
            End If
            If reRotePoint.y > 0 Then
                PZhugo += 1
            ElseIf reRotePoint.y < 0 Then
                PZhugo -= 1
            End If
        Next
        workrow = Nothing
        reRotePoint = Cal_Zzrte(TpDt(0)(0), TpDt(2)(0), P0_P1_ang)
        If Math.Abs(reRotePoint.y) < CadParameters.精度 Then
            reRotePoint.y = 0
        End If

        ' Example: the last row has one vertex above the line, one below and one on it, so PZhugo
        ' = 0 counts as positive; candidate 0 with y = 2 then gives 1.
        If PZhugo >= 0 Then
            If reRotePoint.y >= 0 Then
                Return 1
            Else
                Return 0
            End If
        Else
            If reRotePoint.y >= 0 Then
                Return 0
            Else
                Return 1
            End If
        End If
Exit_ErrorHandler:
        Exit Function
ErrorHandler:
        MsgBox("Error Dir_Jg(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Function
    ''' <summary>
    ''' Same decision as Dir_Jg, but the reference points are the three points of InXYZ instead of
    ''' the last table row. Make_Tra_1 passes the earlier row's placed triangle, whose shared
    ''' vertices sit on the line and add nothing, so its remaining vertex alone sets the side.
    ''' </summary>
    Public Function Dir_Jg_with_XYZ(ByVal InXYZ As Point3D(), ByVal TpDt As Point3D()()) As Integer
        On Error GoTo ErrorHandler
        Dim idx, PZhugo As Integer
        Dim P0_P1_ang As Double
        Dim idPoint As Point3D
        Dim reRotePoint As Point3D

        Dir_Jg_with_XYZ = False


        P0_P1_ang = cal_ang(TpDt(0)(0), TpDt(1)(0))
        PZhugo = 0
        For idx = 0 To 2
            With idPoint
                .x = InXYZ(idx).x
                .y = InXYZ(idx).y
                .z = Nothing
            End With
            reRotePoint = Cal_Zzrte(TpDt(0)(0), idPoint, P0_P1_ang)


            '格納順によって二度とも変わるようにする
            If Math.Abs(reRotePoint.y) < CadParameters.精度 Then
                reRotePoint.y = 0
            End If
            If reRotePoint.y > 0 Then
                PZhugo += 1
            ElseIf reRotePoint.y < 0 Then
                PZhugo -= 1
            End If
        Next
        reRotePoint = Cal_Zzrte(TpDt(0)(0), TpDt(2)(0), P0_P1_ang)
        If Math.Abs(reRotePoint.y) < CadParameters.精度 Then
            reRotePoint.y = 0
        End If

        If PZhugo >= 0 Then
            If reRotePoint.y >= 0 Then
                Return 1
            Else
                Return 0
            End If
        Else
            If reRotePoint.y >= 0 Then
                Return 0
            Else
                Return 1
            End If
        End If
Exit_ErrorHandler:
        Exit Function
ErrorHandler:
        MsgBox("Error Dir_Jg(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler
    End Function
    ''' <summary>
    ''' Sums column 6, 面積, over every row, converting the stored strings by late binding under
    ''' Option Strict Off. An empty table returns 0; a value that cannot convert ends the loop, is
    ''' reported, and the sum so far is returned.
    ''' </summary>
    Public Function Get_All_Area(ByVal workTable As System.Data.DataTable) As Double
        'テーブルにある面積を足す
        On Error GoTo ErrorHandler

        Dim maxIdx, idx, PZhugo As Integer

        maxIdx = workTable.Rows.Count
        If maxIdx < 1 Then
            Exit Function
        End If
        Get_All_Area = 0
        PZhugo = 0
        Dim workrow As System.Data.DataRow
        For idx = 0 To maxIdx - 1
            workrow = workTable.Rows(idx)
            Get_All_Area = Get_All_Area + (workrow.ItemArray(6))
            workrow = Nothing
        Next

Exit_ErrorHandler:
        Exit Function
ErrorHandler:
        MsgBox("Error Get_All_Area(ﾍﾛﾝﾌｫｰﾑ部品)")
        Resume Exit_ErrorHandler

    End Function
    ''' <summary>
    ''' IPStep 1, 2 or 3 picks which label is recoloured; PExist = -9 gives one fixed colour and any
    ''' other value the second one. Other IPStep values change nothing.
    ''' </summary>
    Public Sub Lb_Color_Ctrl(ByVal IPStep As Integer, ByVal PExist As Integer, ByVal Lb_p0 As Windows.Forms.Label, ByVal Lb_p1 As Windows.Forms.Label, ByVal Lb_p2 As Windows.Forms.Label)
        Select Case IPStep
            Case 1
                If PExist = -9 Then
                    Lb_p0.BackColor = System.Drawing.Color.FromArgb(255, 250, 145, 175)
                Else
                    Lb_p0.BackColor = System.Drawing.Color.FromArgb(255, 165, 240, 220)
                End If
            Case 2
                If PExist = -9 Then
                    Lb_p1.BackColor = System.Drawing.Color.FromArgb(255, 250, 145, 175)
                Else
                    Lb_p1.BackColor = System.Drawing.Color.FromArgb(255, 165, 240, 220)
                End If
            Case 3
                If PExist = -9 Then
                    Lb_p2.BackColor = System.Drawing.Color.FromArgb(255, 250, 145, 175)
                Else
                    Lb_p2.BackColor = System.Drawing.Color.FromArgb(255, 165, 240, 220)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Holds one triangle: ID, name, three side lengths, three vertices and the CAD group id, with
    ''' S and AreaValue computed by the property setters from H_length. Dispose releases nothing,
    ''' since the protected overload has an empty body.
    ''' </summary>
    Class H_Anser : Implements IDisposable
        Friend ID As Integer
        Friend ID_Name As String
        ''' <summary>
        ''' Sides in column order 辺長1 to 辺長3; both setters below read them.
        ''' </summary>
        Friend H_length(2) As Double
        Private S As Double
        ''' <summary>
        ''' Vertices as P1 to P3; each instance has its own array, so a reused instance overwrites
        ''' the previous row's points in place.
        ''' </summary>
        Friend H_Sten(2) As Point3D
        Friend AreaValue As Double
        Friend CadDbId As Integer
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            'Take this object off the finalization queue and prevent 
            'finalization code for this object from executing a second
            'time.
            GC.SuppressFinalize(Me)
        End Sub
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Dispose of only managed resources.

        End Sub
        ''' <summary>
        ''' The setter ignores its value and stores (a + b + c) / 2; the getter returns the last
        ''' stored value, which is 0 until the setter has run.
        ''' </summary>
        Friend Property Get_S() As Double
            Get
                Return S
            End Get
            Set(ByVal value As Double)
                S = (Me.H_length(0) + Me.H_length(1) + Me.H_length(2)) / 2
            End Set
        End Property
        ''' <summary>
        ''' The setter ignores its value and stores √(S(S−a)(S−b)(S−c)) from the current S, so Get_S
        ''' must be set first after the lengths change. A negative product gives NaN, stored as -9:
        ''' sides 1, 2, 5 give S = 4, product 4·3·2·(−1) = −24, area -9.
        ''' </summary>
        Friend Property Get_H_Ans() As Double
            Get
                Return AreaValue
            End Get
            Set(ByVal value As Double)
                AreaValue = (Me.S * (Me.S - Me.H_length(0)) * (Me.S - Me.H_length(1)) * (Me.S - Me.H_length(2)))
                AreaValue = Math.Sqrt(AreaValue)
                If Double.IsNaN(AreaValue) Then
                    AreaValue = -9
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Holds two X values and two Y values; Dispose does nothing beyond suppressing finalization.
    ''' </summary>
    Class Grd_Size : Implements IDisposable
        Friend XValues(1) As Double
        Friend YValues(1) As Double
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            'Take this object off the finalization queue and prevent 
            'finalization code for this object from executing a second
            'time.
            GC.SuppressFinalize(Me)
        End Sub
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Dispose of only managed resources.

        End Sub
    End Class
End Module
