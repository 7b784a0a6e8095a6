' Reads plotting control values and a list of named 2D points from fixed cells of the active
' worksheet into fields shared across Ribbon1, checking each cell as it goes. InCntl fills slots
' indexed by iPss from rows 8 to 37, and the lower rows are read differently depending on iPss.
' InPoint_2D scans rows 41 to 250 of columns 2 to 4. It appends each accepted point to PtN_2D,
' PtX_2D and PtY_2D, counts them in nPt_2D, and records in iRowPt_2D the row where reading
' stopped. Bad cells are reported through OutCellErr, and an unexpected exception adds one to
' iErr.
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

#Region "パーツ=入力"

    ''' <summary>
    ''' Upper bound on stored 2D points, so the point arrays are written at indexes 1 through 125
    ''' only. The scanned rows 41 to 250 can hold 210 rows, which is more than this limit.
    ''' </summary>
    Private Const MaxPt_2D As Integer = 125
    '*******************************************************************************
    'プロシージャ概要：　入力処理
    '　　戻り値：　なし
    '　　機能： 制御パラメータを取得する
    '　　　　　エラーがある場合、変数 iErr を加算する。
    '*******************************************************************************
    Private Sub InCntl()
        '*******************************************************************************
        '変数宣言
        '*******************************************************************************
        Dim sCell As String
        Dim i As Int32                      'ループカウンタ
        Dim j As Int32                      'ループカウンタ

        '*******************************************************************************
        'データ部
        '*******************************************************************************
        sCell = ""                          '初期化

        Try
            With CType(Globals.ThisWorkbook.Application.ActiveSheet, Excel.Worksheet)

                '******************************
                'Xo Yo Scale
                '******************************
                i = 8                   '行
                ' Column 3 holds Xo and column 4 holds Yo, both read from row 8.
                For j = 3 To 4      '列
                    ' CStr of an empty cell's Nothing value gives an empty string, so a blank cell
                    ' reaches the empty-input branch below.
                    sCell = Trim(CStr(.Cells(i, j).Value))

                    If sCell <> "" Then                         '入力ありの時
                        If IsNumeric(sCell) = True Then         '入力さられたデータが数値である時
                            If j = 3 Then                        'Xo
                                ' The value is stored before its range check. An out-of-range Xo
                                ' such as 300 stays in Xo(iPss) while the error is reported on the
                                ' cell.
                                Xo(iPss) = Val(sCell)
                                If Xo(iPss) < 0 Or Xo(iPss) > 297 Then         '
                                    Call OutCellErr(i, j, "Xoは0～297の範囲で指定して下さい。")
                                End If
                            Else                                'Yo
                                Yo(iPss) = Val(sCell)
                                If Yo(iPss) < 0 Or Yo(iPss) > 210 Then         '
                                    Call OutCellErr(i, j, "Yoは0～210の範囲で指定して下さい。")
                                End If
                            End If
                        Else
                            Call OutCellErr(i, j, "数値を入力して下さい。")  '入力さられたデータが数値ではない時
                        End If
                    Else        '入力なしの時
                        ' Only the sheet cell is set to zero. Xo(iPss) or Yo(iPss) is not assigned
                        ' here and keeps whatever it held before.
                        .Cells(i, j).Value = 0.0
                    End If
                Next

                '******************************
                'R  G  B
                '******************************
                For i = 13 To 18        '行
                    ' Rows 13 to 18 give six colour entries, and columns 4, 5 and 6 are red, green
                    ' and blue.
                    For j = 4 To 6       '列
                        sCell = Trim(CStr(.Cells(i, j).Value))

                        If sCell <> "" Then                         '入力ありの時
                            If IsNumeric(sCell) = True Then         '入力さられたデータが数値である時
                                If j = 4 Then                        'R
                                    If Val(sCell) < 0 Or Val(sCell) > 255 Then         '
                                        Call OutCellErr(i, j, "0～255の値を指定して下さい。")
                                    Else
                                        ' Unlike Xo and Yo, a colour is stored only when it passes
                                        ' the range check. Row i maps to index i - 12, so row 13
                                        ' is entry 1 and row 18 is entry 6.
                                        iRed(i - 12, iPss) = Val(sCell)
                                    End If
                                ElseIf j = 5 Then                      'G
                                    If Val(sCell) < 0 Or Val(sCell) > 255 Then         '
                                        Call OutCellErr(i, j, "0～255の値を指定して下さい。")
                                    Else
                                        iGreen(i - 12, iPss) = Val(sCell)
                                    End If
                                Else                                  'B
                                    If Val(sCell) < 0 Or Val(sCell) > 255 Then         '
                                        Call OutCellErr(i, j, "0～255の値を指定して下さい。")
                                    Else
                                        iBlue(i - 12, iPss) = Val(sCell)
                                    End If
                                End If
                            Else                                                           '入力さられたデータが数値ではない時
                                Call OutCellErr(i, j, "数値を入力して下さい。 ")
                            End If
                        Else                                                               '入力なしの時
                            ' As with Xo and Yo, a blank colour cell is zeroed on the sheet but
                            ' the colour array is left unchanged.
                            .Cells(i, j).Value = 0.0
                        End If
                    Next
                Next

                '******************************
                'S1 s2 s3 s4
                '******************************
                i = 24                  '行
                For j = 3 To 4       '列
                    sCell = Trim(CStr(.Cells(i, j).Value))

                    If sCell <> "" Then                         '入力ありの時
                        If IsNumeric(sCell) = True Then         '入力さられたデータが数値である時
                            ' Column 3 maps to Scale(1, iPss) and column 4 to Scale(2, iPss). Any
                            ' numeric value is accepted here, including zero and negatives.
                            Scale(j - 2, iPss) = Val(sCell)
                        Else
                            Call OutCellErr(i, j, "数値を入力して下さい。 ")  '入力さられたデータが数値ではない時
                        End If
                    Else
                        .Cells(i, j).Value = 0.0
                    End If
                Next

                '******************************
                '特殊点表示
                '******************************
                If iPss = 1 Or iPss = 3 Then                    '左、下のイベントマージだけ

                    ' In this branch, iPss 1 or 3, row 29 is read as two text flags. Every other
                    ' iPss reads row 29 as an xs/xe range and also reads rows 32 and 37.
                    i = 29                  '行
                    For j = 3 To 4       '列
                        sCell = Trim(CStr(.Cells(i, j).Value))

                        If sCell <> "" Then                         '入力ありの時
                            If sCell = "出力" Then
                                ' Only the text 出力 sets the flag. A blank cell leaves iSpNOut
                                ' unchanged rather than clearing it to zero.
                                iSpNOut(j - 2, iPss) = 1
                            Else
                                Call OutCellErr(i, j, "出力する場合は出力と入力して下さい。")  '入力さられたデータが出力ではない時
                            End If
                        End If
                    Next

                Else

                    '左、下以外、y方向

                    i = 29                  '行
                    For j = 3 To 4       '列
                        sCell = Trim(CStr(.Cells(i, j).Value))

                        If sCell <> "" Then                         '入力ありの時
                            If IsNumeric(sCell) = True Then         '入力さられたデータが数値である時
                                If j = 3 Then                        'xs
                                    Regx(1) = Val(sCell)
                                Else                                'xe
                                    Regx(2) = Val(sCell)
                                End If
                            Else                                               '入力さられたデータが数値ではない時
                                Call OutCellErr(i, j, "数値を入力して下さい。 ")
                            End If
                        End If
                    Next

                    ' The error is attached to xe in column 4 of row 29. The test also runs when both
                    ' cells are blank, so Regx must already hold xs < xe or the row is flagged.
                    If Regx(2) <= Regx(1) Then         '
                        ' The error is reported against the xe cell even when only xs is wrong.
                        Call OutCellErr(i, 4, "xs<xeとして下さい。")
                    End If

                    '*******************************
                    '左、下　ｘ方向の切り取り　yu
                    '*******************************
                    i = 32                  '行
                    For j = 3 To 4       '列
                        sCell = Trim(CStr(.Cells(i, j).Value))

                        If sCell <> "" Then                         '入力ありの時
                            If IsNumeric(sCell) = True Then         '入力さられたデータが数値である時
                                If j = 3 Then                        'yu
                                    Regy(1) = Val(sCell)
                                Else                                'yl
                                    Regy(2) = Val(sCell)
                                End If
                            Else                                               '入力さられたデータが数値ではない時
                                Call OutCellErr(i, j, "数値を入力して下さい。 ")
                            End If
                        End If
                    Next

                    ' The order test is skipped when both values are zero, so a blank row 32 with
                    ' untouched zeros passes. With 10 in column 3 and 5 in column 4, Regy(2) <=
                    ' Regy(1) holds and the row is flagged.
                    If (Regy(1) <> 0 Or Regy(2) <> 0) And Regy(2) <= Regy(1) Then
                        Call OutCellErr(i, 4, "yu > yl として下さい。")
                    End If

                    '*******************************
                    '２次元スケーリング倍率
                    '*******************************
                    i = 37                  '行
                    For j = 3 To 4       '列
                        sCell = Trim(CStr(.Cells(i, j).Value))

                        If sCell <> "" Then                         '入力ありの時
                            If IsNumeric(sCell) = True Then         '入力さられたデータが数値である時
                                ' Zero is rejected along with negatives, so Scalx and Scaly only
                                ' ever receive values above zero from this code.
                                If Val(sCell) > 0 Then
                                    If j = 3 Then               ' Scalx
                                        Scalx = Val(sCell)
                                    Else                        ' Scaly
                                        Scaly = Val(sCell)
                                    End If
                                Else
                                    Call OutCellErr(i, j, " 正の数値を入力して下さい。 ")
                                End If
                            Else                                               '入力さられたデータが数値ではない時
                                Call OutCellErr(i, j, " 数値を入力して下さい。 ")
                            End If
                        End If
                    Next
                End If
            End With

        Catch ex As Exception
            ' The message shows the exception text, and the counter below lets callers detect that
            ' reading did not finish.
            MessageBox.Show("入力処理(InCntl)で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1         ' エラーがある場合、フラグを加算する
        End Try
    End Sub

    '*******************************************************************************
    'プロシージャ概要：入力処理
    '　　引数：　なし
    '　　戻り値：　なし
    '　　機能：　点情報を取得する
    '　　　　　エラーがある場合、変数 iErr を加算する。
    '*******************************************************************************
    Private Sub InPoint_2D()

        '*******************************************************************************
        '変数宣言
        '*******************************************************************************
        Dim wk_Pt As String
        Dim wk_X As String, wk_Y As String
        Dim i As Int32          'ループカウンタ
        ' Holds iErr as it was before the current row's checks. Comparing against it later tells
        ' whether this row raised any new error.
        Dim piErr As Int32      'エラーカウンタ
        Dim j As Int32
        Dim iSame As Int32      '重複点検索結果
        Dim sNew As String      '新データ

        '*******************************************************************************
        'データ部
        '*******************************************************************************
        wk_Pt = ""              '初期化
        wk_X = ""               '初期化
        wk_Y = ""               '初期化

        Try

            With CType(Globals.ThisWorkbook.Application.ActiveSheet, Excel.Worksheet)
                ' The counter is increased at the top of the loop, so the first row read is 41.
                i = 40
                Do
                    i = i + 1
                    ' Point name, X and Y are read from columns 2, 3 and 4 of the same row.
                    j = 2
                    wk_Pt = Trim(CStr(.Cells(i, j).Value))
                    wk_X = Trim(CStr(.Cells(i, j + 1).Value))
                    wk_Y = Trim(CStr(.Cells(i, j + 2).Value))
                    sNew = wk_Pt & wk_X & wk_Y

                    ' A fully blank row is skipped but does not end the scan. Only /END or the row
                    ' limit stops it.
                    If sNew = "" Then       '未入力行は読み飛ばす
                    Else
                        '単一の行にコメントマークとデータの混在はオペレーション
                        'ミスで起きる可能性が低いので行頭のマークで考える
                        If Left(StrConv(wk_Pt, VbStrConv.Narrow), 1) = "'" Then
                            '配列PtN_2Dに点データーを格納しない
                            Continue Do
                        End If

                        '行頭が(/END)の場合行エリアを抜ける
                        If UCase(StrConv(wk_Pt, VbStrConv.Narrow)) = "/END" Then
                            ' The stored row is the /END row itself, and no data from that row is
                            ' kept.
                            iRowPt_2D = i           '点情報（２Ｄ）終了行コード格納
                            Exit Sub    '「配列PtN_2Dに点データーを格納しないで」抜ける（2005.8.1) 
                        End If

                        '入力処理前のエラー数を変数piErrに記録する
                        piErr = iErr

                        '*******************************
                        '入力処理
                        '*******************************
                        If wk_Pt = "" Then
                            ' A missing name is reported on the name cell, while the coordinates
                            ' are still checked on the same row.
                            Call OutCellErr(i, j, "点名を入力して下さい。 ")
                        End If

                        ' A blank coordinate is allowed and later stored as Val of an empty
                        ' string, which is 0.
                        If wk_X <> "" And IsNumeric(wk_X) = False Then
                            Call OutCellErr(i, j + 1, "数値を入力して下さい。 ")
                        End If

                        If wk_Y <> "" And IsNumeric(wk_Y) = False Then
                            Call OutCellErr(i, j + 2, "数値を入力して下さい。 ")
                        End If

                        '*******************************
                        '同じ点がないか確認(2次元点)
                        '*******************************
                        If iErr = piErr Then
                            ' The duplicate search runs only on rows that passed the checks above.
                            ' It covers the first nPt_2D names, and a nonzero iSame is treated as
                            ' a match.
                            Call SearchPoint(nPt_2D, PtN_2D, wk_Pt, iSame)
                            If iSame <> 0 Then
                                Call OutCellErr(i, j, "点名が重複しています。 ")
                            End If
                        End If

                        '*******************************
                        '配列へ格納（２次元データの時）
                        '*******************************

                        If piErr = iErr Then         '入力処理後エラーが増えているかどうか？
                            ' nPt_2D is not reset in this method, so new points append after
                            ' whatever count it holds on entry. It is raised before the limit
                            ' test, so the 126th accepted point reports the error and ends
                            ' reading.
                            nPt_2D = nPt_2D + 1         '点数ポインタを１増やす

                            If nPt_2D > MaxPt_2D Then
                                Call OutCellErr(i, j, "点数が最大値　" & Str(MaxPt_2D) & "　を超えました。")
                                Exit Sub
                            Else
                                ' The three arrays share the index nPt_2D, so a point's name and
                                ' coordinates always sit at the same position.
                                PtN_2D(nPt_2D) = wk_Pt     '点名を格納
                                PtX_2D(nPt_2D) = Val(wk_X)       'X座標を格納
                                PtY_2D(nPt_2D) = Val(wk_Y)       'Y座標を格納
                            End If
                        End If
                    End If
                Loop While i < 250

                ' Reaching this line means no /END row was found in rows 41 to 250. Any points
                ' read before that are kept.
                MessageBox.Show("点データは" & Str(250) & "行を超えて入力できません。")

                ' When the row limit is reached, iRowPt_2D becomes 250, the last row read.
                iRowPt_2D = i           '点情報（２Ｄ）終了行コード格納
            End With

        Catch ex As Exception
            ' An exception ends the scan partway through, so nPt_2D holds only the points stored
            ' up to that row.
            MessageBox.Show("入力処理(InPoint2D)で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1         ' エラーがある場合、フラグを加算する
        End Try
    End Sub

#End Region


End Class
