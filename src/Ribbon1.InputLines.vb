' Reads three blocks of the active Excel sheet (points in rows 36–46, columns B–D; lines in rows
' 36–45, columns G–L; calculation commands in rows 58–67, columns G–I) and appends each accepted
' row to shared 1-based arrays such as PtN_Ln, LineN_Ln and Cmd_Ln. In each block, blank rows are
' skipped, rows whose first cell starts with an apostrophe are comments, and "/END" stops the
' block. A row is stored only when the shared error count iErr is unchanged after its checks.
' Points must be read before lines, and both before commands, because later blocks look up names
' already stored by earlier ones.
Imports System.Math
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

#Region "変数宣言"

#End Region

#Region "点データ入力"
    '#####点データを読み込む#####
    Private Sub InPoint_Lines()
        ' Whichever sheet is active when the routine runs is read; no sheet is selected by name.
        Dim ANgSht As Excel.Worksheet  '座標計算入力シート
        Dim Buffer(3) As String        'セルのデータバッファ
        Dim iRow As Integer
        Dim iWk As Integer
        ' Holds iErr as it was before this row's checks, so a changed iErr marks the row as
        ' rejected.
        Dim piErr As Integer           '処理前エラー件数
        Dim istr As Integer            '検索された点番号
        Try
            '座標計算入力シートの作成   
            ANgSht = Globals.ThisWorkbook.Application.ActiveSheet
            For ix = 1 To 3
                Buffer(ix) = ""
            Next
            ' Eleven point rows, 36 through 46, are scanned; a "/END" row can stop earlier.
            For irow = 36 To 46
                For iWk = 2 To 4
                    ' Columns 2–4 (B–D) fill Buffer(1)–Buffer(3) as name, X and Y; Buffer(0) is
                    ' never used.
                    Buffer(iWk - 1) = Trim(ANgSht.Cells(irow, iWk).Value)
                Next
                ' The concatenation is empty only when all three cells are empty.
                If Buffer(1) & Buffer(2) & Buffer(3) = "" Then     'ブランク？
                    '空の行処理
                Else
                    ' StrConv with vbNarrow turns full-width characters into half-width, so a
                    ' full-width apostrophe also marks a comment row.
                    If Left$(StrConv(Buffer(1), vbNarrow), 1) = "'" Then 'コメント?
                        'コメントの場合、処理なし
                    Else
                        ' The match ignores case and width, and Exit Sub skips every row below
                        ' this one.
                        If UCase(StrConv(Buffer(1), vbNarrow)) = "/END" Then Exit Sub
                        '処理前エラー件数の保存
                        piErr = iErr

                        ' An X or Y cell may be left blank; Val("") gives 0, so a blank coordinate
                        ' is stored as 0.
                        If Buffer(1) = "" Then OutCellErr(irow, 2, "点名を入力して下さい。 ")
                        If Buffer(2) <> "" And Not IsNumeric(Buffer(2)) Then
                            OutCellErr(irow, 3, "数値を入力して下さい。 ")
                        End If
                        If Buffer(3) <> "" And Not IsNumeric(Buffer(3)) Then
                            OutCellErr(irow, 4, "数値を入力して下さい。 ")
                        End If

                        If iErr = piErr Then   'エラー数が増加しているか
                            '点名の検索
                            Call SearchPoint(nPt_Ln, PtN_Ln, Buffer(1), istr)
                            ' A nonzero index means the name is already stored, so the same point
                            ' name cannot be registered twice.
                            If istr <> 0 Then OutCellErr(irow, 2, "点名が重複しています。 ") 'エラー[点番号重複]
                            '点データの保存
                            If iErr = piErr Then  'エラーの増減をチェック
                                ' The count is raised before the limit test, so arrays are written
                                ' only while nPt_Ln is at most MaxPt_Ln; the first row past the
                                ' limit reports the error and ends the block.
                                nPt_Ln = nPt_Ln + 1
                                If nPt_Ln > MaxPt_Ln Then
                                    OutCellErr(irow, 2, "点数が最大値　" & Str(MaxPt_Ln) & "　を超えました。")
                                    Exit Sub
                                End If         '上限チェック
                                PtN_Ln(nPt_Ln) = Buffer(1)
                                PtX_Ln(nPt_Ln) = Val(Buffer(2))
                                PtY_Ln(nPt_Ln) = Val(Buffer(3))
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception ends the whole block and adds one to iErr, so the caller sees a
            ' failure even though no cell was marked.
            MessageBox.Show("入力処理(InPoint_Lines)で予期しないエラーが発生しました。" & _
                            "[" & ex.Message & "]")
            iErr = iErr + 1
        End Try
    End Sub
#End Region

#Region "線データ入力"
    '#####線データを読み込む#####
    Private Sub InLines_Lines()
        Dim ANgSht As Excel.Worksheet  '座標計算入力シート
        Dim Buffer(6) As String        'セルのデータバッファ
        Dim iRow As Integer
        Dim iWk As Integer
        Dim piErr As Integer           '処理前エラー件数
        Dim istr As Integer            '検索された点番号
        Dim iPtNo(2) As Integer        '点番号

        Try
            '座標計算入力シートの作成   
            ANgSht = Globals.ThisWorkbook.Application.ActiveSheet
            For ix = 1 To 6
                Buffer(ix) = ""
            Next
            ' Ten line rows, 36 through 45, one fewer than the point block.
            For irow = 36 To 45
                For iWk = 7 To 12
                    ' Columns 7–12 (G–L) fill Buffer(1)–Buffer(6) as line name, point 1, point 2,
                    ' thickness, colour number and line type.
                    Buffer(iWk - 6) = Trim(ANgSht.Cells(irow, iWk).Value)
                Next

                If Buffer(1) & Buffer(2) & Buffer(3) & Buffer(4) & Buffer(5) & Buffer(6) = "" Then      'ブランク？
                    'コマンドなしの場合、処理なし
                Else
                    If Left$(StrConv(Buffer(1), vbNarrow), 1) = "'" Then 'コメント?
                        'コメントの場合、処理なし
                    Else
                        If UCase(StrConv(Buffer(1), vbNarrow)) = "/END" Then Exit Sub
                        '処理前エラー件数の保存
                        piErr = iErr

                        If Buffer(1) = "" Then OutCellErr(irow, 7, "線名を入力して下さい。 ")
                        '点１の検索
                        Call SearchPoint(nPt_Ln, PtN_Ln, Buffer(2), iPtNo(1))
                        If iPtNo(1) = 0 Then OutCellErr(irow, 8, "点1が入力されてません。 ")
                        '点２の検索
                        Call SearchPoint(nPt_Ln, PtN_Ln, Buffer(3), iPtNo(2))
                        If iPtNo(2) = 0 Then OutCellErr(irow, 9, "点2が入力されてません。 ")

                        ' Coordinates are compared only when both endpoints were found, so index 0
                        ' is never used on PtX_Ln or PtY_Ln.
                        If iPtNo(1) <> 0 And iPtNo(2) <> 0 Then
                            If iPtNo(1) = iPtNo(2) Then
                                OutCellErr(irow, 8, "点1と点2が同じです。 ") '点１＝点２でエラー[線の点１＝点２]
                            End If
                            ' When both names are the same point, its coordinates are equal too,
                            ' so column 8 receives both this and the previous message.
                            If PtX_Ln(iPtNo(1)) = PtX_Ln(iPtNo(2)) And _
                                PtY_Ln(iPtNo(1)) = PtY_Ln(iPtNo(2)) Then
                                OutCellErr(irow, 8, "点1と点2が同じ座標値です。 ") '点１＝点２でエラー[線の点１＝点２]
                            End If
                        End If

                        ' A blank thickness is not numeric-checked and Val gives 0, which passes;
                        ' for example "-1" is numeric, Val gives -1 and the second branch rejects
                        ' it.
                        If Buffer(4) <> "" And Not IsNumeric(Buffer(4)) Then
                            OutCellErr(irow, 10, "数値を入力して下さい。 ") '数値でないエラー
                        ElseIf Val(Buffer(4)) < 0 Then
                            OutCellErr(irow, 10, "太さは0以上の数値を入力して下さい。 ")
                        End If

                        ' Colour numbers 0 through 6 inclusive are accepted; a blank cell skips
                        ' all checks and stores 0.
                        If Buffer(5) <> "" Then
                            If Not IsNumeric(Buffer(5)) Then
                                OutCellErr(irow, 11, "数値を入力して下さい。 ") '数値でないエラー
                            ElseIf Val(Buffer(5)) < 0 Then
                                OutCellErr(irow, 11, "色番号は0以上の数値を入力して下さい。 ")
                            ElseIf Val(Buffer(5)) > 6 Then
                                OutCellErr(irow, 11, "色番号は6以下の数値を入力して下さい。 ")
                            End If
                        End If

                        If Buffer(6) <> "" Then
                            ' Only these six exact strings pass, in short or long form; no width
                            ' conversion is applied, and a blank type is stored as an empty
                            ' string.
                            If Buffer(6) <> "実" And Buffer(6) <> "破" And _
                            Buffer(6) <> "鎖" And Buffer(6) <> "実線" And _
                            Buffer(6) <> "破線" And Buffer(6) <> "鎖線" Then
                                OutCellErr(irow, 12, _
                                "線種は'実'、'破'、'鎖'か'実線'、'破線'、'鎖線'を入力して下さい。 ")
                            End If
                        End If

                        If iErr = piErr Then   'エラー数が増加しているか()
                            ' The duplicate-name lookup runs only after every other check on the
                            ' row has passed.
                            Call SearchLine(nLine_Ln, LineN_Ln, Buffer(1), istr)
                            If istr <> 0 Then
                                OutCellErr(irow, 7, "線の名称が重複しています。 ") 'エラー[線名重複]
                            Else
                                '線データの保存
                                nLine_Ln = nLine_Ln + 1
                                ' As with points, the count is raised first and the arrays are
                                ' written only while it stays within MaxLine_Ln.
                                If nLine_Ln > MaxLine_Ln Then
                                    OutCellErr(irow, 7, "線の数が最大値　" & Str(MaxLine_Ln) & "　を超えました。")
                                    Exit Sub
                                End If         '上限チェック
                                LineN_Ln(nLine_Ln) = Buffer(1)
                                ' iCon_Ln holds the two endpoint indexes into the point arrays,
                                ' not the point names.
                                iCon_Ln(1, nLine_Ln) = iPtNo(1)
                                iCon_Ln(2, nLine_Ln) = iPtNo(2)
                                Thk_Ln(nLine_Ln) = Val(Buffer(4))
                                Cor_Ln(nLine_Ln) = Val(Buffer(5))   'Integer 変換
                                LnKd_Ln(nLine_Ln) = Buffer(6)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("入力処理(InLines_Lines)で予期しないエラーが発生しました。" & _
                            "[" & ex.Message & "]")
            iErr = iErr + 1
        End Try
    End Sub

#End Region


#Region "計算データ入力"
    '#####計算データを読み込む#####
    Private Sub InCmd_Lines()
        Dim ANgSht As Excel.Worksheet  '座標計算入力シート
        Dim Buffer(3) As String        'セルのデータバッファ
        Dim iRow As Integer
        Dim iWk As Integer
        Dim piErr As Integer           '処理前エラー件数
        Dim istr As Integer            '検索された点登録番号
        Dim istr2 As Integer           '検索された点登録番号

        Dim iPtNo(2) As Integer        '点1の番号
        Dim iLnNo(2) As Integer        '線１と線2の線番号

        Try
            '座標計算入力シートの作成   
            ANgSht = Globals.ThisWorkbook.Application.ActiveSheet
            For ix = 1 To 3
                Buffer(ix) = ""
            Next
            ' Command rows 58–67 use columns 7–9 (G–I) as kind, name 1 and name 2.
            For irow = 58 To 67
                For iWk = 7 To 9
                    Buffer(iWk - 6) = Trim(ANgSht.Cells(irow, iWk).Value)
                Next
                If Buffer(1) & Buffer(2) & Buffer(3) = "" Then      'ブランク？
                    'コマンドなしの場合、処理なし
                Else
                    If Left$(StrConv(Buffer(1), vbNarrow), 1) = "'" Then 'コメント?
                        'コメントの場合、処理なし
                    Else
                        If UCase(StrConv(Buffer(1), vbNarrow)) = "/END" Then Exit Sub
                        '処理前エラー件数の保存
                        piErr = iErr

                        If Buffer(1) = "" Then OutCellErr(irow, 7, "計算種別を入力して下さい。 ")
                        If Buffer(2) = "" Then OutCellErr(irow, 8, "名称1を入力して下さい。 ")
                        If Buffer(3) = "" Then OutCellErr(irow, 9, "名称2を入力して下さい。 ")

                        ' The kind decides how the two names are read: two line names for the
                        ' first pair of kinds, a point then a line for "垂線", and a line then a
                        ' number for "比率"; any other kind is an error.
                        If Buffer(1) = "交点" Or Buffer(1) = "線間隔" Then
                            '線1、線２の検索
                            Call SearchLine(nLine_Ln, LineN_Ln, Buffer(2), iLnNo(1))
                            If iLnNo(1) = 0 Then OutCellErr(irow, 8, "線1が入力されていません。")
                            '線2
                            Call SearchLine(nLine_Ln, LineN_Ln, Buffer(3), iLnNo(2))
                            If iLnNo(2) = 0 Then OutCellErr(irow, 9, "線2が入力されていません。")
                        ElseIf Buffer(1) = "垂線" Then
                            '点の検索
                            Call SearchPoint(nPt_Ln, PtN_Ln, Buffer(2), iPtNo(1))
                            If iPtNo(1) = 0 Then OutCellErr(irow, 8, "点が入力されてません。 ")
                            '線の検索
                            Call SearchLine(nLine_Ln, LineN_Ln, Buffer(3), iLnNo(2))
                            If iLnNo(2) = 0 Then OutCellErr(irow, 9, "線2が入力されていません。")
                        ElseIf Buffer(1) = "比率" Then
                            Call SearchLine(nLine_Ln, LineN_Ln, Buffer(2), iLnNo(1))
                            If iLnNo(1) = 0 Then OutCellErr(irow, 8, "線1が入力されていません。")

                            ' IsNumeric("") is False, so a blank ratio is reported twice in column
                            ' 9, here and by the earlier blank check.
                            If Not IsNumeric(Buffer(3)) Then
                                OutCellErr(irow, 9, "比率は数値を入力して下さい。 ")
                            End If
                        Else
                                OutCellErr(irow, 7, "計算種別が間違っています。 ")
                        End If

                        If iErr = piErr Then
                            ' The same-line test runs only after both lines were found; a row
                            ' failing it is reported and not stored.
                            If (Buffer(1) = "交点" Or Buffer(1) = "線間隔") And iLnNo(1) = iLnNo(2) Then 'エラー[線の線１＝線２]
                                OutCellErr(irow, 8, "線1と線2が同じです。")
                            Else
                                nCmd_Ln = nCmd_Ln + 1
                                Cmd_Ln(nCmd_Ln) = Buffer(1)
                                ' The sheet row of each stored command is kept alongside it.
                                iRowCm(nCmd_Ln) = irow

                                ' iCm1_Ln holds a line index or a point index depending on the
                                ' kind, so readers must check Cmd_Ln first; for "比率" the ratio
                                ' goes to dCm2_Ln and iCm2_Ln is not written.
                                If Buffer(1) = "交点" Or Buffer(1) = "線間隔" Then
                                    iCm1_Ln(nCmd_Ln) = iLnNo(1)
                                    iCm2_Ln(nCmd_Ln) = iLnNo(2)
                                ElseIf Buffer(1) = "垂線" Then
                                    iCm1_Ln(nCmd_Ln) = iPtNo(1)
                                    iCm2_Ln(nCmd_Ln) = iLnNo(2)
                                ElseIf Buffer(1) = "比率" Then
                                    iCm1_Ln(nCmd_Ln) = iLnNo(1)
                                    dCm2_Ln(nCmd_Ln) = Val(Buffer(3))
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("入力処理(InCmd_Lines)で予期しないエラーが発生しました。" & _
                            "[" & ex.Message & "]")
            iErr = iErr + 1
        End Try
    End Sub

#End Region

#Region "点･線･弧･面検索サブルーチン"
    '線検索［線数NOL,線名LineN,検索線名SerName,戻り検索番号No］
    Private Sub SearchLine(ByVal NofL As Object, ByVal LnName() As Object, _
                           ByVal SerName As Object, ByRef No As Object)
        ' Scans LnName(1) to LnName(NofL) in order and returns the index of the first equal name,
        ' so with LnName(1)="A" and LnName(2)="B", searching "B" gives 2. When NofL is 0 the loop
        ' does not run and 0 is returned.
        Dim i As Integer
        For i = 1 To NofL
            If LnName(i) = SerName Then
                No = i
                Exit Sub
            End If
        Next
        No = 0       '見つからない場合はEnｄサブせず＝０
    End Sub

#End Region


End Class
