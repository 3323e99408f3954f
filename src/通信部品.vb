' Builds and reads comma-separated ASCII frames that end in CR LF and carry a one-byte checksum
' just before the closing comma. Set_CHK_SM computes that checksum for outgoing frames from
' Get_CMD and Get_XYZ_CMD. VerifyChecksum checks incoming byte buffers, and Get_XYZ_Buf and
' Mk_LB_FmBuf split them on commas. Points received this way can be de-duplicated with
' Poke_SameP_Chk, trimmed with WrkP_To_GetP and written to a new Excel sheet with
' Out_KDT_Xls_Sheet.
Imports System.Text
Module 通信部品
    ''' <summary>
    ''' Shared ASCII decoder that turns received byte buffers into strings for splitting.
    ''' </summary>
    Public AsciiEncoder As New System.Text.ASCIIEncoding

    ''' <summary>
    ''' Adds ANCK to the character codes of IN_St, takes the sum mod 64 and adds 0x20, so the result
    ''' is always a printable code from 0x20 to 0x5F. On error it shows a message and returns 0.
    ''' </summary>
    Public Function Set_CHK_SM(ByVal ANCK As Integer, ByVal IN_St As String) As Integer
        On Error GoTo ERR_PTR
        Dim I, K As Integer
        Dim St As String

        K = IN_St.Length
        I = 0
        For Q As Integer = 1 To K
            St = Mid(IN_St, Q, 1)
            I += Asc(Mid(IN_St, Q, 1))
        Next
        ' Example: ANCK = Asc("Z") = 90 and IN_St = "," (44) give 134; 134 mod 64 = 6, and 6 + 32
        ' = 38.
        Set_CHK_SM = (ANCK + I) Mod &H40 + &H20
        Exit Function
ERR_PTR:
        MsgBox("Error Set_CHK_SM(通信部品)")
    End Function

    ''' <summary>
    ''' Buf is passed ByVal, but it still refers to the caller's array, so the caller's bytes are
    ''' zeroed.
    ''' </summary>
    Public Sub Cle_BUF(ByVal Buf() As Byte)
        For I As Integer = 0 To Buf.Length - 1
            Buf(I) = 0
        Next I
    End Sub

    ''' <summary>
    ''' Replaces Buf with a fixed frame for the given code and returns its length. Code -1 gives a
    ''' 6-byte "Z" frame, 1 gives the 9-byte "A,01," frame, and 2 and 3 give 6-byte frames led by
    ''' raw bytes 6 and 21. Code 0 or any other code leaves Buf untouched and returns 0.
    ''' </summary>
    Public Function Get_CMD(ByVal CMD As Integer, ByRef Buf() As Byte) As Integer
        Try
            Dim Ln, Op As Integer
            Select Case CMD
                Case -1
                    Ln = 6
                    ReDim Buf(Ln - 1)
                    Op = Set_CHK_SM(Asc("Z"), ",")
                    Buf(0) = Asc("Z")
                    Buf(1) = Asc(",")
                    Buf(2) = CByte(Op)
                    Buf(3) = Asc(",")
                    Buf(4) = 13
                    Buf(5) = 10
                Case 0
                Case 1
                    Ln = 9
                    ReDim Buf(Ln - 1)
                    ' 65 + (44 + 48 + 49 + 44) = 250; 250 mod 64 = 58, and 58 + 32 = 90.
                    Op = Set_CHK_SM(Asc("A"), ",01,")
                    Buf(0) = Asc("A")
                    Buf(1) = Asc(",")
                    Buf(2) = Asc("0")
                    Buf(3) = Asc("1")
                    Buf(4) = Asc(",")
                    Buf(5) = CByte(Op)
                    Buf(6) = Asc(",")
                    Buf(7) = 13
                    Buf(8) = 10
                Case 2
                    Ln = 6
                    ReDim Buf(Ln - 1)
                    Op = Set_CHK_SM(6, ",")
                    Buf(0) = 6
                    Buf(1) = Asc(",")
                    Buf(2) = CByte(Op)
                    Buf(3) = Asc(",")
                    Buf(4) = 13
                    Buf(5) = 10
                Case 3
                    Ln = 6
                    ReDim Buf(Ln - 1)
                    Op = Set_CHK_SM(21, ",")
                    Buf(0) = 21
                    Buf(1) = Asc(",")
                    Buf(2) = CByte(Op)
                    Buf(3) = Asc(",")
                    Buf(4) = 13
                    Buf(5) = 10
            End Select
            Get_CMD = Ln
        Catch ex As Exception
            MsgBox(ex.Message & " Get_CMD(通信部品)")
        End Try
    End Function

    ''' <summary>
    ''' Snaps each coordinate whose magnitude is below 100 × CadParameters.精度 to exactly 0. If an
    ''' exception occurs, the input is returned unchanged.
    ''' </summary>
    Public Function Send_Zero(ByVal SetXYZ As Point3D) As Point3D
        Dim RtnXYZ As Point3D = SetXYZ
        Try
            If Math.Abs(SetXYZ.x) < CadParameters.精度 * 100 Then SetXYZ.x = 0
            If Math.Abs(SetXYZ.y) < CadParameters.精度 * 100 Then SetXYZ.y = 0
            If Math.Abs(SetXYZ.z) < CadParameters.精度 * 100 Then SetXYZ.z = 0
            RtnXYZ = SetXYZ
        Catch ex As Exception
            MsgBox(ex.Message & " Send_Zero")
        End Try
        Return RtnXYZ
    End Function

    ''' <summary>
    ''' Frame layout is "G," + "sten,x,y,z," + checksum byte + "," + CR LF. The checksum covers "G"
    ''' through the comma after z, and Buf receives the buffer trimmed to the returned length. On an
    ''' exception it shows a message, returns 0 and leaves Buf unchanged.
    ''' </summary>
    Public Function Get_XYZ_CMD(ByVal SetXYZ As Point3D, ByRef Buf() As Byte) As Integer
        Try
            Dim I As Integer
            Dim St As String
            Dim Op As Integer
            Dim Ln As Integer
            Dim Rt_Buf() As Byte

            ReDim Rt_Buf(2048)
            SetXYZ = Send_Zero(SetXYZ)
            St = SetXYZ.sten & "," & Format$(SetXYZ.x, "") & "," & Format$(SetXYZ.y, "") & "," & Format$(SetXYZ.z, "") & ","
            Op = Set_CHK_SM(Asc("G"), "," & St)
            Rt_Buf(0) = Asc("G")
            Rt_Buf(1) = Asc(",")
            ' After the loop I = St.Length + 1. For St = "P1,0,0,0," (9 chars), the checksum lands
            ' at index 11, CR LF at 13 and 14, and Ln = 15.
            For I = 1 To St.Length
                Rt_Buf(I + 1) = CByte(Asc(Mid(St, I, 1)))
            Next
            Rt_Buf(I + 1) = CByte(Op)
            Rt_Buf(I + 2) = Asc(",")
            Rt_Buf(I + 3) = 13
            Rt_Buf(I + 4) = 10
            Ln = I + 5
            ReDim Preserve Rt_Buf(Ln - 1)
            Buf = Rt_Buf
            Get_XYZ_CMD = Ln
        Catch ex As Exception
            MsgBox(ex.Message & " Get_XYZ_CMD")
        End Try
    End Function

    ''' <summary>
    ''' Returns the index of the comma just before the checksum byte when the checksum matches. It
    ''' returns -9 when the first byte is 0, when the sum does not match, or on any error, including
    ''' running past the end of the buffer when no CR is found.
    ''' </summary>
    Public Function VerifyChecksum(ByVal Buf() As Byte) As Integer
        On Error GoTo ERR_PTR
        VerifyChecksum = -9
        If Buf(0) = 0 Then Exit Function
        Dim I As Integer = 0
        Dim Chk As Integer
        Dim ChkSum As Integer = 0
        Dim P_Str As String
        For I = 0 To Buf.Length - 1
            ChkSum = ChkSum + CInt(Buf(I))
            ' The scan stops when the byte three ahead is CR, so the sum covers the leading byte
            ' up to the comma before the checksum, just as Set_CHK_SM does. For a "Z" frame, I = 1
            ' and the byte compared is Buf(2).
            If Buf(I + 3) = &HD Then Exit For
        Next

        Chk = (ChkSum Mod &H40) + &H20
        P_Str = AsciiEncoder.GetString(Buf)
        If Buf(I + 1) = Chk Then VerifyChecksum = I
        Exit Function
ERR_PTR:
        Exit Function
    End Function

    ''' <summary>
    ''' Field 1 goes to sten and fields 2 to 4 are parsed as Double. ctrl1 = 9 marks the point as
    ''' filled, and Out_KDT_Xls_Sheet writes only rows with that mark.
    ''' </summary>
    Public Function Get_XYZ_Buf(ByVal GtDtIdx As Integer, ByVal Buf() As Byte) As Point3D
        On Error GoTo err0
        Dim xyz As Point3D = Nothing
        Dim Com() As String
        Dim idx As Integer

        Dim Bf As String = AsciiEncoder.GetString(Buf)
        idx = 0
        Com = Bf.Split(",")
        idx = 1
        xyz.sten = Com(1)
        xyz.ctrl1 = 9
        idx = 2
        xyz.x = Double.Parse(Com(2))
        idx = 3
        xyz.y = Double.Parse(Com(3))
        idx = 4
        xyz.z = Double.Parse(Com(4))
        Return xyz
err0:
        ' idx records which field failed. Fields 1 to 4 are reset to "" or 0, and Resume Next
        ' carries on with the next field. A failure before the split shows a message and returns
        ' the point as it stands.
        Select Case idx
        Case 0
            MsgBox("Error Get_XYZ_Buf(通信部品)")
            Return xyz
        Case 1
            xyz.sten = ""
        Case 2
            xyz.x = 0
        Case 3
            xyz.y = 0
        Case 4
            xyz.z = 0
        End Select
        Resume Next
    End Function

    ''' <summary>
    ''' Needs runapp.xldoc other than -9. It makes a new sheet and builds a count-by-5 object array,
    ''' one row per point with sten, x, y and z in the first four columns. The array is assigned to
    ''' the range in a single Value write. Points without ctrl1 = 9 get blank rows, so sheet rows
    ''' stay aligned with array indices.
    ''' </summary>
    Public Sub Out_KDT_Xls_Sheet(ByVal xlapp As Excel.Application, ByVal H_GP() As Point3D)
        Dim sheet As Excel.Worksheet

        If runapp.xldoc = -9 Then
            MsgBox("ｴﾗｰ　ｼｰﾄがありません")
            Exit Sub
        End If
        Try
            Try
                xlapp.ScreenUpdating = False
                ExlNewSheetMake(Nothing)
                ExcelParts.ExlKmK_Write(xlapp, -999)

                Dim p_cnt1 As Integer = H_GP.Length
                sheet = xlapp.ActiveSheet
                With sheet
                    Dim c As Excel.Range = .Cells
                    Dim rng As Excel.Range = .Range(c(Exlcell.開始行, Exlcell.路線行), c((p_cnt1 + 7) - 1, Exlcell.備考))
                    Dim cellValues As Array = Array.CreateInstance(GetType(Object), p_cnt1, 5)
                    For i As Integer = 0 To p_cnt1 - 1
                        If H_GP(i).ctrl1 = 9 Then
                            cellValues(i, 0) = H_GP(i).sten
                            cellValues(i, 1) = H_GP(i).x
                            cellValues(i, 2) = H_GP(i).y
                            cellValues(i, 3) = H_GP(i).z
                        Else
                            cellValues(i, 0) = Nothing
                            cellValues(i, 1) = Nothing
                            cellValues(i, 2) = Nothing
                            cellValues(i, 3) = Nothing
                        End If
                    Next
                    ' Events stay off only during the bulk write, and the Catch turns them back on
                    ' if the write throws. The Finally restores ScreenUpdating on every path.
                    ExlEvnt_ONF(False)
                    rng.Value = cellValues
                    ExlEvnt_ONF(True)
                    Runtime.InteropServices.Marshal.ReleaseComObject(rng)
                    Runtime.InteropServices.Marshal.ReleaseComObject(c)
                    Runtime.InteropServices.Marshal.ReleaseComObject(sheet)
                End With
            Catch exc1 As Exception
                ExlEvnt_ONF(True)
                MsgBox(exc1.Message & " Out_KDT_Xls_Sheet1")
            Finally
                xlapp.ScreenUpdating = True
            End Try
        Catch exc As Exception
            MsgBox(exc.Message & " Out_KDT_Xls_Sheet0")
        End Try
    End Sub

    ''' <summary>
    ''' Returns "sten,x,y,z" from a G frame and "" for any other leading field. A frame with fewer
    ''' than five fields raises an error, which shows a message and returns Nothing.
    ''' </summary>
    Public Function Mk_LB_FmBuf(ByVal Buf() As Byte) As String
        On Error GoTo err0
        Dim Str_Elm() As String
        Dim P_Str As String
        Dim LB As String = ""

        P_Str = AsciiEncoder.GetString(Buf)
        Str_Elm = P_Str.Split(",")
        If Str_Elm(0) = "G" Then
            LB = Str_Elm(1) & "," & Str_Elm(2) & "," & Str_Elm(3) & "," & Str_Elm(4)
        End If
        Mk_LB_FmBuf = LB
        Exit Function
err0:
        MsgBox("Error Mk_LB_FmBuf(通信部品)")
    End Function

    ''' <summary>
    ''' Moves Index forward so the point at Index is kept, unless it matches the previous point in
    ''' sten, x, y and z. In that case Index stays put, so the next write overwrites the duplicate.
    ''' Index 0 always advances. Example: if Index = 3 and point 3 equals point 2, Index stays 3.
    ''' </summary>
    Public Sub Poke_SameP_Chk(ByVal Pokexyz() As Point3D, ByRef Index As Integer)
        On Error GoTo err0
        If Index = 0 Then
            Index += 1
            Exit Sub
        End If

        If (Pokexyz(Index).sten = Pokexyz(Index - 1).sten) And (Pokexyz(Index).x = Pokexyz(Index - 1).x) And _
          (Pokexyz(Index).y = Pokexyz(Index - 1).y) And (Pokexyz(Index).z = Pokexyz(Index - 1).z) Then Exit Sub
        Index += 1

        Exit Sub
err0:
        MsgBox("Error Poke_Same_Chk(通信部品)")
    End Sub

    ''' <summary>
    ''' WrkP(0).ctrl0 gives how many leading entries to copy into the new array. A count of 0 yields
    ''' an empty array. A count larger than WrkP throws, which shows a message and returns Nothing.
    ''' </summary>
    Public Function WrkP_To_GetP(ByVal WrkP() As Point3D) As Point3D()
        Dim xyz() As Point3D = Nothing
        Try
            Dim Rtn1() As Point3D
            ReDim Rtn1(WrkP(0).ctrl0 - 1)
            For J As Integer = 0 To Rtn1.Length - 1
                Rtn1(J) = WrkP(J)
            Next
            xyz = Rtn1
        Catch ex As Exception
            MsgBox(ex.Message & " WrkP_To_GetP")
        End Try

        Return xyz
    End Function

End Module
