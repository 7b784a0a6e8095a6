' Draws circles, text, function curves, equation legends and axes as shapes on the active
' worksheet, and writes input errors into worksheet cells. The drawing routines map model
' coordinates to sheet points the same way: x becomes cUo plus the value divided by cScale(1) and
' then by Dtpp, and y becomes cVo minus it, so model y grows upward while sheet y grows downward.
' Before adding a shape, most routines pass its points to JudgeRegion and drop the shape when
' iOfst comes back nonzero. Line width, colour and dash style come from the shared cThk, cCr and
' cLnKd, and font settings come from arrays indexed by the current pass iPss.
Imports System.Math
Imports Excel = Microsoft.Office.Interop.Excel
Imports Office = Microsoft.Office.Core

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

#Region "宣言"

    'Xlsファイルのインチ系の変換定数
    '関数

#End Region

    ''' <summary>
    ''' Draws a circle of radius Rd centred on (X1, Y1) as an unfilled oval. AddShape takes the
    ''' top-left corner of the bounding box, so the centre is shifted by one radius. With
    ''' cScale(1)=1, Dtpp=1, cUo=100, cVo=300, X1=20, Y1=10 and Rd=5, rR=5, rX=115 and rY=285,
    ''' giving a 10-point box around (120, 290).
    ''' </summary>
    Private Sub DwgCircle(ByVal iE, ByVal X1, ByVal Y1, ByVal Rd)
        Dim eSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim cP As Microsoft.Office.Interop.Excel.Shape
        Dim rX, rY, rR As Single, iOfst As Integer

        eSheet = Globals.ThisWorkbook.Application.ActiveSheet
        ' A zero radius is only reported when iPss is 1. In every pass, nothing is drawn.
        If (Rd = 0) Then
            If (iPss = 1) Then Call OutCellErr(iRowData_2D(iE), 10, "半径が0です。") : Exit Sub
        Else
            rR = (((Rd / cScale(1)) / Dtpp))
            rX = cUo + ((X1 / cScale(1)) / Dtpp) - rR
            rY = cVo - ((Y1 / cScale(1)) / Dtpp) - rR
            ' All four corners of the bounding box are checked. If any one fails, no part of the
            ' circle is drawn.
            Call JudgeRegion(rX, rY, iOfst) : If (iOfst <> 0) Then Exit Sub
            Call JudgeRegion(rX + (2.0F * rR), rY, iOfst) : If (iOfst <> 0) Then Exit Sub
            Call JudgeRegion(rX + (2.0F * rR), rY + (2.0F * rR), iOfst) : If (iOfst <> 0) Then Exit Sub
            Call JudgeRegion(rX, rY + (2.0F * rR), iOfst) : If (iOfst <> 0) Then Exit Sub
            cP = eSheet.Shapes.AddShape(Office.MsoAutoShapeType.msoShapeOval, rX, rY, (2.0F * rR), (2.0F * rR))
            '丸の線幅の設定
            cP.Line.Weight = cThk
            '丸の線の色の設定
            cP.Line.ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))
            '丸の塗りつぶし
            cP.Fill.Visible = Office.MsoTriState.msoFalse
            '丸の線の種類の設定
            If (cLnKd = "実") Then
                cP.Line.DashStyle = Office.MsoLineDashStyle.msoLineSolid
            ElseIf (cLnKd = "破") Then
                cP.Line.DashStyle = Office.MsoLineDashStyle.msoLineDash
            ElseIf (cLnKd = "鎖") Then
                cP.Line.DashStyle = Office.MsoLineDashStyle.msoLineDashDot
            End If
            cP = Nothing
        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' Places ChrIn in a borderless, transparent text box centred on (X1, Y1), then rotates it by
    ''' Rot. Hght is a model height, scaled like the coordinates. The box size is estimated from the
    ''' character count rather than measured.
    ''' </summary>
    Private Sub DwgText(ByVal iE, ByVal X1, ByVal Y1, ByVal ChrIn, ByVal Rot, ByVal Hght)
        Dim eSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim rX, rY, tX, tY As Single, iOfst, iLen As Integer, cP As Microsoft.Office.Interop.Excel.Shape


        eSheet = Globals.ThisWorkbook.Application.ActiveSheet
        ' The text is trimmed before this test, so whitespace-only input counts as blank and draws
        ' nothing.
        If (Trim(ChrIn) = "") Then
            If (iPss = 1) Then Call OutCellErr(iRowData_2D(iE), 10, "テキストがブランクです。") : Exit Sub
        Else
            rX = (cUo + ((X1 / cScale(1)) / Dtpp))
            rY = (cVo - ((Y1 / cScale(1)) / Dtpp))
            iLen = Len(ChrIn)
            ' The width allows 1.8 heights per character and the height allows 1.6 heights. For
            ' Hght=10, "ABC", cScale(1)=1 and Dtpp=1, the box is 54 by 16 points, and it is
            ' shifted 27 left and 8 up to centre it.
            tX = ((((Hght * iLen) * 1.8) / cScale(1)) / Dtpp)
            tY = (((Hght * 1.6) / cScale(1)) / Dtpp)
            rX = rX - (tX / 2)
            rY = rY - (tY / 2)
            ' Only the top-left corner of the box is checked, so the rest of the box can still
            ' reach past the region.
            Call JudgeRegion(rX, rY, iOfst) : If (iOfst <> 0) Then Exit Sub
            cP = eSheet.Shapes.AddTextbox(Office.MsoTextOrientation.msoTextOrientationHorizontal, rX, rY, tX, tY)
            'テキストの設定
            '   文字列の設定()
            cP.TextFrame.Characters().Text = ChrIn
            '   文字列の色の設定
            cP.TextFrame.Characters().Font.Color = RGB(cCr(1), cCr(2), cCr(3))

            '   テキストボックス内で中央揃える
            cP.TextFrame.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            '   テキストボックス内で中央揃える
            cP.TextFrame.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            '   フォントサイズの設定
            cP.TextEffect.FontSize = ((Hght / cScale(1)) / Dtpp)
            cP.Rotation = Rot
            'テキストボックスの枠線をなくす
            cP.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
            'テキストボックス内に色をつけない
            cP.Fill.Visible = Office.MsoTriState.msoFalse

            ' Per-pass font settings are applied only when InFD for the current pass is nonzero.
            ' Otherwise the workbook's default text style stays in effect.
            If (InFD(iPss) <> 0) Then
                '   フォントの太さの設定
                cP.TextEffect.FontBold = FontBold(iPss)
                '   フォントの斜体の設定
                cP.TextEffect.FontItalic = FontItalic(iPss)
                '   フォントの設定
                cP.TextFrame2.TextRange.Font.NameFarEast = FontName(iPss)
                '   デフォルトの標準スタイルは、フォント名"MS Pゴシック"フォントサイズ "11"ポイント
            End If
            cP = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Draws curve k as straight segments joining sampled points i-1 and i, for i from 1 to
    ''' MaxPt_Fx. Points therefore run from index 0. The upper curve uses PtY1_Fx and the lower
    ''' curve uses PtY2_Fx, and each shares PtX_Fx. For each segment, the flags OFlg1_Fx and
    ''' OFlg2_Fx decide separately whether the upper and lower piece is drawn.
    ''' </summary>
    Private Sub DwgLineofFx(ByVal k)
        Dim eSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim iOfst As Integer
        Dim sX(2), sY(2) As Single, pXX(2), pYY(2) As Single, i As Integer

        eSheet = Globals.ThisWorkbook.Application.ActiveSheet
        '   Upper Function
        For i = 1 To MaxPt_Fx
            If (OFlg1_Fx(k, i) <> 0) Then
                sX(1) = PtX_Fx(k, i - 1)
                sY(1) = PtY1_Fx(k, i - 1)
                sX(2) = PtX_Fx(k, i)
                sY(2) = PtY1_Fx(k, i)
                For j = 1 To 2
                    pXX(j) = cUo + (sX(j) / cScale(1)) / Dtpp
                    pYY(j) = cVo - (sY(j) / cScale(1)) / Dtpp
                Next
                ' A segment with either endpoint rejected is skipped. The jump lands on the End
                ' If, so the lower curve's segment at the same i is still tried.
                Call JudgeRegion(pXX(1), pYY(1), iOfst) : If (iOfst <> 0) Then GoTo Lp1Next
                Call JudgeRegion(pXX(2), pYY(2), iOfst) : If (iOfst <> 0) Then GoTo Lp1Next
                With eSheet.Shapes.AddLine(pXX(1), pYY(1), pXX(2), pYY(2)).Line
                    '線幅と線の色の変更
                    .Weight = cThk
                    .ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))
                    '線の種類の変更
                    .DashStyle = Office.MsoLineDashStyle.msoLineSolid
                End With
Lp1Next:    End If
            '   Lower Function
            If (OFlg2_Fx(k, i) <> 0) Then
                sX(1) = PtX_Fx(k, i - 1)
                sY(1) = PtY2_Fx(k, i - 1)
                sX(2) = PtX_Fx(k, i)
                sY(2) = PtY2_Fx(k, i)
                For j = 1 To 2
                    pXX(j) = cUo + (sX(j) / cScale(1)) / Dtpp
                    pYY(j) = cVo - (sY(j) / cScale(1)) / Dtpp
                Next
                Call JudgeRegion(pXX(1), pYY(1), iOfst) : If (iOfst <> 0) Then GoTo Lp2Next
                Call JudgeRegion(pXX(2), pYY(2), iOfst) : If (iOfst <> 0) Then GoTo Lp2Next
                With eSheet.Shapes.AddLine(pXX(1), pYY(1), pXX(2), pYY(2)).Line
                    '線幅と線の色の変更
                    .Weight = cThk
                    .ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))
                    '線の種類の変更
                    .DashStyle = Office.MsoLineDashStyle.msoLineSolid
                End With
Lp2Next:    End If
        Next
    End Sub
    ''' <summary>
    ''' Adds legend entry k: a 45-point sample line in the current colour, then the text
    ''' Equation_Fx(k) starting 55 points from the line's start. No region check is made here.
    ''' </summary>
    Private Sub DwgEquation(ByVal k)
        Dim eSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim sX(2), sY(2) As Single, Xw As Single, Xh As Single, L As Integer, cP As Microsoft.Office.Interop.Excel.Shape

        eSheet = Globals.ThisWorkbook.Application.ActiveSheet

        '式の長さ
        L = Len(Equation_Fx(k))
        'テキストボックスの幅
        Xw = ((cScale(2) * L * 1.8) / Dtpp)
        '文字の高さ
        Xh = (cScale(2) / Dtpp)

        '   LEGEND =  Equation
        sX(1) = cUo - (Xo(iPss) / Dtpp) + 450
        ' Each later k moves the entry down by 1.5 text heights from a base 8 heights above the
        ' offset origin. With Xh=10, k=1 sits 65 points above the base and k=2 sits 50 points
        ' above it.
        sY(1) = cVo + (Yo(iPss) / Dtpp) - 8.0 * Xh + 1.5 * Xh * k
        sX(2) = sX(1) + 45.0
        sY(2) = sY(1)
        With eSheet.Shapes.AddLine(sX(1), sY(1), sX(2), sY(2)).Line
            '線幅と線の色の変更
            .Weight = cThk
            .ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))
            '線の種類の変更
            .DashStyle = Office.MsoLineDashStyle.msoLineSolid
        End With

        sX(1) = sX(1) + 55
        ' The box is two text heights tall with its top one height above the line, so the
        ' vertically centred text lines up with the sample line.
        cP = eSheet.Shapes.AddTextbox(Office.MsoTextOrientation.msoTextOrientationHorizontal, sX(1), (sY(1) - Xh), Xw, (Xh * 2.0))
        'テキストの設定
        '   文字列の設定
        cP.TextFrame.Characters().Text = Equation_Fx(k)
        '   文字列の色の設定
        cP.TextFrame.Characters().Font.Color = RGB(0, 0, 170)

        '   テキストボックス内で中央揃える
        cP.TextFrame.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        '   フォントサイズの設定
        cP.TextEffect.FontSize = Xh
        'テキストボックスの枠線をなくす
        cP.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        'テキストボックス内に色をつけない
        cP.Fill.Visible = Office.MsoTriState.msoFalse

        If (InFD(iPss) <> 0) Then
            '   フォントの太さの設定
            cP.TextEffect.FontBold = FontBold(iPss)
            '   フォントの斜体の設定
            cP.TextEffect.FontItalic = FontItalic(iPss)
            '   フォントの設定
            cP.TextFrame2.TextRange.Font.NameAscii = FontName(iPss)
            '   デフォルトの標準スタイルは、フォント名"MS Pゴシック"フォントサイズ "11"ポイント
        End If
        cP = Nothing
    End Sub
    ''' <summary>
    ''' Draws the x axis right from the origin (cUo, cVo) and the y axis upward from it, each with a
    ''' two-line arrowhead and a letter label. XL and YL are divided only by Dtpp, not by cScale(1).
    ''' </summary>
    Private Sub DwgAxis(ByRef XL As Double, ByRef YL As Double, ByRef H As Double)
        Dim eSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim sX(2), sY(2) As Single, iOfst As Integer

        eSheet = Globals.ThisWorkbook.Application.ActiveSheet

        ' H is ByRef, so the caller's value is converted to points in place. Calling again with
        ' the same variable converts it a second time. DwgText takes the height in mm, so the
        ' axis names get H back in mm.
        H = H / Dtpp
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'X軸(横軸)
        sX(1) = cUo
        sY(1) = cVo
        sX(2) = sX(1) + ((XL / Dtpp))
        sY(2) = sY(1)
        ' If the x axis fails the check, neither axis is drawn.
        Call JudgeRegion(sX(1), sY(1), iOfst) : If (iOfst <> 0) Then Exit Sub
        Call JudgeRegion(sX(2), sY(2), iOfst) : If (iOfst <> 0) Then Exit Sub

        '基本的には、Aplications.AddLine()を用いて描く
        '削除が出来ないため
        With eSheet.Shapes.AddLine(sX(1), sY(1), sX(2), sY(2)).Line
            '線幅と線の色の変更
            .Weight = cThk
            .ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))
        End With
        'X軸の矢印の表示
        DwgText(1, (XL + 3) * cScale(1), 0, "x", 0#, (H * Dtpp * cScale(1)))
        ' Each barb runs from the tip back 2H along the axis and H to the side. With H=3 points,
        ' the barbs end at (tip-6, tip-3) and (tip-6, tip+3).
        With eSheet.Shapes.AddLine(sX(2), sY(2), (sX(2) - (2.0 * H)), (sY(2) - H)).Line
            '線幅と線の色の変更
            .Weight = cThk
            .ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))
        End With
        With eSheet.Shapes.AddLine(sX(2), sY(2), (sX(2) - (2.0 * H)), (sY(2) + H)).Line
            '線幅と線の色の変更
            .Weight = cThk
            .ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))
        End With
        'Y軸(垂直軸)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        sX(1) = cUo
        sY(1) = cVo
        sX(2) = sX(1)
        sY(2) = sY(1) - (YL / Dtpp)
        ' The origin was already checked for the x axis, so only the y tip is tested here. If it
        ' fails, the x axis remains drawn.
        Call JudgeRegion(sX(2), sY(2), iOfst) : If (iOfst <> 0) Then Exit Sub

        '基本的には、Aplications.AddLine()を用いて描く
        '削除が出来ないため
        With eSheet.Shapes.AddLine(sX(1), sY(1), sX(2), sY(2)).Line
            '線幅と線の色の変更
            .Weight = cThk
            .ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))
        End With
        'Y軸の矢印の表示
        DwgText(1, 0, (YL + 3) * cScale(1), "y", 0#, (H * Dtpp * cScale(1)))
        With eSheet.Shapes.AddLine(sX(2), sY(2), (sX(2) - H), (sY(2) + (2.0 * H))).Line
            '線幅と線の色の変更
            .Weight = cThk
            .ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))
        End With
        With eSheet.Shapes.AddLine(sX(2), sY(2), (sX(2) + H), (sY(2) + (2.0 * H))).Line
            '線幅と線の色の変更
            .Weight = cThk
            .ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))
        End With
    End Sub
    ''' <summary>
    ''' Counts the error in iErr, then writes "NG " in column k and Msg in column k+1 of row iRow,
    ''' and turns those cells and cell (iRow, jCol) dark red. The choice of k depends on the pass,
    ''' the row and the column. For any iPss other than 1, 2 or 3, only the counter changes.
    ''' </summary>
    Private Sub OutCellErr(ByVal iRow As Integer, ByVal jCol As Integer, ByVal Msg As String)
        Dim eSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim k, k1 As Integer
        eSheet = Globals.ThisWorkbook.Application.ActiveSheet
        iErr = iErr + 1
        If (iPss = 1) Then
            If iRow >= 13 And iRow <= 18 Then
                k = 7
            Else
                k = 5
            End If
            ' In pass 1 this overrides the row rule. For example, iRow=15 with jCol=10 first picks
            ' 7, then ends at column 15, so the message goes to 16.
            If jCol >= 7 Then k = 15
            k1 = k + 1
            eSheet.Cells(iRow, k).Value = "NG "
            eSheet.Cells(iRow, k1).Value = Msg
            eSheet.Cells(iRow, jCol).Font.color = RGB(192, 0, 0)
            eSheet.Cells(iRow, k).Font.color = RGB(192, 0, 0)
            eSheet.Cells(iRow, k1).Font.color = RGB(192, 0, 0)
        ElseIf (iPss = 2) Then
            ' In pass 2 jCol plays no part: rows 13 to 18 use 7, rows from 44 use 10, and the
            ' others use 5.
            If iRow >= 13 And iRow <= 18 Then
                k = 7
            Else
                If iRow >= 44 Then
                    k = 10
                Else
                    k = 5
                End If
            End If
            k1 = k + 1
            eSheet.Cells(iRow, k).Value = "NG "
            eSheet.Cells(iRow, k1).Value = Msg
            eSheet.Cells(iRow, jCol).Font.color = RGB(192, 0, 0)
            eSheet.Cells(iRow, k).Font.color = RGB(192, 0, 0)
            eSheet.Cells(iRow, k1).Font.color = RGB(192, 0, 0)
        ElseIf (iPss = 3) Then
            ' In pass 3, columns below 7 follow the pass-1 row rule. Otherwise rows up to 47 use
            ' 13 and later rows use 10.
            If jCol < 7 Then
                If iRow >= 13 And iRow <= 18 Then
                    k = 7
                Else
                    k = 5
                End If
            Else
                If iRow <= 47 Then
                    k = 13
                Else
                    k = 10
                End If
            End If
            k1 = k + 1
            eSheet.Cells(iRow, k).Value = "NG "
            eSheet.Cells(iRow, k1).Value = Msg
            eSheet.Cells(iRow, jCol).Font.color = RGB(192, 0, 0)
            eSheet.Cells(iRow, k).Font.color = RGB(192, 0, 0)
            eSheet.Cells(iRow, k1).Font.color = RGB(192, 0, 0)
        End If
    End Sub
    ''' <summary>
    ''' Sets elements 1 to iE to DVal. Index 0 is left alone, and an iE below 1 changes nothing.
    ''' </summary>
    Private Sub ClaD1(ByRef DArray() As Double, ByVal iE As Integer, ByVal DVal As Double)
        Const Lx = 1
        '   Clear 1-dimension double array (iE)
        For i = Lx To iE
            DArray(i) = DVal
        Next
    End Sub
    ''' <summary>
    ''' Sets every element with both indexes from 1 to the given bounds. Row 0 and column 0 keep
    ''' their values.
    ''' </summary>
    Private Sub ClaI2(ByRef IArry2(,) As Integer, ByVal iE As Integer, ByVal jE As Integer, ByVal IVal As Integer)
        Const Lx = 1
        '   Clear 2-dimension integer array (iE,jE)
        For i = Lx To iE
            For j = Lx To jE
                IArry2(i, j) = IVal
            Next
        Next
    End Sub
    Private Sub ClaD2(ByRef Darry2(,) As Double, ByVal iE As Integer, ByVal jE As Integer, ByVal DVal As Double)
        Const Lx = 1
        '   Clear 2-dimension double array (iE,jE)
        For i = Lx To iE
            For j = Lx To jE
                Darry2(i, j) = DVal
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds "first four characters-month-day". The month comes from characters 5 and 6 and the
    ''' day from the last two characters, each passed through Val and Str. Leading zeros are
    ''' dropped, so parts "07" and "09" become "-7-9". Trim removes the sign space that Str puts
    ''' before a positive number.
    ''' </summary>
    Private Sub ChengeFomat(ByRef DateIn As String, ByRef DateOut As String)
        Dim Y As Integer
        DateOut = Left(DateIn, 4)
        DateOut = DateOut & "-"
        Y = Val(Mid(DateIn, 5, 2))
        DateOut = DateOut & Trim(Str(Y))
        DateOut = DateOut & "-"
        Y = Val(Right(DateIn, 2))
        DateOut = DateOut & Trim(Str(Y))
    End Sub
    ''' <summary>
    ''' Converts MIn with StringConvertNU, then replaces each character by Mark(No, j), where j is
    ''' its position in the 47-character table. For example, "A" maps to 11 and "1" maps to 2. MIn
    ''' is ByRef and is overwritten with the converted text.
    ''' </summary>
    Private Sub FMont(ByRef MIn As String, ByRef MOut As String, ByVal No As Integer)
        Dim i, j As Integer, iStr As String
        '   Convert 英数記号
        StringConvertNU(MIn, MOut)
        MIn = MOut
        MOut = "" : j = 0
        For i = 1 To Len(MIn)
            iStr = Mid(MIn, i, 1)
            j = 0
            For k = 1 To 47
                If (iStr = Mid("0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ&@.-_*!#\/?", k, 1)) Then
                    j = k : Exit For
                End If
            Next
            ' A character not found in the table takes position 47, the same as "?".
            If (j = 0) Then j = 47
            MOut = MOut & Mark(No, j)
        Next
    End Sub

End Class
