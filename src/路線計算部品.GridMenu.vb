' Handles row editing for five grids (線形, 標高, 幅員, 任意, ﾌﾞﾚｰｷ) that are bound to BindingSources, and
' defines the row classes those sources hold. Get_IdSokTbl gathers the selected rows, and can also
' copy them into Point3D values. Del stores that copy in DGDataTbl(Me(InDGV)) before it removes
' the rows; Paste reads the copy back, merges it into the grid's current data and then clears it.
' Paste, Sort and UnReDo all rebuild the grid the same way: hide it, clear it through a delegate,
' reload it from a Point3D array through another delegate, and show it again. Each row class turns
' a Point3D into bindable properties, splitting the comma-joined NSok(0) text where the grid needs
' it.
Partial Module 路線計算部品

    Partial Public Class DGViewStock


        ''' <summary>
        ''' Fills IdTbl with 1-based row numbers in SelectedRows order and fills SokTbl with each
        ''' row's column-0 value. When PasteTbl is given, it also fills a per-grid Point3D copy of
        ''' each selected row. The caller must size all three arrays to at least the number of
        ''' selected rows; callers size them to Rows.Count. Unused slots keep 0, which callers treat
        ''' as the end of the list. Returns True only when at least one row was read; otherwise, or
        ''' after a caught exception, it returns False.
        ''' </summary>
        Private Function Get_IdSokTbl(ByVal InDGV As DataGridView, ByRef IdTbl As Integer(),
                                      ByRef SokTbl As String(), ByRef PasteTbl As 初期設定.Point3D()) As Boolean
            Try
                '選択された行番号をIdTblへ記録
                Dim i As Integer = 0

                Dim Selx As 初期設定.Point3D()

                For Each InRow As DataGridViewRow In InDGV.SelectedRows
                    ' Adding 1 keeps 0 free to mean "no row"; for example, row index 3 is stored
                    ' as 4, and Ins, Del and Paste subtract 1 again.
                    IdTbl(i) = InRow.Index + 1

                    SokTbl(i) = InDGV.Item(0, IdTbl(i) - 1).Value

                    ' Ins and Paste pass Nothing here, so for them only the row numbers and
                    ' column-0 values are gathered.
                    If PasteTbl IsNot Nothing Then
                        ' A row with an empty first cell is stored as EmpChr rather than
                        ' converted; Paste skips such entries when it inserts.
                        If InDGV.Item(0, IdTbl(i) - 1).Value <> Nothing Then

                            PasteTbl(i).sten = InDGV.Item(0, IdTbl(i) - 1).Value

                            Select Case InDGV.Name
                                Case "DGView_線形"
                                    ' The whole alignment grid is converted again for each row,
                                    ' and the selected row is then picked out by its position.
                                    ' Selx has no blank rows, so the index is the count of
                                    ' non-blank rows above the selection. Example: rows 0–4 with
                                    ' row 2 blank and row 4 selected (IdTbl=5): Take(4) counts
                                    ' rows 0, 1 and 3, giving Selx(3). This assignment replaces
                                    ' the whole entry, including the sten set just above.
                                    Selx = BSource_to_xyz(CType(InDGV.DataSource, BindingSource), 初期設定.LineCal.線形)
                                    PasteTbl(i) = Selx(InDGV.Rows.Cast(Of DataGridViewRow).Take(IdTbl(i) - 1).Count(Function(r) CStr(r.Cells(0).Value) <> ""))    'Selxは空行を除く
                                Case "DGView_標高"
                                    ' Column 1 is passed as DtSet's third argument and column 2
                                    ' goes to Vec; C_HData later reads the z and Vec values of the
                                    ' entry.
                                    PasteTbl(i).DtSet(0, 0, InDGV.Item(1, IdTbl(i) - 1).Value)
                                    PasteTbl(i).Vec = InDGV.Item(2, IdTbl(i) - 1).Value
                                Case "DGView_幅員"
                                    ' Line_New is called before NSok(0) is written. The four cells
                                    ' are joined as left width, left slope, right width, right
                                    ' slope, which is the order C_WData splits them in. St_Get
                                    ' turns Nothing into "", so an empty cell still keeps its
                                    ' comma position.
                                    PasteTbl(i).Line_New(初期設定.定数.ONN)
                                    PasteTbl(i).NSok(0) = St_Get(InDGV.Item(1, IdTbl(i) - 1).Value) + "," +
                                                          St_Get(InDGV.Item(2, IdTbl(i) - 1).Value) + "," +
                                                          St_Get(InDGV.Item(3, IdTbl(i) - 1).Value) + "," +
                                                          St_Get(InDGV.Item(4, IdTbl(i) - 1).Value)
                                Case "DGView_任意"
                                    PasteTbl(i).Line_New(初期設定.定数.ONN)
                                    ' Six fields are joined in the order C_FreeStenData reads
                                    ' them: left width, left pattern, left offset, right width,
                                    ' right pattern, right offset.
                                    PasteTbl(i).NSok(0) = St_Get(InDGV.Item(1, IdTbl(i) - 1).Value) + "," +
                                                          InDGV.Item(2, IdTbl(i) - 1).Value.ToString + "," +
                                                          InDGV.Item(3, IdTbl(i) - 1).Value.ToString + "," +
                                                          St_Get(InDGV.Item(4, IdTbl(i) - 1).Value) + "," +
                                                          InDGV.Item(5, IdTbl(i) - 1).Value.ToString + "," +
                                                          InDGV.Item(6, IdTbl(i) - 1).Value.ToString
                                Case "DGView_ﾌﾞﾚｰｷ"
                                    ' Column 1 is passed as DtSet's first argument; C_Brake later
                                    ' reads the entry's x as its 測点間距離.
                                    PasteTbl(i).DtSet(InDGV.Item(1, IdTbl(i) - 1).Value, 0, 0)
                                    PasteTbl(i).Line_New(初期設定.定数.ONN)
                            End Select
                        Else
                            PasteTbl(i).sten = EmpChr
                        End If
                    End If

                    ' i counts selected rows only, so it is also the number of slots filled in
                    ' each array.
                    i += 1
                Next

                If i > 0 Then
                    Get_IdSokTbl = True
                End If

            Catch ex As Exception
                MsgBox(ex.Message + " DGViewStock.Get_IdSokTbl")
            End Try
        End Function
        ''' <summary>
        ''' Inserts one empty row above the first entry in SelectedRows and makes it the current
        ''' row. The row object is built from a blank Point3D, using the row class that matches the
        ''' grid's name. When nothing is selected, nothing is inserted.
        ''' </summary>
        Private Sub Ins(ByVal InDGV As DataGridView, ByRef DGVEvWorkFlg As Boolean)

            Try
                '選択された行番号をIdTblへ記録
                Dim IdTbl(0 To InDGV.Rows.Count - 1) As Integer
                Dim SokTbl(0 To InDGV.Rows.Count - 1) As String

                Get_IdSokTbl(InDGV, IdTbl, SokTbl, Nothing)

                ' IdTbl(0) stays 0 when Get_IdSokTbl found no selection.
                If IdTbl(0) > 0 Then
                    Dim OutData As 初期設定.Point3D = New 初期設定.Point3D
                    Dim BSource As BindingSource = CType(InDGV.DataSource, BindingSource)

                    Select Case InDGV.Name
                        Case "DGView_線形"
                            ' Inserting at IdTbl(0)-1 pushes the selected row down by one.
                            ' Example: a selected row at index 2 gives IdTbl 3, so the new row
                            ' goes in at index 2.
                            BSource.Insert(IdTbl(0) - 1, New C_LineData(OutData))
                        Case "DGView_標高"
                            BSource.Insert(IdTbl(0) - 1, New C_HData(OutData))
                        Case "DGView_幅員"
                            BSource.Insert(IdTbl(0) - 1, New C_WData(OutData))
                        Case "DGView_任意"
                            BSource.Insert(IdTbl(0) - 1, New C_FreeStenData(OutData))
                        Case "DGView_ﾌﾞﾚｰｷ"
                            BSource.Insert(IdTbl(0) - 1, New C_Brake(OutData))
                    End Select

                    ' The new row now sits at the old selection's index, so the cursor is placed
                    ' on the inserted row.
                    InDGV.CurrentCell = InDGV.Item(0, IdTbl(0) - 1)

                End If


            Catch ex As Exception
                MsgBox(ex.Message + " DGViewStock.Ins")
            End Try

        End Sub


        ''' <summary>
        ''' Copies the selected rows into DGDataTbl(Me(InDGV)) for a later Paste, then removes them
        ''' from the BindingSource starting from the bottom. On grids whose first column is a combo
        ''' box, it also removes a station from the combo's list once no remaining row uses it.
        ''' </summary>
        Private Sub Del(ByVal InDGV As DataGridView, ByRef DGVEvWorkFlg As Boolean)
            Try
                Dim DGPat As 初期設定.LineCal = InDGV_DGPat_Get(Me(InDGV))

                Dim IdTbl(0 To InDGV.Rows.Count - 1) As Integer
                Dim SokTbl(0 To InDGV.Rows.Count - 1) As String

                ' Each call replaces the previous copy, so only the latest deletion can be pasted.
                ReDim DGDataTbl(Me(InDGV))(0 To InDGV.Rows.Count - 1)
                Get_IdSokTbl(InDGV, IdTbl, SokTbl, DGDataTbl(Me(InDGV)))
                ' Array.Sort keeps each IdTbl/SokTbl pair together while sorting ascending, and
                ' reversing both gives descending order with the zero slots last. Example:
                ' selecting rows 2 and 5 gives [5,2,0,…], so row 5 is removed before row 2 and the
                ' lower index does not shift. The DGDataTbl copy is not reordered and stays in
                ' selection order.
                Array.Sort(IdTbl, SokTbl) : Array.Reverse(IdTbl) : Array.Reverse(SokTbl)    '下の行から削除(行番号がずれない様に)

                If InDGV.Name <> "DGView_線形" Then
                    If InDGV.Name <> "DGView_ﾌﾞﾚｰｷ" Then
                        ' Only the 標高, 幅員 and 任意 grids reach this cast, so their column 0 must be
                        ' a DataGridViewComboBoxColumn.
                        DGColumn = CType(InDGV.Columns.Item(0), DataGridViewComboBoxColumn)
                    End If
                End If

                For i As Integer = 0 To IdTbl.Length - 1
                    If IdTbl(i) <= 0 Then
                        Exit For
                    End If
                    ' A blank last row is never removed. Removing a last row that has a station is
                    ' followed by Dele_DG_EmtyLine_Add for this grid's pattern.
                    If IdTbl(i) = InDGV.RowCount Then
                        If SokTbl(i) <> "" Then
                            CType(InDGV.DataSource, BindingSource).RemoveAt(IdTbl(i) - 1)
                            Dele_DG_EmtyLine_Add.Invoke(DGPat)
                        End If

                    Else
                        CType(InDGV.DataSource, BindingSource).RemoveAt(IdTbl(i) - 1)
                    End If

                    If InDGV.Name <> "DGView_線形" Then
                        If InDGV.Name <> "DGView_ﾌﾞﾚｰｷ" Then
                            Dim outOp As 初期設定.Operation = 初期設定.Operation.NG

                            ' StenLen_Get reports its outcome through outOp; when it gives NG, the
                            ' combo list is left as it is.
                            StenLen_Get(SokTbl(i), 1, 初期設定.Operation.ALL, outOp)
                            If outOp <> 初期設定.Operation.NG Then
                                Dim Inex As 初期設定.Operation = 初期設定.Operation.DEL
                                ' Every remaining row is checked; if any still shows this station,
                                ' Inex becomes NUN and the combo item is kept.
                                For j As Integer = 0 To InDGV.Rows.Count - 1
                                    If InDGV.Item(0, j).Value = SokTbl(i) Then
                                        Inex = 初期設定.Operation.NUN
                                    End If
                                Next

                                If Inex = 初期設定.Operation.DEL Then
                                    DGColumn.Items.Remove(SokTbl(i))
                                End If
                            End If
                        End If
                    End If
                Next


            Catch ex As Exception
                MsgBox(ex.Message + " DGViewStock.Del")
            End Try
        End Sub

        ''' <summary>
        ''' The operations offered on a grid; UnDo and ReDo are both served by UnReDo.
        ''' </summary>
        Public Enum InDex
            挿入
            切り取り
            貼り付け
            並べ替え
            UnDo
            ReDo
        End Enum
        ''' <summary>
        ''' One value for each of the five grids, in the same order as the grid cases handled above.
        ''' </summary>
        Public Enum DGVIndex
            線形
            標高
            幅員
            任意
            ﾌﾞﾚｰｷ
        End Enum

        ''' <summary>
        ''' Merges the copy left by Del into the grid's current rows at the first selected row, then
        ''' rebuilds the grid from the merged array. Copied entries go in from the last one back to
        ''' the first, and entries marked EmpChr are dropped.
        ''' </summary>
        Private Sub Paste(ByVal InDGV As DataGridView, ByRef DGVEvWorkFlg As Boolean)
            Try
                Dim DGPat As 初期設定.LineCal

                Dim IdTbl(0 To InDGV.Rows.Count - 1) As Integer
                Dim SokTbl(0 To InDGV.Rows.Count - 1) As String

                ' The grid's whole current contents, in row order, are converted into Point3D
                ' values before the merge.
                Dim CopyDGV As 初期設定.Point3D() = Nothing
                Select Case InDGV.Name
                    Case "DGView_線形"
                        CopyDGV = BSource_to_xyz(CType(InDGV.DataSource, BindingSource), 初期設定.LineCal.線形)
                    Case "DGView_標高"
                        CopyDGV = BSource_to_xyz(CType(InDGV.DataSource, BindingSource), 初期設定.LineCal.標高)
                    Case "DGView_幅員"
                        CopyDGV = BSource_to_xyz(CType(InDGV.DataSource, BindingSource), 初期設定.LineCal.幅員)
                    Case "DGView_任意"
                        CopyDGV = BSource_to_xyz(CType(InDGV.DataSource, BindingSource), 初期設定.LineCal.任意)
                    Case "DGView_ﾌﾞﾚｰｷ"
                        CopyDGV = BSource_to_xyz(CType(InDGV.DataSource, BindingSource), 初期設定.LineCal.ﾌﾞﾚｰｷ)

                End Select

                Get_IdSokTbl(InDGV, IdTbl, SokTbl, Nothing)

                Dim i_sta As Integer
                ' The loop stops at the first unfilled entry. An unset String compares equal to ""
                ' in VB, so i_sta - 1 is the index of the last filled entry. Example: a copy of
                ' [A,B,unset,…] exits at 2, leaving i_sta = 1.
                For i_sta = 0 To DGDataTbl(Me(InDGV)).Length - 1
                    If DGDataTbl(Me(InDGV))(i_sta).sten = "" Then
                        Exit For
                    End If
                Next
                i_sta = i_sta - 1

                Dim CLen As Integer
                Dim k As Integer
                ' Sized for all current rows plus the filled copied entries. Example: i_sta = 1
                ' and 4 current rows give indices 0..5.
                Dim PasteTbl(0 To (i_sta) + CopyDGV.Length) As 初期設定.Point3D

                CLen = PasteTbl.Length

                ' With no selection the loop is skipped and k stays 0, so the ReDim Preserve below
                ' leaves an empty array.
                If IdTbl(0) > 0 Then
                    Dim I_Copy As Integer = 0
                    k = 0

                    Do While k < CLen
                        ' When k reaches the first selected row, the copied entries go in in
                        ' reverse order, and each EmpChr entry lowers CLen because it takes no
                        ' slot. Example: current rows [P,Q,R], copy [A,B], IdTbl(0) = 2: P is
                        ' placed at k=0, then B and A at k=1 and 2, then Q and R, giving P,B,A,Q,R
                        ' with CLen = 5.
                        If IdTbl(0) - 1 = k Then
                            For i_Ttl As Integer = i_sta To 0 Step -1
                                If DGDataTbl(Me(InDGV))(i_Ttl).sten <> EmpChr Then
                                    PasteTbl(k) = DGDataTbl(Me(InDGV))(i_Ttl)
                                    k += 1
                                Else
                                    CLen = CLen - 1
                                End If
                            Next
                        Else
                            PasteTbl(k) = CopyDGV(I_Copy)

                            I_Copy += 1
                            k += 1
                        End If
                    Loop
                End If

                ' Trims the array to the k entries actually filled.
                ReDim Preserve PasteTbl(0 To k - 1)

                ' The grid stays hidden while it is cleared and reloaded. 線形 and ﾌﾞﾚｰｷ are
                ' reloaded through Dele_Dg_Cb_Set_Line; the other grids go through Dele_Dg_Cb_Set
                ' with LineXYZ.
                InDGV.Visible = False

                Dele_DGView_Clear_one.Invoke(InDGV)
                DGPat = InDGV_DGPat_Get(Me(InDGV))
                If DGPat = 初期設定.LineCal.線形 OrElse DGPat = 初期設定.LineCal.ﾌﾞﾚｰｷ Then
                    Dele_Dg_Cb_Set_Line.Invoke(InDGV, PasteTbl, DGPat)
                Else
                    Dele_Dg_Cb_Set.Invoke(LineXYZ, InDGV, PasteTbl, DGPat)
                End If

                InDGV.Visible = True

                ' The cursor is placed on the row where the first pasted entry now sits.
                InDGV.CurrentCell = InDGV.Item(0, IdTbl(0) - 1)
                InDGV.Select()

                ' The copy is discarded, so each deletion can be pasted only once.
                DGDataTbl(Me(InDGV)) = Nothing '貼り付け後、クリア

            Catch ex As Exception
                MsgBox(ex.Message + " Paste")
            End Try

        End Sub

        ''' <summary>
        ''' Reorders the grid's rows using the index list from Sort_JG, then rebuilds the grid.
        ''' Sort_XYZ(i) takes Cp_XYZ(SortTbl(i)); for example, SortTbl [2,0,1] puts the third row
        ''' first. SortTbl must have an entry for every row, and each entry must be a valid index.
        ''' </summary>
        Private Sub Sort(ByVal InDGV As DataGridView, ByRef DGVEvWorkFlg As Boolean)
            Try
                Dim DGPat As 初期設定.LineCal = InDGV_DGPat_Get(Me(InDGV))

                Dim SortTbl As Integer() = Sort_JG(InDGV)

                Dim Cp_XYZ As 初期設定.Point3D() = BSource_to_xyz(InDGV.DataSource, DGPat)

                Dim Sort_XYZ(0 To Cp_XYZ.Length - 1) As 初期設定.Point3D
                For i As Integer = 0 To Sort_XYZ.Length - 1
                    Sort_XYZ(i) = Cp_XYZ(SortTbl(i))
                Next

                InDGV.Visible = False

                Dele_DGView_Clear_one.Invoke(InDGV)
                ' Unlike Paste and UnReDo, only ﾌﾞﾚｰｷ uses Dele_Dg_Cb_Set_Line here; 線形 is
                ' reloaded through Dele_Dg_Cb_Set.
                If DGPat = 初期設定.LineCal.ﾌﾞﾚｰｷ Then
                    Dele_Dg_Cb_Set_Line.Invoke(InDGV, Sort_XYZ, DGPat)
                Else
                    Dele_Dg_Cb_Set.Invoke(LineXYZ, InDGV, Sort_XYZ, DGPat)
                End If

                InDGV.Visible = True

                InDGV.CurrentCell = InDGV.Item(0, 0)
                InDGV.Select()

            Catch ex As Exception
                MsgBox(ex.Message + " Sort")
            End Try

        End Sub

        ''' <summary>
        ''' Rebuilds the grid from the rows UnDo_Get returns for Dir, using the same hide, clear and
        ''' reload steps as Paste, and puts the cursor on the first row.
        ''' </summary>
        Private Sub UnReDo(ByVal InDGV As DataGridView, ByRef DGVEvWorkFlg As Boolean, ByVal Dir As 初期設定.定数)
            Try
                Dim UnDoPaste As 初期設定.Point3D() = UnDo_Get(InDGV, Dir)

                Dim DGPat As 初期設定.LineCal = InDGV_DGPat_Get(Me(InDGV))

                InDGV.Visible = False

                Dele_DGView_Clear_one.Invoke(InDGV)
                If DGPat = 初期設定.LineCal.線形 OrElse DGPat = 初期設定.LineCal.ﾌﾞﾚｰｷ Then
                    Dele_Dg_Cb_Set_Line.Invoke(InDGV, UnDoPaste, DGPat)
                Else
                    Dele_Dg_Cb_Set.Invoke(LineXYZ, InDGV, UnDoPaste, DGPat)
                End If

                InDGV.Visible = True

                InDGV.CurrentCell = InDGV.Item(0, 0)
                InDGV.Select()

                ' Any copy waiting to be pasted is dropped, so after an undo or redo the deleted
                ' rows can no longer be pasted.
                DGDataTbl(Me(InDGV)) = Nothing '貼り付け後、クリア

            Catch ex As Exception
                MsgBox(ex.Message + " UnReDo")
            End Try

        End Sub

        ''' <summary>
        ''' Returns "" for Nothing and otherwise returns the string unchanged, so values read from
        ''' cells can be joined without null checks.
        ''' </summary>
        Private Function St_Get(ByVal InSt As String) As String
            St_Get = ""
            Try
                If InSt IsNot Nothing Then
                    St_Get = InSt
                End If

            Catch ex As Exception
                MsgBox(ex.Message + " DGViewStock.St_Get")
            End Try
        End Function


    End Class

    ''' <summary>
    ''' A display row built from a Point3D. The station text comes from DspSten_Get_From_DspSokt. 備考
    ''' depends on Pat: with "0" and a non-empty ctl it is DsPSokt(0) followed by the offset; with
    ''' "1" it is ctl itself; with any other Pat it is left unset.
    ''' </summary>
    Public Class C_AnsData
        Private sten As String
        Private ctl As String
        Private xx, yy, zz As Double

        Public Sub New(ByVal inxyz As 初期設定.Point3D, ByVal StenLen As Double, ByVal Pat As String)
            sten = DspSten_Get_From_DspSokt(inxyz, Pat, 初期設定.LineCurveFlag.なし)
            x = inxyz.x
            y = inxyz.y
            z = inxyz.z
            If Pat = "0" Then
                If inxyz.ctl <> "" Then
                    ' The offset is rounded to HMenKeta-1 decimals, with halves rounded away from
                    ' zero, and is left out when it rounds to 0. Example: if HMenKeta is 3 and
                    ' DsPSokt = {12, 3.456}, 備考 becomes "12+3.46".
                    Dim outHsoku As Double = Math.Round(inxyz.DsPSokt(1), HMenKeta - 1, MidpointRounding.AwayFromZero)
                    Dim WH As String = ""
                    If outHsoku <> 0 Then
                        WH = "+" + outHsoku.ToString
                    End If
                    備考 = inxyz.DsPSokt(0).ToString + WH
                End If
            ElseIf Pat = "1" Then
                備考 = inxyz.ctl
            End If

        End Sub

        Public ReadOnly Property 測点() As Object
            Get
                測点 = sten
            End Get
        End Property
        ''' <summary>
        ''' x, y and z are stored as Double, so an Object assigned to them is converted at run time;
        ''' a value that cannot convert raises an exception.
        ''' </summary>
        Public Property x() As Object
            Get
                x = xx
            End Get
            Set(ByVal value As Object)
                xx = value
            End Set
        End Property
        Public Property y() As Object
            Get
                y = yy
            End Get
            Set(ByVal value As Object)
                yy = value
            End Set
        End Property
        Public Property z() As Object
            Get
                z = zz
            End Get
            Set(ByVal value As Object)
                zz = value
            End Set
        End Property
        Public Property 備考() As Object
            Get
                備考 = ctl
            End Get
            Set(ByVal value As Object)
                ctl = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' The row class for the 任意 grid. When NSok is present, the constructor splits NSok(0) into six
    ''' fields in the order Get_IdSokTbl writes them, so fewer than six fields raises an index
    ''' exception. Widths stay as text. Patterns and offsets are parsed to Double only when not
    ''' empty, so an empty field leaves 0.
    ''' </summary>
    Public Class C_FreeStenData
        Private LSten As String

        Private LW As String
        Private LP As Double
        Private LF As Double

        Private RW As String
        Private RP As Double
        Private RF As Double

        Public Sub New(ByVal inxyz As 初期設定.Point3D)
            測点 = inxyz.sten
            If inxyz.NSok IsNot Nothing Then
                Dim Expa As String() = inxyz.NSok(0).Split(",")

                左幅 = Expa(0)
                If Expa(1) <> "" Then
                    左高ﾊﾟﾀｰﾝ = Double.Parse(Expa(1))
                End If
                If Expa(2) <> "" Then
                    左ｵﾌｾｯﾄ高 = Double.Parse(Expa(2))
                End If

                右幅 = Expa(3)
                If Expa(4) <> "" Then
                    右高ﾊﾟﾀｰﾝ = Double.Parse(Expa(4))
                End If
                If Expa(5) <> "" Then
                    右ｵﾌｾｯﾄ高 = Double.Parse(Expa(5))
                End If
            End If
        End Sub

        Public Property 測点() As String
            Get
                測点 = LSten
            End Get
            Set(ByVal value As String)
                LSten = value
            End Set
        End Property
        Public Property 左幅() As String
            Get
                左幅 = LW
            End Get
            Set(ByVal value As String)
                ' "" is kept as is. Other text is normalized through Double.Parse, so "3.50"
                ' becomes "3.5", and -999 is stored as "". Text that does not parse raises a
                ' FormatException.
                If value = "" Then
                    LW = value
                Else
                    Dim Lwdt As Double = Double.Parse(value)
                    If Lwdt = -999 Then
                        LW = ""
                    Else
                        LW = Lwdt.ToString
                    End If
                End If

            End Set
        End Property
        Public Property 左高ﾊﾟﾀｰﾝ() As Double
            Get
                左高ﾊﾟﾀｰﾝ = LP
            End Get
            Set(ByVal value As Double)
                LP = value
            End Set
        End Property
        Public Property 左ｵﾌｾｯﾄ高() As Double
            Get
                左ｵﾌｾｯﾄ高 = LF
            End Get
            Set(ByVal value As Double)
                LF = value
            End Set
        End Property
        Public Property 右幅() As String
            Get
                右幅 = RW
            End Get
            Set(ByVal value As String)
                ' Follows the same rules as 左幅: "" is kept, numbers are normalized, and -999
                ' becomes "".
                If value = "" Then
                    RW = value
                Else
                    Dim Rwdt As Double = Double.Parse(value)
                    If Rwdt = -999 Then
                        RW = ""
                    Else
                        RW = Rwdt.ToString
                    End If
                End If
            End Set
        End Property
        Public Property 右高ﾊﾟﾀｰﾝ() As Double
            Get
                右高ﾊﾟﾀｰﾝ = RP
            End Get
            Set(ByVal value As Double)
                RP = value
            End Set
        End Property
        Public Property 右ｵﾌｾｯﾄ高() As Double
            Get
                右ｵﾌｾｯﾄ高 = RF
            End Get
            Set(ByVal value As Double)
                RF = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The row class for the 標高 grid. It takes the station from sten, the elevation from z and the
    ''' vertical value from Vec; the Object properties store Doubles, so assigned values are
    ''' converted.
    ''' </summary>
    Public Class C_HData
#Region "クラス変数　宣言"

        Private LSten As String
        Private HH, VV As Double

#End Region
        Public Sub New(ByVal inxyz As 初期設定.Point3D)
            測点 = inxyz.sten
            標高 = inxyz.z
            ﾊﾞｰﾁｶﾙ = inxyz.Vec
        End Sub
        Public Property 測点() As Object
            Get
                測点 = LSten
            End Get
            Set(ByVal value As Object)
                LSten = value
            End Set
        End Property
        Public Property 標高() As Object
            Get
                標高 = HH
            End Get
            Set(ByVal value As Object)
                HH = value
            End Set
        End Property
        Public Property ﾊﾞｰﾁｶﾙ() As Object
            Get
                ﾊﾞｰﾁｶﾙ = VV
            End Get
            Set(ByVal value As Object)
                VV = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The row class for the 幅員 grid. NSok(0) is split into left width, left slope, right width and
    ''' right slope. Without NSok, all four are "".
    ''' </summary>
    Public Class C_WData
#Region "クラス変数　宣言"

        Private LSten As String
        Private LW, RW As String
        Private LN, RN As String

#End Region
        Public Sub New(ByVal inxyz As 初期設定.Point3D)
            測点 = inxyz.sten
            If inxyz.NSok IsNot Nothing Then
                Dim Expa As String() = inxyz.NSok(0).Split(",")
                左幅員 = Expa(0)
                左勾配 = Expa(1)
                右幅員 = Expa(2)
                右勾配 = Expa(3)
            Else
                左幅員 = ""
                左勾配 = ""
                右幅員 = ""
                右勾配 = ""
            End If
        End Sub
        Public Property 測点() As Object
            Get
                測点 = LSten
            End Get
            Set(ByVal value As Object)
                ' The station is stored only when it differs ignoring case, so changing only the
                ' letter case keeps the old text. Example: assigning "No.1" over "no.1" leaves
                ' "no.1".
                If String.Compare(LSten, value, True) <> 0 Then
                    LSten = value
                End If

            End Set
        End Property
        Public Property 左幅員() As Object
            Get
                左幅員 = LW
            End Get
            Set(ByVal value As Object)
                ' "" is kept as is; other values are normalized through Double.Parse, so "2.0"
                ' becomes "2". Unlike C_FreeStenData, -999 gets no special handling.
                If value = "" Then
                    LW = value
                Else
                    Dim Lwdt As Double = Double.Parse(value)
                    LW = Lwdt.ToString
                End If
            End Set
        End Property
        Public Property 左勾配() As Object
            Get
                左勾配 = LN
            End Get
            Set(ByVal value As Object)
                If value = "" Then
                    LN = value
                Else
                    Dim Lndt As Double = Double.Parse(value)
                    LN = Lndt.ToString
                End If
            End Set
        End Property
        Public Property 右幅員() As Object
            Get
                右幅員 = RW
            End Get
            Set(ByVal value As Object)
                If value = "" Then
                    RW = value
                Else
                    Dim Rwdt As Double = Double.Parse(value)
                    RW = Rwdt.ToString
                End If
            End Set
        End Property
        Public Property 右勾配() As Object
            Get
                右勾配 = RN
            End Get
            Set(ByVal value As Object)
                If value = "" Then
                    RN = value
                Else
                    Dim RNdt As Double = Double.Parse(value)
                    RN = RNdt.ToString
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The row class for the 線形 grid. It holds the IP name, x, y, R and the entry and exit A
    ''' values. Without Data, R stays 0 and both A values are "0".
    ''' </summary>
    Public Class C_LineData
        Private IPSten As String

        Private xx, yy As Double
        Private RR As Double

        Private inA As String
        Private otA As String

        Public Sub New(ByVal inxyz As 初期設定.Point3D)
            IP点名 = inxyz.sten
            x = inxyz.x
            y = inxyz.y
            ' When Data is present, NSok must also be present and have at least three entries. The
            ' A values use the NSok(1)/NSok(2) text when it is not empty, and otherwise the number
            ' from Data(1)/Data(2).
            If inxyz.Data IsNot Nothing Then
                R = inxyz.Data(0)
                If inxyz.NSok(1) <> "" Then
                    入側A = inxyz.NSok(1)
                Else
                    入側A = inxyz.Data(1).ToString
                End If
                If inxyz.NSok(2) <> "" Then
                    出側A = inxyz.NSok(2)
                Else
                    出側A = inxyz.Data(2).ToString
                End If

            Else
                入側A = "0"
                出側A = "0"
            End If

        End Sub

        Public Property IP点名() As String
            Get
                IP点名 = IPSten
            End Get
            Set(ByVal value As String)
                IPSten = value
            End Set
        End Property
        Public Property x() As Double
            Get
                x = xx
            End Get
            Set(ByVal value As Double)
                xx = value
            End Set
        End Property
        Public Property y() As Double
            Get
                y = yy
            End Get
            Set(ByVal value As Double)
                yy = value
            End Set
        End Property
        Public Property R() As Double
            Get
                R = RR
            End Get
            Set(ByVal value As Double)
                RR = value
            End Set
        End Property
        Public Property 入側A() As String
            Get
                入側A = inA
            End Get
            Set(ByVal value As String)
                inA = value
            End Set
        End Property
        Public Property 出側A() As String
            Get
                出側A = otA
            End Get
            Set(ByVal value As String)
                otA = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The row class for the ﾌﾞﾚｰｷ grid. No測点 comes from sten and 測点間距離 from x; the distance is
    ''' stored as a Double, so an assigned Object is converted.
    ''' </summary>
    Public Class C_Brake
        Private NoSten As String
        Private SokLen As Double
        Public Sub New(ByVal inxyz As 初期設定.Point3D)
            No測点 = inxyz.sten
            測点間距離 = inxyz.x
        End Sub
        Public Property No測点() As Object
            Get
                No測点 = NoSten
            End Get
            Set(ByVal value As Object)
                NoSten = value
            End Set
        End Property
        Public Property 測点間距離() As Object
            Get
                測点間距離 = SokLen
            End Get
            Set(ByVal value As Object)
                SokLen = value
            End Set
        End Property
    End Class

End Module
