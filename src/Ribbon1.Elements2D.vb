' Reads 2D drawing element rows from the active worksheet, checks each one, stores the valid ones
' in the shared _2D arrays, and then expands copy and rotational-copy rows into new elements with
' new points. InElement_2D fills the arrays that CreateCopyElem_2D reads: KofE_2D, ElmN_2D,
' ElmNCopy_2D, NofCpy_2D, the offsets and iCon_2D. CreateCopyElem_2D calls CreateCopyPt_2D once
' for each generated copy. CreateCopyPt_2D appends points and wires them to the element just
' appended at index nElm_2D. The counters nElm_2D, nPt_2D and iErr are shared, and the point
' arrays must already hold the sheet's points.
Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Tools.Excel
Imports System.Math
Imports System.Windows.Forms

Partial Public Class Ribbon1
    Inherits RibbonBase

    ''' <summary>
    ''' Converts degrees to radians for the rotational copy in CreateCopyPt_2D: the n-th copy with
    ''' step Dt turns by n*Dt*Pi/180 radians.
    ''' </summary>
    Const Pi As Double = 3.14159265358979
    '
    '
    '
    '
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub InElement_2D()
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim iRec As Integer
        Dim i As Integer
        Dim m0 As Integer
        ' Rec(1) to Rec(8) hold one row's columns 7 to 14, and index 0 is unused. Rec(1) is the
        ' element name and Rec(2) the command; the meaning of Rec(3) to Rec(6) depends on the
        ' command, Rec(7) is the colour and Rec(8) the line kind.
        Dim Rec(8) As String
        ' WkJ(1) to WkJ(3) receive the point indices found for this row, with 0 meaning not found;
        ' only the slots the command uses are refreshed and stored.
        Dim WkJ(3) As Integer
        '
        Dim SheetDat As Microsoft.Office.Interop.Excel.Worksheet
        '
        Try
            ' Scans rows from 45 downward until a /END row or row 10000. Each row is checked and
            ' reported to its cell through OutCellErr, and the row is stored only if no check on
            ' it raised iErr. A second pass then checks that copy sources exist.
            SheetDat = Globals.ThisWorkbook.Application.ActiveSheet
            '
            '要素データの入力
            '
            For i = 1 To 8
                Rec(i) = ""
            Next i
            '
            iRec = 44
            Do
                ' Incrementing before reading makes the first row read 45.
                iRec = iRec + 1
                For i = 7 To 14
                    ' Column i goes to Rec(i - 6), so the column numbers 8 to 14 given to
                    ' OutCellErr point at the cells of Rec(2) to Rec(8).
                    Rec(i - 6) = Trim(SheetDat.Cells(iRec, i).Value)
                Next i
                ' A row with all eight cells empty is skipped, and so is a row whose name starts
                ' with an apostrophe in either width (a comment row). "/END" in any case or width
                ' stops the scan, because StrConv narrows full-width text and UCase folds case.
                If Rec(1) & Rec(2) & Rec(3) & Rec(4) & Rec(5) & _
                Rec(6) & Rec(7) & Rec(8) = "" Then
                ElseIf Left(StrConv(Rec(1), vbNarrow), 1) = "'" Then
                ElseIf UCase(StrConv(Rec(1), vbNarrow)) = "/END" Then
                    ' Records the terminating row so later code knows where element input ended.
                    iRowElm_2D = iRec
                    Exit Do
                Else
                    '
                    '要素のデータの入力
                    '
                    m0 = iErr
                    '
                    If Rec(2) <> "直線" And Rec(2) <> "曲線" And _
                    Rec(2) <> "円" And Rec(2) <> "テキスト" And Rec(2) <> "複写" And _
                    Rec(2) <> "回転複写" Then OutCellErr(iRec, 8, "作図指示が間違っています。 ")

                    '半径の入力チェック
                    If Rec(2) = "円" Then
                        ' An empty radius passes the check; Val("") is 0, so such a circle is
                        ' stored with radius 0.
                        If Rec(4) <> "" Then
                            If Not IsNumeric(Rec(4)) Then
                                OutCellErr(iRec, 10, "半径は数値を入力して下さい。 ")
                            ElseIf Val(Rec(4)) <= 0 Then
                                OutCellErr(iRec, 10, "半径は正値として下さい。 ")
                            End If
                        End If
                    End If
                    'テキスト入力
                    If Rec(2) = "テキスト" Then
                        ' The text rotation angle is optional; left blank, it is stored as 0.
                        If Rec(5) <> "" And Not IsNumeric(Rec(5)) Then _
                                    OutCellErr(iRec, 11, "回転角は数値を入力して下さい。 ")
                    End If
                    ' For a copy, Rec(3) names the source element, Rec(4) and Rec(5) are the x and
                    ' y offsets, and Rec(6) is the count. A blank count passes and stores 0, so
                    ' the For loop in CreateCopyElem_2D runs no times and no copy is made.
                    If Rec(2) = "複写" Then
                        If Rec(4) <> "" And Not IsNumeric(Rec(4)) Then _
                            OutCellErr(iRec, 10, "Δxは数値を入力して下さい。 ")
                        If Rec(5) <> "" And Not IsNumeric(Rec(5)) Then _
                            OutCellErr(iRec, 11, "Δｙは数値を入力して下さい。 ")
                        If Rec(6) <> "" Then
                            If Not IsNumeric(Rec(6)) Then
                                OutCellErr(iRec, 12, "複写回数は数値を入力して下さい。")
                            ElseIf Val(Rec(6)) <= 0 Or Val(Rec(6)) > 99 Then
                                OutCellErr(iRec, 12, "複写回数は1～99を入力して下さい。 ")
                            End If
                        End If
                    End If
                    '回転複写
                    If Rec(2) = "回転複写" Then
                        ' For a rotational copy, Rec(3) names the source, Rec(4) is the centre
                        ' point, Rec(5) is the angle step in degrees and Rec(6) is the count,
                        ' limited like a plain copy.
                        If Rec(5) <> "" And Not IsNumeric(Rec(5)) Then _
                            OutCellErr(iRec, 11, "Δθは数値を入力して下さい。 ")
                        If Rec(6) <> "" Then
                            If Not IsNumeric(Rec(6)) Then
                                OutCellErr(iRec, 12, "複写回数は数値を入力して下さい。")
                            ElseIf Val(Rec(6)) <= 0 Or Val(Rec(6)) > 99 Then
                                OutCellErr(iRec, 12, "複写回数は1～99を入力して下さい。 ")
                            End If
                        End If
                    End If

                    If Rec(2) = "直線" Or Rec(2) = "曲線" Or _
                    Rec(2) = "円" Then
                        ' Thickness applies only to lines, curves and circles; a blank passes and
                        ' becomes 0.
                        If Rec(6) <> "" And Not IsNumeric(Rec(6)) Then
                            OutCellErr(iRec, 12, "数値を入力して下さい。 ")
                        ElseIf Val(Rec(6)) < 0 Then
                            OutCellErr(iRec, 12, "太さは0以上の数値を入力して下さい。 ")
                        End If
                    End If
                    ' The colour number is checked for every command and must lie between 0 and 6.
                    If Rec(7) <> "" Then
                        If Not IsNumeric(Rec(7)) Then
                            OutCellErr(iRec, 13, "数値を入力して下さい。 ")
                        ElseIf Val(Rec(7)) < 0 Then
                            OutCellErr(iRec, 13, "色番号は0以上の数値を入力して下さい。 ")
                        ElseIf Val(Rec(7)) > 6 Then
                            OutCellErr(iRec, 13, "色番号は6以下の数値を入力して下さい。 ")
                        End If
                    End If
                    If Rec(2) = "直線" Or Rec(2) = "曲線" Or _
                    Rec(2) = "円" Then
                        If Rec(8) <> "" Then
                            ' Both the one-character and two-character forms are accepted, and
                            ' LnKd_2D keeps the text exactly as typed.
                            If Rec(8) <> "実" And _
                            Rec(8) <> "破" And Rec(8) <> "鎖" And _
                            Rec(8) <> "実線" And Rec(8) <> "破線" And _
                            Rec(8) <> "鎖線" Then
                                OutCellErr(iRec, 14, "線種は'実'、'破'、'鎖'か'実線'、'破線'、'鎖線'を入力して下さい。 ")
                            End If
                        End If
                    End If
                    '
                    '点番号のチェック
                    If Rec(2) = "直線" Then
                        ' The point must already be among the nPt_2D loaded names; a returned
                        ' index of 0 is treated as an unknown point.
                        SearchPoint(nPt_2D, PtN_2D, Rec(3), WkJ(1))
                        If WkJ(1) = 0 Then
                            OutCellErr(iRec, 9, "点が入力されてません。 ")
                        End If
                        SearchPoint(nPt_2D, PtN_2D, Rec(4), WkJ(2))
                        If WkJ(2) = 0 Then
                            OutCellErr(iRec, 10, "点が入力されてません。 ")
                        End If
                        If WkJ(1) <> 0 And WkJ(2) <> 0 Then
                            ' Compares indices, so the start and end resolve to the same point
                            ' record.
                            If WkJ(1) = WkJ(2) Then
                                OutCellErr(iRec, 9, "始点名と終点名が同じです。 ")
                            End If
                        End If
                    ElseIf Rec(2) = "曲線" Then
                        SearchPoint(nPt_2D, PtN_2D, Rec(3), WkJ(1))
                        If WkJ(1) = 0 Then
                            OutCellErr(iRec, 9, "点が入力されてません。 ")
                        End If
                        SearchPoint(nPt_2D, PtN_2D, Rec(4), WkJ(2))
                        If WkJ(2) = 0 Then
                            OutCellErr(iRec, 10, "点が入力されてません。 ")
                        End If
                        SearchPoint(nPt_2D, PtN_2D, Rec(5), WkJ(3))
                        If WkJ(3) = 0 Then
                            OutCellErr(iRec, 11, "点が入力されてません。 ")
                        End If
                        ' The pairwise checks run only when all three points were found, so a
                        ' missing point does not also report a duplicate.
                        If WkJ(1) <> 0 And WkJ(2) <> 0 And WkJ(3) <> 0 Then
                            If WkJ(1) = WkJ(2) Then
                                OutCellErr(iRec, 9, "始点名と中間名が同じです。 ")
                            End If
                            If WkJ(1) = WkJ(3) Then
                                OutCellErr(iRec, 9, "始点名と終点名が同じです。 ")
                            End If
                            If WkJ(2) = WkJ(3) Then
                                OutCellErr(iRec, 10, "中間点名と終点名が同じです。 ")
                            End If
                        End If
                    ElseIf Rec(2) = "円" Then
                        SearchPoint(nPt_2D, PtN_2D, Rec(3), WkJ(1))
                        If WkJ(1) = 0 Then
                            OutCellErr(iRec, 9, "点が入力されてません。 ")
                        End If
                    ElseIf Rec(2) = "テキスト" Then
                        SearchPoint(nPt_2D, PtN_2D, Rec(3), WkJ(1))
                        If WkJ(1) = 0 Then
                            OutCellErr(iRec, 9, "点が入力されてません。 ")
                        End If
                    ElseIf Rec(2) = "回転複写" Then
                        ' Only the centre point is checked here; the source name in Rec(3) may
                        ' refer to a row further down, so it is checked in the second pass.
                        SearchPoint(nPt_2D, PtN_2D, Rec(4), WkJ(1))
                        If WkJ(1) = 0 Then
                            OutCellErr(iRec, 10, "点が入力されてません。 ")
                        End If
                    End If
                    '
                    If iErr = m0 Then
                        '
                        '要素データの格納
                        '
                        nElm_2D = nElm_2D + 1
                        ' The count is checked after the increment and before any array write. The
                        ' row is stored at all only because iErr still equals m0, the value taken
                        ' before this row's checks.
                        If nElm_2D > MaxElm_2D Then
                            OutCellErr(iRec, 8, "要素数が最大値　" & Str(MaxElm_2D) & "　を超えました。")
                            Exit Sub
                        End If
                        '
                        iRowData_2D(nElm_2D) = iRec
                        ' Each command stores only its own fields; the other arrays keep whatever
                        ' that index held before.
                        ElmN_2D(nElm_2D) = Rec(1)
                        KofE_2D(nElm_2D) = Rec(2)
                        If Rec(2) = "直線" Then
                            iCon_2D(1, nElm_2D) = WkJ(1)
                            iCon_2D(2, nElm_2D) = WkJ(2)
                            Thk_2D(nElm_2D) = Val(Rec(6))
                            Cor_2D(nElm_2D) = Val(Rec(7))
                            LnKd_2D(nElm_2D) = Rec(8)
                        ElseIf Rec(2) = "曲線" Then
                            iCon_2D(1, nElm_2D) = WkJ(1)
                            iCon_2D(2, nElm_2D) = WkJ(2)
                            iCon_2D(3, nElm_2D) = WkJ(3)
                            Thk_2D(nElm_2D) = Val(Rec(6))
                            Cor_2D(nElm_2D) = Val(Rec(7))
                            LnKd_2D(nElm_2D) = Rec(8)
                        ElseIf Rec(2) = "円" Then
                            iCon_2D(1, nElm_2D) = WkJ(1)
                            Rad_2D(nElm_2D) = Val(Rec(4))
                            Thk_2D(nElm_2D) = Val(Rec(6))
                            Cor_2D(nElm_2D) = Val(Rec(7))
                            LnKd_2D(nElm_2D) = Rec(8)
                        ElseIf Rec(2) = "テキスト" Then
                            iCon_2D(1, nElm_2D) = WkJ(1)
                            Cmt_2D(nElm_2D) = Rec(4)
                            Rot_2D(nElm_2D) = Val(Rec(5))
                            Cor_2D(nElm_2D) = Val(Rec(7))
                            LnKd_2D(nElm_2D) = Rec(8)
                        ElseIf Rec(2) = "複写" Then
                            ' The source is kept by name and resolved later, because the source
                            ' row may appear below the copy.
                            ElmNCopy_2D(nElm_2D) = Rec(3)
                            DxCopy_2D(nElm_2D) = Val(Rec(4))
                            DyCopy_2D(nElm_2D) = Val(Rec(5))
                            NofCpy_2D(nElm_2D) = Val(Rec(6))
                        ElseIf Rec(2) = "回転複写" Then
                            ElmNCopy_2D(nElm_2D) = Rec(3)
                            iCon_2D(1, nElm_2D) = WkJ(1)
                            DtCopy_2D(nElm_2D) = Val(Rec(5))
                            NofCpy_2D(nElm_2D) = Val(Rec(6))
                        End If
                    End If
                End If
            Loop Until iRec >= 10000
            '
            If iRec >= 10000 Then
                ' Reached when the rows ran out at 10000 without a /END row; the last row read
                ' becomes the end row.
                MessageBox.Show("点データは" & Str(10000) & "行を超えて入力できません。")
                iRowElm_2D = iRec
            End If
            '
            m0 = iErr
            '
            '複写要素の探索
            '
            For iRec = 1 To nElm_2D
                ' The search covers all stored elements, so a source placed later in the sheet is
                ' found. If the loop finishes without Exit For, i equals nElm_2D + 1 and the name
                ' is reported as missing.
                If KofE_2D(iRec) = "複写" Or KofE_2D(iRec) = "回転複写" Then
                    For i = 1 To nElm_2D
                        If ElmNCopy_2D(iRec) = ElmN_2D(i) Then Exit For
                    Next i
                    If i > nElm_2D Then
                        OutCellErr(iRowData_2D(iRec), 9, "複写する要素名が見つかりません。 ")
                    End If
                End If
            Next iRec
            '
        Catch Ex As Exception
            ' The exception is counted in iErr, just as a validation error would be, so callers
            ' that test iErr see the failure.
            MessageBox.Show("入力処理(InElement2D)で予期しないエラーが発生しました。[" & Ex.Message & "]")
            iErr = iErr + 1
        End Try
    End Sub
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub CreateCopyElem_2D()
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '複写要素を作成する
        '
        Dim iRec As Integer
        ' For each copy row, finds every element named as its source and appends NofCpy_2D new
        ' elements, each with new points. The loop bound nElm_2D is evaluated once, so the
        ' appended copies are never scanned again.
        Dim jRec As Integer, m As Integer
        Dim Dx As Double, Dy As Double, Dt As Double
        ' Xk and Yk hold the source element's point coordinates in slots 1 to 3, indexed like
        ' iCon_2D.
        Dim Xk(3) As Double, Yk(3) As Double
        '
        Try

            '
            '複写要素を探索
            '
            For iRec = 1 To nElm_2D
                '
                '複写要素は次のデータを要素数の最後に追加
                '（１）複写回数との数のデータの複写
                '（２）移動量Ｘ、Ｙを考慮した新しい座標データの入力
                '
                If KofE_2D(iRec) = "複写" Or KofE_2D(iRec) = "回転複写" Then
                    '
                    If KofE_2D(iRec) = "複写" Then
                        ' For a plain copy, Dx and Dy are the step offsets.
                        Dx = DxCopy_2D(iRec)
                        Dy = DyCopy_2D(iRec)
                    Else
                        ' For a rotational copy, Dx and Dy carry the centre point's coordinates
                        ' instead, and Dt is the angle step.
                        Dx = PtX_2D(iCon_2D(1, iRec))
                        Dy = PtY_2D(iCon_2D(1, iRec))
                        Dt = DtCopy_2D(iRec)
                    End If
                    '
                    '複写元の要素を探す
                    '
                    For jRec = 1 To nElm_2D
                        ' Every element whose name matches is copied, so duplicate names each
                        ' produce their own copies.
                        If ElmNCopy_2D(iRec) = ElmN_2D(jRec) Then
                            '
                            '複写の座標軸を探す
                            '
                            For m = 1 To 3
                                ' Slots with index 0 are skipped and keep their previous contents;
                                ' CreateCopyPt_2D reads only as many slots as the source kind
                                ' uses.
                                If iCon_2D(m, jRec) <> 0 Then
                                    Xk(m) = PtX_2D(iCon_2D(m, jRec))
                                    Yk(m) = PtY_2D(iCon_2D(m, jRec))
                                End If
                            Next m
                            '
                            '複写回数と複写点データを再生成
                            '
                            For m = 1 To NofCpy_2D(iRec)
                                ' Checked before the increment, so nElm_2D never passes MaxElm_2D
                                ' here.
                                If nElm_2D + 1 > MaxElm_2D Then
                                    OutCellErr(iRowData_2D(iRec), 8, "複写要素の生成で、要素数が最大値　" & Str(MaxElm_2D) & "　を超えました。")
                                    Exit Sub
                                End If
                                nElm_2D = nElm_2D + 1
                                ' The name is "c", the copy number and the source name; for
                                ' example, copy 3 of "L1" becomes "c3L1", since Trim removes the
                                ' leading space that Str adds.
                                ElmN_2D(nElm_2D) = "c" & Trim(Str(m)) & ElmN_2D(jRec)
                                '
                                KofE_2D(nElm_2D) = KofE_2D(jRec)
                                Thk_2D(nElm_2D) = Thk_2D(jRec)
                                Cor_2D(nElm_2D) = Cor_2D(jRec)
                                LnKd_2D(nElm_2D) = LnKd_2D(jRec)
                                ' Must follow the increment, because CreateCopyPt_2D writes the
                                ' new point indices into iCon_2D at the current nElm_2D.
                                Call CreateCopyPt_2D(KofE_2D(iRec), m, iRec, jRec, Dx, Dy, Dt, Xk, Yk)
                                '
                                If KofE_2D(jRec) = "円" Then
                                    Rad_2D(nElm_2D) = Rad_2D(jRec)
                                ElseIf KofE_2D(jRec) = "テキスト" Then
                                    Cmt_2D(nElm_2D) = Cmt_2D(jRec)
                                    Rot_2D(nElm_2D) = Rot_2D(jRec)
                                ElseIf KofE_2D(jRec) = "複写" Or KofE_2D(jRec) = "回転複写" Then
                                    ' A source that is itself a copy stops the whole routine,
                                    ' including any remaining copy rows.
                                    OutCellErr(iRowData_2D(iRec), 8, "複写データの複写はできません。")
                                    Exit Sub
                                End If
                                '
                            Next m
                        End If
                    Next jRec
                End If
            Next iRec
            '
        Catch Ex As Exception
            MessageBox.Show("複写データの生成で予期しないエラーが発生しました。[" & Ex.Message & "]")
            iErr = iErr + 1
        End Try
        '
    End Sub
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub CreateCopyPt_2D(ByVal CmdofCopy As String, ByVal n As Integer, _
    ByVal iElm As Integer, ByVal jElm As Integer, _
    ByVal Dx As Double, ByVal Dy As Double, ByVal Dt As Double, _
    ByRef X() As Double, ByRef Y() As Double)
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '
        Dim k As Integer, L As Integer
        ' Appends L new points for the element at nElm_2D and sets each one to the source point
        ' moved n steps, either shifted by Dx and Dy or turned about the centre (Dx, Dy) by n*Dt
        ' degrees.
        Dim Dr As Double, Rx As Double, Ry As Double
        '
        '
        Try
            ' L is the number of points each kind uses: 2 for a line, 3 for a curve and 1 for a
            ' circle or text.
            If KofE_2D(jElm) = "直線" Then
                L = 2
            ElseIf KofE_2D(jElm) = "曲線" Then
                L = 3
            ElseIf KofE_2D(jElm) = "円" Then
                L = 1
            ElseIf KofE_2D(jElm) = "テキスト" Then
                L = 1
            End If
            ' All L points are checked against the limit before any is appended, so a partial copy
            ' is never written.
            If nPt_2D + L > MaxPt_2D Then
                iErr = iErr + 1
                OutCellErr(iRowData_2D(iElm), 8, "複写要素の生成で、点数が最大値　" & Str(MaxPt_2D) & "　を超えました。")
                Exit Sub
            End If
            '
            '複写点座標データの再生（Nは複写回数）
            '
            For k = 1 To L
                nPt_2D = nPt_2D + 1
                ' A generated point's name is its own index; for example, index 57 is named "57".
                PtN_2D(nPt_2D) = Trim(Str(nPt_2D))
                iCon_2D(k, nElm_2D) = nPt_2D
                '
                If CmdofCopy = "複写" Then
                    ' For example, X(k) = 5, Dx = 2 and n = 3 give 5 + 3 * 2 = 11.
                    PtX_2D(nPt_2D) = X(k) + n * Dx
                    PtY_2D(nPt_2D) = Y(k) + n * Dy
                Else
                    ' Rx and Ry are the offsets from the centre. With n = 1 and Dt = 90, the point
                    ' (10, 0) about centre (0, 0) gives Dr = Pi/2, so X = 0 + 10*0 + 0*1 = 0 and Y
                    ' = 0 - 10*1 + 0*0 = -10.
                    Dr = n * Dt * Pi / 180
                    Rx = X(k) - Dx
                    Ry = Y(k) - Dy
                    PtX_2D(nPt_2D) = Dx + Rx * Cos(Dr) + Ry * Sin(Dr)
                    PtY_2D(nPt_2D) = Dy - Rx * Sin(Dr) + Ry * Cos(Dr)
                End If
            Next k
            '
        Catch Ex As Exception
            ' The message is shown and iErr is raised, so the caller's later steps can see the
            ' failure.
            MessageBox.Show("複写点の生成・2Dで予期しないエラーが発生しました、[" & Ex.Message & "]")
            iErr = iErr + 1
        End Try
        '
    End Sub

End Class
