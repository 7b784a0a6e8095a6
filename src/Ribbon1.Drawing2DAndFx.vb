Option Strict Off
Option Explicit On

Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits RibbonBase

    'Normal Global Variables
    ''' <summary>
    ''' Sample steps per equation. The sample arrays need index 0..500.
    ''' </summary>
    Const MaxPt_Fx As Int32 = 500     'Fx_Max.Pt.No.for AutoScale
    '
    Private Sub Dwg_2D()
        '
        Dim i, j As Int32
        Dim Px(3), Py(3) As Double
        '
        Dim v As Double, w As Double
        '
        Try

            'Auto Scale 設定
            AutoScale()
            ' AutoScale must run first, since it replaces a zero scale with a computed one and a
            ' zero text size with 2.0.
            cScale(1) = Scale(1, 1)
            cScale(2) = Scale(2, 1)
            'A4サイズ 図面枠の設定
            v = 311.5 '297/2+2/2
            w = 235   '210/2+2/2{@420 Origin}
            ' mm are converted to points: v + Xo = 311.5 gives about 883.0 pt.
            cUo = (v + Xo(iPss)) / Dtpp  'Xo~U(pt)
            cVo = (w - Yo(iPss)) / Dtpp  'Yo~V(pt)
            'Corner Reg.Mark
            RegA4_U(1, iPss) = v / Dtpp         'Lower Left
            ' The two marks are exactly 297 x 210 mm apart, about 841.9 x 595.3 pt.
            RegA4_V(1, iPss) = (w - 210) / Dtpp 'Lower Left
            RegA4_U(2, iPss) = (v + 297) / Dtpp 'Upper Right
            RegA4_V(2, iPss) = w / Dtpp         'Upper Right
            '着色器メッシュの設定
            cThk = 0.0001 * 1000 / Dtpp   'Drawing Line Thick
            ' These axis values are set ahead of DwgAxis. The element loop below overwrites cThk
            ' and cCr.
            cCr(1) = 0
            cCr(2) = 0
            cCr(3) = 170
            DwgAxis(20, 20, 1.6R)
            For i = 1 To nElm_2D
                'Set Element Color
                If Thk_2D(i) = 0.0 Then
                    cThk = 0.0001 * 1000 / Dtpp   'Drawing Line Thick
                Else
                    cThk = Thk_2D(i) / Dtpp      'Drawing Line Thick
                End If
                ' Cor_2D holds an Object. Converting it must give an index within iRed's first
                ' dimension; a non-numeric value throws into the Catch. Column 1 is the 2D
                ' palette.
                cCr(1) = iRed(Cor_2D(i), 1)   'Red
                cCr(2) = iGreen(Cor_2D(i), 1) 'Green
                cCr(3) = iBlue(Cor_2D(i), 1)  'Blue
                ' Only the first character of the line kind is used. Blank means solid.
                If LnKd_2D(i) <> "" Then
                    '入力されてる情報を実線代入
                    cLnKd = Left(LnKd_2D(i), 1) '実、破、鎖
                Else
                    '入力されていない場合、実線として扱う
                    cLnKd = "実"
                End If
                ' Px and Py are not cleared between elements, so a slot whose point index is 0
                ' keeps the previous element's coordinate.
                For j = 1 To 3
                    If iCon_2D(j, i) <> 0 Then
                        '**Coord.Store of Element from nth Point**
                        Px(j) = PtX_2D(iCon_2D(j, i))
                        Py(j) = PtY_2D(iCon_2D(j, i))
                    End If
                Next j
                ' Kinds are matched by exact text. Any other kind draws nothing but can still get
                ' a name label.
                If KofE_2D(i) = ("直線") Then
                    '**Drawing Line**
                    DwgLine(i, Px, Py)
                ElseIf KofE_2D(i) = "曲線" Then
                    '**Drawing Ploy-Line**
                    DwgPL(i, Px, Py)
                ElseIf KofE_2D(i) = "円" Then
                    '**Drawing Circle**
                    DwgCircle(i, Px(1), Py(1), Rad_2D(i))
                ElseIf KofE_2D(i) = "テキスト" Then
                    '**Drawing Text**
                    DwgText(i, Px(1), Py(1), Cmt_2D(i), Rot_2D(i), cScale(2))
                End If
                '**Display El.Name**
                If iSpNOut(2, iPss) <> 0 Then
                    If ElmN_2D(i) <> "" Then
                        ' nElm_2D is reused as a counter of drawn items, so labels count toward
                        ' MaxElm_2D. The For bound above was fixed when the loop started, so these
                        ' increments do not extend it. On overflow, drawing stops with whatever
                        ' was already drawn.
                        If nElm_2D + 1 > MaxElm_2D Then
                            iErr = iErr + 1
                            MessageBox.Show("要素名の記入で、要素数が最大値　" & Str(MaxElm_2D) & "　を超えました。")
                            Exit Sub
                        End If
                        nElm_2D = nElm_2D + 1
                        If KofE_2D(i) = "直線" Then
                            ' A line is labelled at its midpoint, a polyline at its second point,
                            ' and anything else at its first point. Text height 2.0 * cScale(1) is
                            ' 2 mm on paper.
                            DwgText(i, (Px(1) + Px(2)) / 2, (Py(1) + Py(2)) / 2, "El=" & ElmN_2D(i), _
                                    0.0R, 2.0R * cScale(1))
                        ElseIf KofE_2D(i) = "曲線" Then
                            DwgText(i, Px(2), Py(2), "El=" & ElmN_2D(i), _
                                    0.0R, 2.0R * cScale(1))
                        Else
                            DwgText(i, Px(1), Py(1), "El=" & ElmN_2D(i), _
                                    0.0R, 2.0R * cScale(1))
                        End If
                    End If
                End If
            Next i
            '**Display PtName**
            If iSpNOut(1, iPss) <> 0 Then
                ' The same counter and cap apply to point labels.
                For i = 1 To nPt_2D
                    If nElm_2D + 1 > MaxElm_2D Then
                        iErr = iErr + 1
                        MessageBox.Show("点名の記入で、要素数が最大値　" & Str(MaxElm_2D) & "　を超えました。")
                        Exit Sub
                    End If
                    nElm_2D = nElm_2D + 1
                    DwgText(i, PtX_2D(i), PtY_2D(i), "Pt=" & PtN_2D(i), _
                            0.0R, 2.0R * cScale(1))
                Next i
            End If
        Catch ex As Exception
            'Error Message and Stop
            MessageBox.Show("2Dの作図処理で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1 'Error Count
        End Try
    End Sub
    '
    Private Sub AutoScale()
        '
        Dim wsA As Excel.Worksheet
        '
        Dim i, IPt, J As Int32
        Dim Sx1, Sy1, Sx2, Sy2 As Double
        Dim Px(4), Py(4) As Double
        Dim x, y As Double
        '
        wsA = Globals.ThisWorkbook.Application.ActiveSheet
        'Initialize Scale of X-axis and Y-axis
        Sx1 = 0 : Sy1 = 0 : Sx2 = 0 : Sy2 = 0
'=========================================================
        'Initialize Circumscribed Rectangle of Circle
        Px(1) = -1 : Px(2) = 1 : Px(3) = 1 : Px(4) = -1
        ' The corners of a unit square, multiplied by the radius, give the circle's bounding box.
        Py(1) = 1 : Py(2) = 1 : Py(3) = -1 : Py(4) = -1
        If iPss = 1 Then
            ' Bounds are recomputed even when the scale is given, because DwgFx reads yMin and
            ' yMax and OutDxf all four.
            'Initialize Total Data(MinX,MaxX,MinY,MaxY)
            xMin = 1.0E+100 : xMax = -1.0E+100
            yMin = 1.0E+100 : yMax = -1.0E+100
            'Coord.Data of Element
            For i = 1 To nElm_2D
                If KofE_2D(i) <> ("円") Then
                    For j = 1 To 3
                        ' Scanning stops at the first zero point index, so later connections
                        ' of that element are not counted.
                        If iCon_2D(j, i) = 0 Then Exit For
                        '**Coord.Store of Element from nth Pt**
                        x = PtX_2D(iCon_2D(j, i))
                        y = PtY_2D(iCon_2D(j, i))
                        '**Store Max.&Min. Value of Coord**                          'Xmin, Ymin, Xmax, Ymax in Data
                        'Min. Value
                        If xMin > x Then xMin = x                                    'Xmin.
                        If yMin > y Then yMin = y                                    'Ymin.
                        'Max. Value
                        If xMax < x Then xMax = x                                    'Xmax.
                        If yMax < y Then yMax = y                                    'Ymax.
                    Next j
                Else
                    'Circumscribed Rectangle
                    For j = 1 To 4
                        '**Coord.Store of Element from nth Pt**
                        x = PtX_2D(iCon_2D(1, i)) + Px(j) * Rad_2D(i)
                        y = PtY_2D(iCon_2D(1, i)) + Py(j) * Rad_2D(i)
                        '**Store Max.&Min. Value of Coord**                          'Xmin, Ymin, Xmax, Ymax in Data
                        'Min. Value
                        If xMin > x Then xMin = x                                    'Xmin.
                        If yMin > y Then yMin = y                                    'Ymin.
                        'Max. Value
                        If xMax < x Then xMax = x                                    'Xmax.
                        If yMax < y Then yMax = y                                    'Ymax.
                    Next j
                End If
            Next i
'=========================================================
        ElseIf iPss = 2 Then
            'Initialize Total Data(MinX,MaxX,MinY,MaxY)
            xMin = 1.0E+100 : xMax = -1.0E+100
            yMin = 1.0E+100 : yMax = -1.0E+100
            ' The X range comes from Regx only, never from curve points.
            For IPt = 1 To 2
                x = Regx(IPt) : y = Regy(IPt)
                '**Store Max.&Min. Value of Coord**                                 'Xmin, Ymin, Xmax, Ymax in Data
                'Min. Value
                If xMin > x Then xMin = x                                           'Xmin.
                'Max. Value
                If xMax < x Then xMax = x                                           'Xmax.
                '
                '----ymin/ymax check by pwofn(which is user define)----
                If Regy(1) <> 0 Or Regy(2) <> 0 Then
                    '**Store Max.&Min. Value of Coord**                             'Xmin, Ymin, Xmax, Ymax in Data
                    'Min. Value
                    If yMin > y Then yMin = y                                       'Ymin.
                    'Max. Value
                    If yMax < y Then yMax = y                                       'Ymax.
                End If
            Next IPt
            '----if ymin/ymax <>0 then, Initial value of ymin&ymax Scale(1,iPss) should be defined by user----
            'If not, should be defined by fx
            If Regy(1) = 0 And Regy(2) = 0 Then
                ' Sample index 0 is not scanned here.
                For i = 1 To nEq_Fx
                    For j = 1 To MaxPt_Fx
                        If OFlg1_Fx(i, j) <> 0 Then
                            y = PtY1_Fx(i, j)
                            'Min. Value
                            If yMin > y Then yMin = y
                            'Max. Value
                            If yMax < y Then yMax = y
                        End If
                        If OFlg2_Fx(i, j) <> 0 Then
                            y = PtY2_Fx(i, j)
                            'Min. Value
                            If yMin > y Then yMin = y
                            'Max. Value
                            If yMax < y Then yMax = y
                        End If
                    Next j
                Next i
            End If
'=========================================================
        ElseIf iPss = 3 Then
            If Scale(1, iPss) = 0.0 Then
                'Initialize Total Data(MinX,MaxX,MinY,MaxY)
                xMin = 1.0E+100 : xMax = -1.0E+100
                yMin = 1.0E+100 : yMax = -1.0E+100
                For i = 1 To nPt_Ln
                    x = PtX_Ln(i) : y = PtY_Ln(i)
                    '**Store Max.&Min. Value of Coord**                                 'Xmin, Ymin, Xmax, Ymax in Data
                    'Min. Value
                    If xMin > x Then xMin = x                                           'Xmin.
                    If yMin > y Then yMin = y                                           'Ymin.
                    'Max. Value
                    If xMax < x Then xMax = x                                           'Xmax.
                    If yMax < y Then yMax = y                                           'Ymax.
                Next i
                'Circumscribed Rectangle
                For i = 1 To nCmd_Ln
                    If iAPt_Ln(i) <> 0 Then
                        'Line intersection point
                        x = APtX_Ln(i) : y = APtY_Ln(i)
                        '**Store Max.&Min. Value of Coord**                              'Xmin, Ymin, Xmax, Ymax in Data
                        'Min. Value
                        If xMin > x Then xMin = x                                        'Xmin.
                        If yMin > y Then yMin = y                                        'Ymin.
                        'Max. Value
                        If xMax < x Then xMax = x                                        'Xmax.
                        If yMax < y Then yMax = y                                        'Ymax.
                    End If
                    'Coord.Data of Element
                    For j = 1 To 2
                        If iLnPt_Ln(j, i) <> 0 Then
                            '**Coord.Store of Element from nth Pt**
                            x = LnPtX_Ln((j - 1) * 2 + 1, i) : y = LnPtY_Ln((j - 1) * 2 + 1, i)
                            '**Store Max.&Min. Value of Coord**                          'Xmin, Ymin, Xmax, Ymax in Data
                            'Min. Value
                            If xMin > x Then xMin = x                                    'Xmin.
                            If yMin > y Then yMin = y                                    'Ymin.
                            'Max. Value
                            If xMax < x Then xMax = x                                    'Xmax.
                            If yMax < y Then yMax = y                                    'Ymax.
                            '**Coord.Store of Element from nth Pt**
                            x = LnPtX_Ln((j - 1) * 2 + 2, i) : y = LnPtY_Ln((j - 1) * 2 + 2, i)
                            '**Store Max.&Min. Value of Coord**                          'Xmin, Ymin, Xmax, Ymax in Data
                            'Min. Value
                            If xMin > x Then xMin = x                                    'Xmin.
                            If yMin > y Then yMin = y                                    'Ymin.
                            'Max. Value
                            If xMax < x Then xMax = x                                    'Xmax.
                            If yMax < y Then yMax = y                                    'Ymax.
                        End If
                    Next j
                Next i
            End If
        End If
        'Set Maximum Scale
        If Scale(1, iPss) = 0.0 Then
            'Search Scale of X-axies
            If xMax > 0.0 Then
                ' This is the room right of the origin: xMax = 500 with Xo = 47 gives 500/250 =
                ' 2.0.
                If Xo(iPss) < 297 Then Sx1 = xMax / (297 - Xo(iPss))  'A4ｻｲｽﾞに収まる縮尺を求める
                'Else  if Xo=297 then, Sx1 should be defined.
                If Xo(iPss) >= 297 Then OutCellErr(8, 3, "Xoは297より小さい値を指定して下さい。")
            End If
            If xMin < 0.0 Then
                ' The negative side divides two negatives: xMin = -100 with Xo = 50 gives 2.0.
                If Xo(iPss) > 0 Then Sx2 = xMin / (0 - Xo(iPss))      'A4ｻｲｽﾞに収まる縮尺を求める
                'Else  if Xo=0 then, Sx2 should be defined.
                If Xo(iPss) <= 0.0 Then OutCellErr(8, 3, "Xoは0より大きい値を指定して下さい。")
            End If
            'Search Scale of Y-axies
            If yMax > 0.0 Then
                If Yo(iPss) < 210 Then Sy1 = yMax / (210 - Yo(iPss))  'A4ｻｲｽﾞに収まる縮尺を求める
                'Else  if Yo=210 then, Sy1 should be defined.
                If Yo(iPss) >= 210 Then OutCellErr(8, 4, "Yoは210より小さい値を指定して下さい。")
            End If
            If yMin < 0.0 Then
                If Yo(iPss) > 0 Then Sy2 = yMin / (0 - Yo(iPss))      'A4ｻｲｽﾞに収まる縮尺を求める
                'Else  if Yo=0 then, Sy2 should be defined.
                If Yo(iPss) <= 0.0 Then OutCellErr(8, 4, "Yoは0より大きい値を指定して下さい。")
            End If
            ' The largest of the four ratios makes every side fit. Scale is data units per mm of
            ' frame.
            Scale(1, iPss) = Math.Max(Math.Max(Sx1, Sy1), Math.Max(Sx2, Sy2))
            ' This adds a 20% margin and truncates to three decimals: 2.0 becomes 2.4, and 1.23456
            ' becomes Int(1481.47)/1000 = 1.481.
            Scale(1, iPss) = Int(Scale(1, iPss) * 1200) / 1000   '小数点第3位以降を切り捨つ。
            ' All data at the origin, or a scale below 1/1200 truncated to 0, falls back to 1.0.
            If Scale(1, iPss) = 0.0 Then Scale(1, iPss) = 1.0
            ' The computed scale is written to C24 and the default text size to D24.
            wsA.Cells(24, 3) = Scale(1, iPss)
        End If
        If Scale(2, iPss) = 0.0 Then
            Scale(2, iPss) = 2.0
            wsA.Cells(24, 4) = Scale(2, iPss)
        End If
        '
        Exit Sub
    End Sub
    '
    Private Sub SearchPoint(ByVal NofP As Object, ByVal PtName() As Object, _
                            ByVal SerName As Object, ByRef No As Object)
        '
        Dim i As Int32
        '
        'ASSIST: Search NumberOfPt,OutNameOfPt.Set(or Error), InNameOfPt
        For i = 1 To NofP
            ' The first match wins on duplicate names.
            If PtName(i) = SerName Then
                No = i
                Exit Sub
            End If
        Next i
        'Failed Search
        No = 0
        Exit Sub
    End Sub
    '
    Private Sub IniSet_Fx()
        '
        Dim i, j As Int32
        '
        'Initial Setting of FxCompute
        'Set_iPss
        iPss = 2
        'Set iErr
        iErr = 0 'Err.Count
        'Set iLicense
        iLicense = 0 'No Approval
        'Set iRowDebug
        iRowDebug = 0 'No Debug Mode
        'Set Sheet_iPss Data
        Xo(iPss) = 0.0
        Yo(iPss) = 0.0
        For i = 1 To 6
            iRed(i, iPss) = 0
            iGreen(i, iPss) = 0
            iBlue(i, iPss) = 0
        Next i
        For i = 1 To 2
            Scale(i, iPss) = 0.0
        Next i
        nEq_Fx = 0      'NumberOfFx
        Scalx = 0.0     'X-axis data segment
        Scaly = 0.0     'Y-axis data segment
        '
        For i = 1 To 2
            Regx(i) = 0.0   'Range of X-axis Regime
            Regy(i) = 0.0   'Range of Y-axis Regime
        Next i
        ' Only equation rows 0 to 2 are cleared here.
        For i = 0 To MaxEq_Fx
            Pwofn(i) = 0    'Power of Fx
            Cor_Fx(i) = 0   'Cor. of Fx
            Thk_Fx(i) = 0   'Thick of Fx
            For j = 1 To MaxPt_Fx
                OFlg1_Fx(i, j) = 0   'OutFlag1 For Data Pt.OutOfRegime
                OFlg2_Fx(i, j) = 0   'OutFlag2 For Data Pt.OutOfRegime
                PtX_Fx(i, j) = 0.0
                PtY1_Fx(i, j) = 0.0
                PtY2_Fx(i, j) = 0.0
            Next j
        Next i
        cScale(1) = 0.0    'Number CellWidth/1Scale for CellValue
        cScale(2) = 0.0    'Active CellWidth/1Scalefor ScaleExp.
        cUo = 0.0          'U origin(pt)
        cVo = 0.0          'V origin(pt)
        cThk = 0.0         'Line L/W (pt)
        cLnKd = "実"
        For i = 1 To 3
            cCr(i) = 0          'Color Data in RGB
        Next i
        '
        Exit Sub
    End Sub
    '
    Private Sub InMain_Fx()
        '
        Try
            InCntl()    'Sheet1 制御情報の読み込み
            ' iErr was reset in IniSet_Fx, so any nonzero count here comes from InCntl.
            If iErr <> 0 Then Exit Sub
            '
            'Get Function, Regime, and other conditions from a sheet
            InFunction_Fx()
        Catch ex As Exception
            'Error Message and Stop
            MessageBox.Show("入力処理(Fx)で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1 'Error Count
        End Try
    End Sub
    '
    Private Sub InFunction_Fx()
        '
        Dim wsA As Excel.Worksheet
        '
        Dim Rec(5) As String
        Dim iRec, i, m0 As Int32
        '
        Try
            wsA = Globals.ThisWorkbook.Application.ActiveSheet
            '
            '式データの入力　B:凡例の式　C:yのべき数　D:xの関数式(xはG列)　E:太さ　F:色番号
            For iRec = 44 To 53
                For i = 2 To 6
                    Rec(i - 1) = Trim(CStr(wsA.Cells(iRec, i).Value))
                Next i
                If Rec(1) & Rec(2) & Rec(3) & Rec(4) & Rec(5) = "" Then
                ElseIf Left(StrConv(Rec(1), vbNarrow), 1) = "'" Then
                ElseIf UCase(StrConv(Rec(1), vbNarrow)) = "/END" Then
                    Exit For
                Else
                    m0 = iErr
                    '
                    If Rec(1) = "" Then OutCellErr(iRec, 2, "式を入力して下さい。 ")
                    If Rec(2) <> "" Then
                        If Not IsNumeric(Rec(2)) Then
                            OutCellErr(iRec, 3, "数値を入力して下さい。 ")
                        ElseIf Val(Rec(2)) <> 1 And Val(Rec(2)) <> 2 Then
                            OutCellErr(iRec, 3, "yのべき数は1か2を入力して下さい。 ")
                        End If
                    End If
                    If Rec(3) = "" Then OutCellErr(iRec, 4, "xの関数式を入力して下さい。 ")
                    If Rec(4) <> "" And Not IsNumeric(Rec(4)) Then
                        OutCellErr(iRec, 5, "数値を入力して下さい。 ")
                    ElseIf Val(Rec(4)) < 0 Then
                        OutCellErr(iRec, 5, "太さは0以上の数値を入力して下さい。 ")
                    End If
                    If Rec(5) <> "" Then
                        If Not IsNumeric(Rec(5)) Then
                            OutCellErr(iRec, 6, "数値を入力して下さい。 ")
                        ElseIf Val(Rec(5)) < 0 Then
                            OutCellErr(iRec, 6, "色番号は0以上の数値を入力して下さい。 ")
                        ElseIf Val(Rec(5)) > 6 Then
                            OutCellErr(iRec, 6, "色番号は6以下の数値を入力して下さい。 ")
                        End If
                    End If
                    '
                    If iErr = m0 Then
                        nEq_Fx = nEq_Fx + 1
                        If nEq_Fx > MaxEq_Fx Then
                            OutCellErr(iRec, 2, "式の数が最大値　" & Str(MaxEq_Fx) & "　を超えました。")
                            Exit Sub
                        End If
                        iRow_Fx(nEq_Fx) = iRec
                        Equation_Fx(nEq_Fx) = Rec(1)
                        ' A blank power means y = f(x).
                        Pwofn(nEq_Fx) = If(Rec(2) = "", 1, Val(Rec(2)))
                        Thk_Fx(nEq_Fx) = Val(Rec(4))
                        Cor_Fx(nEq_Fx) = Val(Rec(5))
                    End If
                End If
            Next iRec
        Catch ex As Exception
            'Error Message and Stop
            MessageBox.Show("入力処理(InFunction_Fx)で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1 'Error Count
        End Try
    End Sub
    '
    Private Sub DwgFx()
        '
        Dim wsA As Excel.Worksheet
        '
        Dim sFx As String
        '
        Dim Dax, Dat, Day As Double
        Dim i, j, k, n As Int32
        '
        Dim Px1(2), Py1(2) As Double
        Dim LenX, LenY, D1, D2 As Double
        '
        Try
            wsA = Globals.ThisWorkbook.Application.ActiveSheet
            '
            If nEq_Fx = 0 Then Exit Sub
            '
            '----Generate data for Fx----
            Dax = (Regx(2) - Regx(1)) / MaxPt_Fx '500divid(CellDataV segment)
            For i = 1 To nEq_Fx
                '----Detect max & min of V column----
                'Initialize Max&Min
                Dat = 1.0E+100
                Day = -1.0E+100
                For j = 0 To MaxPt_Fx
                    '
                    '----Set x-value from Min to Max by selected segment----
                    PtX_Fx(i, j) = Regx(1) + j * Dax
                    ' Each x is written to column G of the equation's row and the result read back
                    ' from column D, so the formula in D must depend on G and Excel must
                    ' recalculate on write.
                    wsA.Cells(iRow_Fx(i), 7).Value = PtX_Fx(i, j)
                    sFx = wsA.Cells(iRow_Fx(i), 4).Value
                    If (IsNumeric(sFx)) Then
                        '----Check Min.YV----
                        If Dat > Val(sFx) Then Dat = Val(sFx)
                        '----Check Max.YV----
                        If Day < Val(sFx) Then Day = Val(sFx)
                    End If
                Next j
                ' A first pass over all samples only measures the y spread. D1 is 1/200 of its
                ' power of ten: a spread of 37 gives n = 1 and D1 = 0.05. A constant result has no
                ' spread and takes n = 0.
                If Day <> Dat Then n = Int(Math.Log10(Math.Abs(Day - Dat))) Else n = 0
                D1 = 10 ^ n / 200
                '
                For j = 0 To MaxPt_Fx
                    '
                    '----Set x-value from Min to Max by selected segment----
                    PtX_Fx(i, j) = Regx(1) + j * Dax
                    wsA.Cells(iRow_Fx(i), 7).Value = PtX_Fx(i, j)
                    sFx = wsA.Cells(iRow_Fx(i), 4).Value
                    If (IsNumeric(sFx)) Then
                        'Y1の設定
                        If Pwofn(i) = 1 Then
                            '1次式の場合
                            PtY1_Fx(i, j) = Val(sFx)
                            ' When both Regy values are zero, every numeric point is accepted;
                            ' otherwise only points inside the inclusive range are.
                            If Regy(1) = 0 And Regy(2) = 0 Then
                                OFlg1_Fx(i, j) = 1          'Flg=1 of OK, 0 of Out of Regy
                            Else
                                If Regy(1) <= PtY1_Fx(i, j) And PtY1_Fx(i, j) <= Regy(2) Then
                                    OFlg1_Fx(i, j) = 1      'Flg=1 of OK, 0 of Out of Regy
                                End If
                            End If
                        Else
                            '2次式の場合
                            If Math.Abs(Val(sFx)) < D1 Then
                                sFx = "0"
                            End If
                            'Y(-)のとき
                            If Val(sFx) < 0 Then
                                GoTo l_New
                            End If
                            ' Both roots are kept: a cell value of 4 gives PtY1 = 2 and PtY2 = -2,
                            ' each flagged separately against Regy.
                            PtY1_Fx(i, j) = Math.Sqrt(Val(sFx))
                            'Y2の設定
                            PtY2_Fx(i, j) = -PtY1_Fx(i, j)
                            If Regy(1) = 0 And Regy(2) = 0 Then
                                OFlg1_Fx(i, j) = 1          'Flg=1 of OK, 0 of Out of Regy
                                OFlg2_Fx(i, j) = 1          'Flg=1 of OK, 0 of Out of Regy
                            Else
                                If Regy(1) <= PtY1_Fx(i, j) And PtY1_Fx(i, j) <= Regy(2) Then
                                    OFlg1_Fx(i, j) = 1      'Flg=1 of OK, 0 of Out of Regy
                                End If
                                If Regy(1) <= PtY2_Fx(i, j) And PtY2_Fx(i, j) <= Regy(2) Then
                                    OFlg2_Fx(i, j) = 1      'Flg=1 of OK, 0 of Out of Regy
                                End If
                            End If
                        End If
                    End If
l_New:
                Next j
            Next i
'============================================================================================
'---Get Scale of X-axis and Y-axis if Scale(1) is not defined
            'Set Scale(2,iPss)      Set Scale(1,iPss)      Set Scalx        Set Scaly
            AutoScale()
            '
            cScale(1) = Scale(1, 2)
            cScale(2) = Scale(2, 2)
'============================================================================================
'****A4図面枠の設定で、Excelで印刷された場合に用紙の中央に白くなっている範囲に, A4用紙中央が来るような図面枠の設定****
            'A4サイズ 図面枠の設定
            'Set RegA4_U(i), RegA4_V(i),cScale, cUo, and cVo
            D1 = 230.0 '(@377 Origin).297/2+2/2{左下を原点とした場合の用紙中央のX座標}
            D2 = 234.0 '(@377 Origin).210/2+24/2{左下を原点とした場合の用紙中央のY座標}
            cUo = (D1 + Xo(iPss)) / Dtpp  'Xo~U(pt)
            cVo = (D2 - Yo(iPss)) / Dtpp  'Yo~V(pt)
            '
            'Corner Reg.Mark
            RegA4_U(1, iPss) = D1 / Dtpp         'Lower Left
            RegA4_V(1, iPss) = (D2 - 210) / Dtpp 'Lower Left
            RegA4_U(2, iPss) = (D1 + 297) / Dtpp 'Upper Right
            RegA4_V(2, iPss) = D2 / Dtpp         'Upper Right
'============================================================================================
'---Drawing Fx
            For i = 1 To nEq_Fx
                'Set Line L/W
                If Thk_Fx(i) = 0.0 Then
                    cThk = 0.0001 * 1000 / Dtpp
                Else
                    cThk = Thk_Fx(i) / Dtpp
                End If
                cCr(1) = iRed(Cor_Fx(i), 2)   'Red
                cCr(2) = iGreen(Cor_Fx(i), 2) 'Green
                cCr(3) = iBlue(Cor_Fx(i), 2)  'Blue
                cLnKd = "実"
                DwgLineofFx(i)
                DwgEquation(i)
            Next i
'============================================================================================
'---Drawing X and Y axis
            'Set Data of Log Line of X and Y
            Px1(1) = Regx(1)
            Px1(2) = Regx(2)
            Py1(1) = 0.0
            Py1(2) = 0.0
            'Set Line L/W
            cThk = 0.0001 * 1000 / Dtpp   '0.0001m x 1000 / Dtpp(m/pt)
            cCr(1) = 0 'Red
            cCr(2) = 0 'Green
            cCr(3) = 170 'Blue
            cLnKd = "実"
            '
            'Drawing
            Day = Scale(2, iPss) * Scale(1, iPss) 'Full Text w/d (=Sp x Sc)
            DwgLine(1, Px1, Py1)
'----Drawing Scale No of X-axis under x-axis
            LenX = Px1(2) - Px1(1)
            If Scalx <> 0.0 Then
                k = Int(LenX / Scalx)
                Dax = Scalx
            Else
                ' The step is the leading digit times 10^n, divided by 10: LenX = 37 gives n = 1
                ' and a step of 3. The tick count is truncated, so 38/3 gives 12 and the last
                ' tick lands at 36.
                n = Int(Math.Log10(LenX))
                Dax = Int(LenX / 10 ^ n) * 10 ^ n / 10
                k = Int(LenX / Dax)
            End If
            ' Ticks span ±cScale(1) data units, which is ±1 mm on paper.
            Py1(1) = -1.0 * cScale(1)
            Py1(2) = 1.0 * cScale(1)
            ' This starts one step early so the first pass of the loop lands on Regx(1).
            Px1(1) = Px1(1) - Dax
            For i = 0 To k
                Px1(1) = Px1(1) + Dax
                Px1(2) = Px1(1)
                DwgLine(1, Px1, Py1)
                ' The label is rounded to three decimals, 2.34567 giving 2.346. Trim removes the
                ' leading space Str gives positive numbers.
                sFx = Trim(Str(Int(Px1(1) * 1000 + 0.5) / 1000))
                DwgText(1, Px1(1), Py1(1) - Day, sFx, 0.0, Day)
            Next i
            sFx = "x"
            ' The axis name sits two text heights past the last tick.
            DwgText(1, Px1(1) + 2 * Day, Py1(1) - Day, sFx, 0.0, Day)
'---Drawing Scale No of Y-axis left to y-axis
            Px1(1) = 0
            Px1(2) = 0
            ' The Y axis covers the wider of the data range and Regy.
            Py1(1) = System.Math.Min(yMin, Regy(1))
            Py1(2) = System.Math.Max(yMax, Regy(2))
            DwgLine(1, Px1, Py1)
            LenY = Py1(2) - Py1(1)
            'Y軸の桁目盛数のセット
            If Scaly <> 0.0 Then
                k = Int(LenY / Scaly)
                Dax = Scaly
            Else
                ' A zero LenY gives Log10(0), and the conversion to n throws into the Catch.
                n = Int(Math.Log10(LenY))
                Dax = (Int(LenY / 10 ^ n) * 10 ^ n) / 10
                k = Int(LenY / Dax)
            End If
            Px1(1) = -1.0 * cScale(1)
            Px1(2) = 1.0 * cScale(1)
            Py1(1) = Py1(1) - Dax
            For i = 0 To k
                Py1(1) = Py1(1) + Dax
                Py1(2) = Py1(1)
                DwgLine(1, Px1, Py1)
                sFx = Trim(Str(Int(Py1(1) * 1000 + 0.5) / 1000))
                DwgText(1, Px1(1) - Day, Py1(1), sFx, 0.0, Day)
            Next i
            sFx = "y"
            DwgText(1, Px1(1) - Day, Py1(1) + 2 * Day, sFx, 0.0, Day)
        Catch ex As Exception
            'Error Message and Stop
            MessageBox.Show("Fxの作図処理で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1 'Error Count
        End Try

    End Sub
    '
    Private Sub IniSet_Lines()
        '
        Dim i, j As Int32
        '
        'Initial Setting of LinesCompute
        'Set_iPss
        iPss = 3
        'Set iErr
        iErr = 0 'Err.Count
        'Set iLicense
        iLicense = 0 'No Approval
        'Set iRowDebug
        iRowDebug = 0 'No Debug Mode
        'Set Sheet_iPss Data
        Xo(iPss) = 0.0
        Yo(iPss) = 0.0
        For i = 1 To 6
            iRed(i, iPss) = 0
            iGreen(i, iPss) = 0
            iBlue(i, iPss) = 0
        Next i
        For i = 1 To 2
            Scale(i, iPss) = 0.0
            ' Unlike IniSet_Fx, this also clears the name-output switches for pass 3.
            iSpNOut(i, iPss) = 0
        Next i
        nPt_Ln = 0 'Err.NumberOfPt as 0⇒Not KnownPattern of DataSheet
        ' Only entries 1 to 10 are cleared.
        For i = 1 To MaxPt_Ln
            PtN_Ln(i) = ""
            PtX_Ln(i) = 0.0
            PtY_Ln(i) = 0.0
        Next i
        nLine_Ln = 0 'Err.NumberOfLines as 0⇒Not KnownPattern of DataSheet
        For i = 1 To MaxLine_Ln
            LineN_Ln(i) = ""
            Thk_Ln(i) = 0.0
            Cor_Ln(i) = 0
            LnKd_Ln(i) = ""
            iCon_Ln(1, i) = 0
            iCon_Ln(2, i) = 0
        Next i
        nCmd_Ln = 0 'Err.NumberOfCommands as 0⇒Not KnownPattern of DataSheet
        For i = 1 To MaxCmd_Ln
            iRowCm(i) = 0       'RowNo of Commands sheet
            Cmd_Ln(i) = ""      'Lin.Command as 0⇒Not KnownPattern of DataSheet
            iCm1_Ln(i) = 0      'Lin.iCmmand as 0⇒Not KnownPattern of DataSheet
            iCm2_Ln(i) = 0      'Lin.iCmmand as 0⇒Not KnownPattern of DataSheet
            dCm2_Ln(i) = 0.0    'Distance of Code=24
            iAPt_Ln(i) = 0      'APtX and APtY exist = 1,No=0
            APtX_Ln(i) = 0.0    'X ofLineIntersecyPoint after Lines
            APtY_Ln(i) = 0.0    'Y ofLineIntersecyPoint after Lines
            Leg_Ln(i) = 0.0     'Angle of Legs after Lines
            Dst_Ln(i) = 0.0     'Distance if Selected Ang
            iLnPt_Ln(1, i) = 0  'Pt No. of Lin.Element
            iLnPt_Ln(2, i) = 0  'Pt No. of Lin.Element
            For j = 1 To 4
                LnPtX_Ln(j, i) = 0.0    'Data of Line Element from n'th Pt of Command i
                LnPtY_Ln(j, i) = 0.0    'Data of Line Element from n'th Pt of Command i
            Next j
        Next i
        cScale(1) = 0.0    'Number CellWidth/1Scale for CellValue
        cScale(2) = 0.0    'Active CellWidth/1Scalefor ScaleExp.
        cUo = 0.0          'U origin(pt)
        cVo = 0.0          'V origin(pt)
        cThk = 0.0         'Line L/W (pt)
        cLnKd = "実"
        For i = 1 To 3
            cCr(i) = 0 'Color Data in RGB
        Next i
        '
        Exit Sub
    End Sub
    '
    Private Sub InMain_Lines()
        '
        Try
            ' Each reader runs only while iErr is still 0, in this fixed order.
            InCntl()        'Sheet1制御情報の読み込み
            If iErr <> 0 Then Exit Sub
            InPoint_Lines() 'PointSheetの読み込み
            If iErr <> 0 Then Exit Sub
            InLines_Lines() 'Linessheetの読み込み
            If iErr <> 0 Then Exit Sub
            InCmd_Lines()   'Commandsheetの読み込み
        Catch ex As Exception
            'Error Message and Stop
            MessageBox.Show("入力処理(Lines)で予期しないエラーが発生しました。[" & ex.Message & "]")
            iErr = iErr + 1 'Error Count
        End Try
    End Sub
    '
End Class
