' Runs geometric construction commands on shared point and line arrays, writes the results to the
' active sheet, then draws the points, lines and result markers as worksheet shapes. Dwg_Lines
' handles four commands: intersection, line spacing, perpendicular foot and ratio point. It first
' computes every command into the APt and LnPt arrays, then sets the drawing transform (cScale,
' cUo, cVo and the RegA4 region), and only then calls the drawing helpers. The helpers rely on
' this order because they read that shared state together with cThk, cCr and cLnKd. Geometry
' failures and drawing errors are counted in iErr rather than raised.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports System.Math

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Millimetre values are divided by this to get worksheet points, e.g. 297 / 0.3527777 ≈ 841.9.
    ''' </summary>
    Private Const Dtpp As Double = 0.3527777
    ''' <summary>
    ''' Threshold below which a segment length or a slope difference counts as zero.
    ''' </summary>
    Private Const Eps As Double = 1.0E-100

    ''' <summary>
    ''' For each command i, the two lines come from iCm1_Ln(i) and iCm2_Ln(i), and iCon_Ln(1 or 2,
    ''' line) gives the index of each end point. APtX/APtY hold the result point and iAPt_Ln flags
    ''' it for drawing. LnPt slots 1–2 and 3–4 hold up to two dashed leader segments, flagged by
    ''' iLnPt_Ln(1, i) and iLnPt_Ln(2, i).
    ''' </summary>
    Private Sub Dwg_Lines()
        Dim i, k, j, i1 As Integer
        Dim Lx, L_Xd As Double
        Dim Ux, Uy, Xw, Yw As Double
        Dim X2, XX As Double
        Dim iCmd As Integer                         'コマンドの実行指示[1:する]
        Dim XL(4), YL(4) As Double
        Dim S_Text As String                'ポイント名称
        Dim D_Text As Double                'テキストのドット数

        Dim Ux2, Uy2 As Double                      '共通のｘ,ｙの単位ベクトル
        Dim A(4), B(4) As Double
        Dim Xa, Ya, Xc, Yc As Double
        Dim XL_X, XL_Y As Double
        Dim d As Double
        Dim nsn As Integer

        Try

            Dim MySheet As Excel.Worksheet
            MySheet = Globals.ThisWorkbook.Application.ActiveSheet

            '-----------------
            'ｺﾏﾝﾄﾞの実行処理
            '-----------------
            For i = 1 To nCmd_Ln

                Select Case Cmd_Ln(i)
                    ' Intersection command: extend both lines to infinite lines, intersect them,
                    ' and add a dashed leader wherever the crossing lies outside a segment.
                    Case "交点"
                        XL(1) = PtX_Ln(iCon_Ln(1, iCm1_Ln(i)))
                        XL(2) = PtX_Ln(iCon_Ln(2, iCm1_Ln(i)))
                        YL(1) = PtY_Ln(iCon_Ln(1, iCm1_Ln(i)))
                        YL(2) = PtY_Ln(iCon_Ln(2, iCm1_Ln(i)))
                        XL(3) = PtX_Ln(iCon_Ln(1, iCm2_Ln(i)))
                        XL(4) = PtX_Ln(iCon_Ln(2, iCm2_Ln(i)))
                        YL(3) = PtY_Ln(iCon_Ln(1, iCm2_Ln(i)))
                        YL(4) = PtY_Ln(iCon_Ln(2, iCm2_Ln(i)))
                        Call CalIntersection(XL, YL, iCmd, Xa, Ya)
                        ' iCmd is 0 for parallel or zero-length lines; in that case no cells are
                        ' written and nothing is flagged.
                        If iCmd <> 0 Then

                            iAPt_Ln(i) = 1
                            APtX_Ln(i) = Xa
                            APtY_Ln(i) = Ya
                            MySheet.Cells(iRowCm(i), 12) = Xa
                            MySheet.Cells(iRowCm(i), 13) = Ya

                            Call CalUnitL(XL(1), XL(2), YL(1), YL(2), Ux, Uy)
                            d = Ux * (Xa - XL(1)) + Uy * (Ya - YL(1))
                            If d <= 0 Then
                                iLnPt_Ln(1, i) = 1
                                LnPtX_Ln(1, i) = XL(1)
                                LnPtY_Ln(1, i) = YL(1)
                                LnPtX_Ln(2, i) = Xa
                                LnPtY_Ln(2, i) = Ya
                            ElseIf Sqrt((XL(2) - XL(1)) ^ 2 + (YL(2) - YL(1)) ^ 2) < d Then
                                iLnPt_Ln(1, i) = 1
                                LnPtX_Ln(1, i) = XL(2)
                                LnPtY_Ln(1, i) = YL(2)
                                LnPtX_Ln(2, i) = Xa
                                LnPtY_Ln(2, i) = Ya
                            End If

                            Call CalUnitL(XL(3), XL(4), YL(3), YL(4), Ux, Uy)
                            d = Ux * (Xa - XL(3)) + Uy * (Ya - YL(3))
                            If d <= 0 Then
                                iLnPt_Ln(2, i) = 1
                                LnPtX_Ln(3, i) = XL(3)
                                LnPtY_Ln(3, i) = YL(3)
                                LnPtX_Ln(4, i) = Xa
                                LnPtY_Ln(4, i) = Ya
                            ElseIf Sqrt((XL(4) - XL(3)) ^ 2 + (YL(4) - YL(3)) ^ 2) < d Then
                                iLnPt_Ln(2, i) = 1
                                LnPtX_Ln(3, i) = XL(4)
                                LnPtY_Ln(3, i) = YL(4)
                                LnPtX_Ln(4, i) = Xa
                                LnPtY_Ln(4, i) = Ya
                            End If

                        End If

                    ' Line-spacing command: find the largest and smallest distance from either end
                    ' point of one segment to the other segment, trying each segment as the base
                    ' in turn.
                    Case "線間隔"

                        XL(1) = PtX_Ln(iCon_Ln(1, iCm1_Ln(i)))
                        XL(2) = PtX_Ln(iCon_Ln(2, iCm1_Ln(i)))
                        YL(1) = PtY_Ln(iCon_Ln(1, iCm1_Ln(i)))
                        YL(2) = PtY_Ln(iCon_Ln(2, iCm1_Ln(i)))
                        XL(3) = PtX_Ln(iCon_Ln(1, iCm2_Ln(i)))
                        XL(4) = PtX_Ln(iCon_Ln(2, iCm2_Ln(i)))
                        YL(3) = PtY_Ln(iCon_Ln(1, iCm2_Ln(i)))
                        YL(4) = PtY_Ln(iCon_Ln(2, iCm2_Ln(i)))

                        ' Sentinels so that the first computed distance always replaces both the
                        ' maximum (Lx) and the minimum (L_Xd).
                        Lx = -1.0E+100
                        L_Xd = 1.0E+100

                        For i1 = 1 To 2
                            If i1 = 1 Then
                                For j = 1 To 4
                                    A(j) = XL(j)
                                    B(j) = YL(j)
                                Next
                            Else
                                A(1) = XL(3) : B(1) = YL(3)    'ライーンNo.2を基準にしてライン１とライーンNo.2の交点からの線間隔を算出する
                                A(2) = XL(4) : B(2) = YL(4)
                                A(3) = XL(1) : B(3) = YL(1)
                                A(4) = XL(2) : B(4) = YL(2)
                            End If

                            ' Distance from end point (Xc, Yc) to the base segment A(1)-A(2).
                            ' Before the start it is the distance to A(1); past the end it is the
                            ' distance to A(2); otherwise it is the perpendicular distance.
                            ' Example: base (0,0)-(10,0) and point (4,3) give d = 4, X2 = sqrt(16
                            ' + 9 − 16) = 3, with foot (4,0).
                            For k = 3 To 4
                                Xc = A(k) : Yc = B(k)
                                Call CalUnitL(A(1), A(2), B(1), B(2), Ux, Uy)
                                d = Ux * (Xc - A(1)) + Uy * (Yc - B(1))
                                nsn = 0
                                If d <= 0 Then
                                    nsn = 1
                                    X2 = Sqrt((Xc - A(1)) ^ 2 + (Yc - B(1)) ^ 2)
                                ElseIf d < Sqrt((A(2) - A(1)) ^ 2 + (B(2) - B(1)) ^ 2) Then
                                    nsn = 2
                                    X2 = Sqrt((Xc - A(1)) ^ 2 + (Yc - B(1)) ^ 2 - d ^ 2)
                                    XX = Sqrt((A(2) - A(1)) ^ 2 + (B(2) - B(1)) ^ 2)
                                    ' The foot point is written into APtX/APtY whenever the
                                    ' projection falls inside the segment. iAPt_Ln is set only
                                    ' when that case also gives a new maximum.
                                    APtX_Ln(i) = A(1) + (A(2) - A(1)) * d / XX
                                    APtY_Ln(i) = B(1) + (B(2) - B(1)) * d / XX
                                Else
                                    nsn = 3
                                    X2 = Sqrt((Xc - A(2)) ^ 2 + (Yc - B(2)) ^ 2)
                                End If

                                ' A new maximum moves leader 1 (slots 1–2) to this point and its
                                ' nearest point on the base.
                                If Lx < X2 Then
                                    Lx = X2
                                    iLnPt_Ln(1, i) = 1
                                    LnPtX_Ln(1, i) = Xc
                                    LnPtY_Ln(1, i) = Yc
                                    If nsn = 1 Then
                                        LnPtX_Ln(2, i) = A(1)
                                        LnPtY_Ln(2, i) = B(1)
                                    ElseIf nsn = 2 Then
                                        iAPt_Ln(i) = 1
                                        LnPtX_Ln(2, i) = APtX_Ln(i)
                                        LnPtY_Ln(2, i) = APtY_Ln(i)
                                    ElseIf nsn = 3 Then
                                        LnPtX_Ln(2, i) = A(2)
                                        LnPtY_Ln(2, i) = B(2)
                                    End If
                                End If
                                ' A new minimum moves leader 2 (slots 3–4) in the same way.
                                If L_Xd > X2 Then
                                    L_Xd = X2
                                    iLnPt_Ln(2, i) = 1
                                    LnPtX_Ln(3, i) = Xc
                                    LnPtY_Ln(3, i) = Yc
                                    If nsn = 1 Then
                                        LnPtX_Ln(4, i) = A(1)
                                        LnPtY_Ln(4, i) = B(1)
                                    ElseIf nsn = 2 Then
                                        LnPtX_Ln(4, i) = APtX_Ln(i)
                                        LnPtY_Ln(4, i) = APtY_Ln(i)
                                    ElseIf nsn = 3 Then
                                        LnPtX_Ln(4, i) = A(2)
                                        LnPtY_Ln(4, i) = B(2)
                                    End If
                                End If
                            Next k
                        Next i1

                        ' If the segments truly cross, the minimum spacing is 0 and its leader is
                        ' dropped. The crossing point goes to columns 12–13; otherwise those cells
                        ' are blanked.
                        Call Intersection(XL, YL, iCmd)
                        If iCmd <> 0 Then
                            L_Xd = 0 : iLnPt_Ln(2, i) = 0
                            Call CalIntersection(XL, YL, iCmd, Xa, Ya)
                            MySheet.Cells(iRowCm(i), 12) = Xa
                            MySheet.Cells(iRowCm(i), 13) = Ya
                        Else
                            MySheet.Cells(iRowCm(i), 12) = ""
                            MySheet.Cells(iRowCm(i), 13) = ""
                        End If

                        ' Column 14 receives the largest spacing and column 15 the smallest.
                        MySheet.Cells(iRowCm(i), 14) = Lx
                        MySheet.Cells(iRowCm(i), 15) = L_Xd

                    ' Perpendicular command: here iCm1_Ln(i) is a point index, not a line index,
                    ' and the foot of the perpendicular is dropped onto line iCm2_Ln(i).
                    Case "垂線"
                        XL(1) = PtX_Ln(iCm1_Ln(i))
                        YL(1) = PtY_Ln(iCm1_Ln(i))

                        XL(3) = PtX_Ln(iCon_Ln(1, iCm2_Ln(i)))
                        XL(4) = PtX_Ln(iCon_Ln(2, iCm2_Ln(i)))
                        YL(3) = PtY_Ln(iCon_Ln(1, iCm2_Ln(i)))
                        YL(4) = PtY_Ln(iCon_Ln(2, iCm2_Ln(i)))

                        Call CalUnitV(XL(3), XL(4), YL(3), YL(4), Ux2, Uy2)

                        A(1) = XL(1) : B(1) = YL(1)
                        A(2) = XL(1) + Ux2 : B(2) = YL(1) + Uy2
                        A(3) = XL(3) : B(3) = YL(3)
                        A(4) = XL(4) : B(4) = YL(4)

                        Call CalIntersection(A, B, iCmd, Xa, Ya)

                        If iCmd <> 0 Then
                            iAPt_Ln(i) = 1
                            APtX_Ln(i) = Xa
                            APtY_Ln(i) = Ya
                            ' Leg length is the distance from the given point to the foot, written
                            ' to column 14.
                            Leg_Ln(i) = Sqrt((Xa - A(1)) ^ 2 + (Ya - B(1)) ^ 2)
                            MySheet.Cells(iRowCm(i), 12) = Xa
                            MySheet.Cells(iRowCm(i), 13) = Ya
                            MySheet.Cells(iRowCm(i), 14) = Leg_Ln(i)

                        Else
                            iAPt_Ln(i) = 0
                        End If

                        If iAPt_Ln(i) <> 0 Then
                            iLnPt_Ln(1, i) = 1
                            LnPtX_Ln(1, i) = A(1)
                            LnPtY_Ln(1, i) = B(1)
                            LnPtX_Ln(2, i) = Xa
                            LnPtY_Ln(2, i) = Ya

                            Call CalUnitL(XL(3), XL(4), YL(3), YL(4), Ux, Uy)
                            d = Ux * (Xa - XL(3)) + Uy * (Ya - YL(3))
                            If d <= 0 Then
                                iLnPt_Ln(2, i) = 1
                                LnPtX_Ln(3, i) = XL(3)
                                LnPtY_Ln(3, i) = YL(3)
                                LnPtX_Ln(4, i) = Xa
                                LnPtY_Ln(4, i) = Ya
                            ElseIf Sqrt((XL(4) - XL(3)) ^ 2 + (YL(4) - YL(3)) ^ 2) < d Then
                                iLnPt_Ln(2, i) = 1
                                LnPtX_Ln(3, i) = XL(4)
                                LnPtY_Ln(3, i) = YL(4)
                                LnPtX_Ln(4, i) = Xa
                                LnPtY_Ln(4, i) = Ya
                            End If
                        End If
                    ' Ratio command: the point P1 + t·(P2 − P1) with t = dCm2_Ln(i). Example:
                    ' (0,0)-(10,0) with t = 0.3 gives (3,0) and Dst_Ln = 3.
                    Case "比率"
                        XL(1) = PtX_Ln(iCon_Ln(1, iCm1_Ln(i)))
                        XL(2) = PtX_Ln(iCon_Ln(2, iCm1_Ln(i)))
                        YL(1) = PtY_Ln(iCon_Ln(1, iCm1_Ln(i)))
                        YL(2) = PtY_Ln(iCon_Ln(2, iCm1_Ln(i)))
                        XL_X = XL(2) - XL(1)
                        XL_Y = YL(2) - YL(1)
                        Xa = XL(1) + XL_X * dCm2_Ln(i)
                        Ya = YL(1) + XL_Y * dCm2_Ln(i)

                        iAPt_Ln(i) = 1
                        APtX_Ln(i) = Xa
                        APtY_Ln(i) = Ya

                        Dst_Ln(i) = Sqrt((Xa - XL(1)) ^ 2 + (Ya - YL(1)) ^ 2)
                        MySheet.Cells(iRowCm(i), 12) = Xa
                        MySheet.Cells(iRowCm(i), 13) = Ya
                        MySheet.Cells(iRowCm(i), 14) = Dst_Ln(i)

                        ' A negative t places the point before P1, so the stored distance is
                        ' negated, but only after column 14 has received the positive value. The
                        ' leader then runs from P1.
                        If dCm2_Ln(i) < 0 Then
                            Dst_Ln(i) = -Dst_Ln(i)
                            iLnPt_Ln(1, i) = 1
                            LnPtX_Ln(1, i) = XL(1)
                            LnPtY_Ln(1, i) = YL(1)
                            LnPtX_Ln(2, i) = Xa
                            LnPtY_Ln(2, i) = Ya
                        ElseIf dCm2_Ln(i) < 1 Then
                            iLnPt_Ln(1, i) = 0
                        Else
                            iLnPt_Ln(1, i) = 1
                            LnPtX_Ln(1, i) = XL(2)
                            LnPtY_Ln(1, i) = YL(2)
                            LnPtX_Ln(2, i) = Xa
                            LnPtY_Ln(2, i) = Ya
                        End If

                End Select

            Next

            '-----------------------------------------
            '図面化
            '-----------------------------------------

            '-----------------------------
            ' A4枠の作成
            '-----------------------------

            Call AutoScale()

            ' The model-to-paper scale always comes from column 3 of Scale, whatever the current
            ' pass iPss.
            cScale(1) = Scale(1, 3)
            cScale(2) = Scale(2, 3)

            Xw = 288         '作画領域の範囲
            Yw = 233
            ' Paper origin in points. Xw and Yw are millimetre offsets plus the per-pass origin
            ' Xo/Yo. V is measured downward, so Yo is subtracted.
            cUo = (Xw + Xo(iPss)) / Dtpp
            cVo = (Yw - Yo(iPss)) / Dtpp

            ' Drawable region in points: U spans 288 mm to 585 mm (297 mm wide) and V spans 23 mm
            ' to 233 mm (210 mm high). JudgeRegion rejects shapes that fall outside it.
            RegA4_U(1, iPss) = Xw / Dtpp
            RegA4_V(1, iPss) = (Yw - 210) / Dtpp       'ｗ210mm*h297mmの中に作画す
            RegA4_U(2, iPss) = (Xw + 297) / Dtpp : RegA4_V(2, iPss) = Yw / Dtpp

            '-----------------------------------------
            '座標軸の作成
            '-----------------------------------------

            cThk = 0.1
            ' Default pen: dark blue solid. cThk is not divided by Dtpp here, unlike the later
            ' settings.
            cCr(1) = 0 : cCr(2) = 0 : cCr(3) = 170 : cLnKd = "実"

            Call DwgAxis(20.0, 20.0, 1.6)

            ' Point markers and names are drawn only when the pass enables them. Marker radius and
            ' text size scale with Scale(1, iPss), and each label is shifted left by its own size.
            If iSpNOut(1, iPss) <> 0 Then
                For i = 1 To nPt_Ln

                    Call DwgCircle(0, PtX_Ln(i), PtY_Ln(i), 1.0# * Scale(1, iPss))

                    S_Text = Trim(PtN_Ln(i))
                    D_Text = 3.0# * Scale(1, iPss)
                    Call DwgText(1, PtX_Ln(i) - D_Text, PtY_Ln(i), S_Text, 0.0#, D_Text)

                Next
            End If

            If iSpNOut(2, iPss) <> 0 Then
                For i = 1 To nLine_Ln

                    ' A thickness of 0 falls back to 0.1 mm; the millimetre value is converted to
                    ' points.
                    If Thk_Ln(i) = 0 Then

                        cThk = 0.1 / Dtpp

                    Else
                        cThk = Thk_Ln(i) / Dtpp
                    End If

                    cCr(1) = iRed(Cor_Ln(i), 3)
                    cCr(2) = iGreen(Cor_Ln(i), 3)
                    cCr(3) = iBlue(Cor_Ln(i), 3)

                    ' Only the first character of the line kind is used. DwgLine recognises solid,
                    ' dashed and chain-dot, and an empty kind means solid.
                    If LnKd_Ln(i) <> "" Then
                        cLnKd = Left(LnKd_Ln(i), 1)

                    Else
                        cLnKd = "実"
                    End If

                    XL(1) = PtX_Ln(iCon_Ln(1, i))
                    XL(2) = PtX_Ln(iCon_Ln(2, i))
                    YL(1) = PtY_Ln(iCon_Ln(1, i))
                    YL(2) = PtY_Ln(iCon_Ln(2, i))

                    Call DwgLine(1, XL, YL)

                    S_Text = Trim(LineN_Ln(i))
                    D_Text = 3.0# * Scale(1, iPss)
                    ' The label is placed near the segment midpoint, shifted left by the text size
                    ' and down by half of it.
                    Call DwgText(1, ((XL(1) + XL(2)) / 2#) - D_Text, ((YL(1) + YL(2) - D_Text) / 2#), S_Text, 0.0#, D_Text)

                Next
            End If

            '-----------------------------------
            'コマンド図面の再描画
            '-----------------------------------
            cThk = 0.1 / Dtpp
            cCr(1) = 0 : cCr(2) = 0 : cCr(3) = 170 : cLnKd = "実"

            ' Result points from the commands are marked with the same small circle used for input
            ' points.
            For i = 1 To nCmd_Ln             '交点の作図

                If iAPt_Ln(i) <> 0 Then
                    Call DwgCircle(0, APtX_Ln(i), APtY_Ln(i), 1.0# * Scale(1, iPss))       '交点
                End If
            Next

            ' Every command leader is drawn dashed. For j = 1 it uses LnPt slots 1–2 and for j = 2
            ' slots 3–4.
            cLnKd = "破"
            For i = 1 To nCmd_Ln
                For j = 1 To 2
                    If iLnPt_Ln(j, i) <> 0 Then
                        XL(1) = LnPtX_Ln(2 * (j - 1) + 1, i)
                        YL(1) = LnPtY_Ln(2 * (j - 1) + 1, i)
                        XL(2) = LnPtX_Ln(2 * (j - 1) + 2, i)
                        YL(2) = LnPtY_Ln(2 * (j - 1) + 2, i)

                        Call DwgLine(1, XL, YL)
                    End If
                Next
            Next

        Catch ex As Exception

            ' Any failure abandons the rest of the drawing; the message is shown and the error
            ' counter increases.
            MessageBox.Show("Linesの作図処理" & "で予期しないエラーが発生しました。[" & ex.Message & "]")

            iErr = iErr + 1

        End Try

    End Sub


    ''' <summary>
    ''' Returns the unit direction from (xi, yi) to (xj, yj), e.g. (0,0)-(3,4) gives (0.6, 0.8). For
    ''' a zero-length segment it only increments iErr and leaves ix and iy holding whatever the
    ''' caller passed in.
    ''' </summary>
    Private Sub CalUnitL(ByVal xi As Double, ByVal xj As Double, ByVal yi As Double, ByVal yj As Double, ByRef ix As Double, ByRef iy As Double)

        Dim Lx As Double

        Lx = Sqrt((xj - xi) ^ 2 + (yj - yi) ^ 2)
        If Lx < Eps Then
            iErr = iErr + 1 : Exit Sub
        End If

        ix = (xj - xi) / Lx : iy = (yj - yi) / Lx

        Exit Sub

    End Sub

    ''' <summary>
    ''' Returns the unit direction rotated 90° counterclockwise, e.g. (0,0)-(3,4) gives (−0.8, 0.6).
    ''' The divisor Ux² + Uy² equals 1 for a unit vector. A zero-length segment leaves jx and jy
    ''' unchanged and increments iErr.
    ''' </summary>
    Private Sub CalUnitV(ByVal xi As Double, ByVal xj As Double, ByVal yi As Double, ByVal yj As Double, ByRef jx As Double, ByRef jy As Double)
        Dim Lx, Ux, Uy As Double

        Lx = Sqrt((xj - xi) ^ 2 + (yj - yi) ^ 2)
        If Lx < Eps Then
            iErr = iErr + 1 : Exit Sub
        End If

        Ux = (xj - xi) / Lx : Uy = (yj - yi) / Lx
        jx = -Uy / (Ux ^ 2 + Uy ^ 2) : jy = Ux / (Ux ^ 2 + Uy ^ 2)

        Exit Sub

    End Sub

    ''' <summary>
    ''' Intersects the infinite lines through points 1–2 and 3–4 in slope-intercept form, with iIp =
    ''' 1 on success. Zero-length segments set iIp = 0 and count an error. Parallel lines set iIp =
    ''' 0 without counting one.
    ''' </summary>
    Private Sub CalIntersection(ByRef X As Double(), ByRef Y As Double(), ByRef iIp As Integer, ByRef Xi As Double, ByRef Yi As Double)

        Dim A1, A2, B1, B2 As Double

        If (X(2) - X(1)) ^ 2 + (Y(2) - Y(1)) ^ 2 = 0 Then
            iErr = iErr + 1 : iIp = 0 : Exit Sub
        End If
        If (X(4) - X(3)) ^ 2 + (Y(4) - Y(3)) ^ 2 = 0 Then
            iErr = iErr + 1 : iIp = 0 : Exit Sub
        End If

        ' A vertical line gets the sentinel slope 1E+100; its intercept is then meaningless, so
        ' the branches below take X from that line and Y from the other line.
        If X(1) - X(2) = 0 Then
            A1 = 1.0E+100
        ElseIf Y(1) - Y(2) = 0 Then
            A1 = 0
        Else
            A1 = (Y(1) - Y(2)) / (X(1) - X(2))
        End If
        B1 = Y(1) - A1 * X(1)
        If X(3) - X(4) = 0 Then
            A2 = 1.0E+100
        ElseIf Y(3) - Y(4) = 0 Then
            A2 = 0
        Else
            A2 = (Y(3) - Y(4)) / (X(3) - X(4))
        End If
        B2 = Y(3) - A2 * X(3)

        ' Equal slopes, including two vertical lines, mean no single intersection.
        If Abs(A1 - A2) < Eps Then
            iIp = 0 : Exit Sub
        End If

        iIp = 1
        ' Example: line (0,0)-(1,1) has A1 = 1 and B1 = 0, and line (2,0)-(2,5) is vertical. The
        ' result is Xi = 2, Yi = 1·2 + 0 = 2.
        If A1 = 1.0E+100 Then
            Xi = X(1)
            Yi = A2 * Xi + B2
        ElseIf A2 = 1.0E+100 Then
            Xi = X(3)
            Yi = A1 * Xi + B1
        Else
            Xi = (B2 - B1) / (A1 - A2)
            Yi = A1 * Xi + B1
        End If

        Exit Sub

    End Sub

    Private Sub Intersection(ByRef X As Double(), ByRef Y As Double(), ByRef iIs As Integer)
        '線分１－２と線分３－４が交差する場合に[1]を返す。

        If ((X(1) - X(2)) * (Y(3) - Y(1)) + (Y(1) - Y(2)) * (X(1) - X(3))) * ( _
             (X(1) - X(2)) * (Y(4) - Y(1)) + (Y(1) - Y(2)) * (X(1) - X(4))) < 0 _
             AndAlso ((X(3) - X(4)) * (Y(1) - Y(3)) + (Y(3) - Y(4)) * (X(3) - X(1))) * ( _
            (X(3) - X(4)) * (Y(2) - Y(3)) + (Y(3) - Y(4)) * (X(3) - X(2))) < 0 _
            Then
            iIs = 1
            Exit Sub
        End If

        iIs = 0


    End Sub

    ''' <summary>
    ''' Sets iRg to 1 when U is outside the region and to 2 when V is outside. If both are outside,
    ''' 2 wins because it is assigned last. Values exactly on the bounds count as inside.
    ''' </summary>
    Private Sub JudgeRegion(ByVal Ud As Object, ByVal Vd As Object, ByRef iRg As Object)

        iRg = 0
        If Ud < RegA4_U(1, iPss) Or Ud > RegA4_U(2, iPss) Then
            iRg = 1             '横方向の領域外
        End If
        If Vd < RegA4_V(1, iPss) Or Vd > RegA4_V(2, iPss) Then
            iRg = 2             '縦方向の領域外
        End If

    End Sub

    ''' <summary>
    ''' Draws one segment from model coordinates. iE is used only to locate the row that receives
    ''' the error message.
    ''' </summary>
    Private Sub DwgLine(ByVal iE As Integer, ByRef X As Double(), ByRef Y As Double())

        Dim MySheet As Excel.Worksheet
        MySheet = Globals.ThisWorkbook.Application.ActiveSheet

        Dim iRg, m As Integer
        Dim yr As Single()

        Dim xr As Single()

        ReDim yr(2) : ReDim xr(2)

        ' A zero-length segment is reported only on the first pass; later passes skip it silently.
        If X(1) = X(2) And Y(1) = Y(2) Then
            If iPss = 1 Then
                OutCellErr(iRowData_2D(iE), 9, "始点と終点の座標値が一致しています。")
            Else
                '複数スケールの時には、領域内より優先して描画することがある
            End If
            Exit Sub
        End If

        For m = 1 To 2
            ' Model units are divided by the scale to get millimetres, then converted to points,
            ' with Y flipped because sheet V grows downward. Example: X = 1000 at scale 100 is 10
            ' mm, about 28.35 points right of cUo.
            xr(m) = cUo + X(m) / cScale(1) / Dtpp
            yr(m) = cVo - Y(m) / cScale(1) / Dtpp

        Next
        ' Both end points must be inside the region; otherwise the whole segment is skipped rather
        ' than clipped.
        Call JudgeRegion(xr(1), yr(1), iRg)
        If iRg <> 0 Then
            Exit Sub        '外部領域の場合[iRg=1,2]
        End If
        Call JudgeRegion(xr(2), yr(2), iRg)
        If iRg <> 0 Then
            Exit Sub        '外部領域の場合[iRg=1,2]
        End If

        With MySheet.Shapes.AddLine(xr(1), yr(1), xr(2), yr(2))
            With .Line
                .Weight = cThk
                .ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))

                ' Pen width, colour and dash come from the shared cThk, cCr and cLnKd. Any other
                ' kind value leaves the shape's default dash.
                If cLnKd = "実" Then
                    .DashStyle = MsoLineDashStyle.msoLineSolid
                ElseIf cLnKd = "破" Then
                    .DashStyle = MsoLineDashStyle.msoLineDash
                ElseIf cLnKd = "鎖" Then
                    .DashStyle = MsoLineDashStyle.msoLineDashDot
                End If
            End With
        End With


    End Sub

    ''' <summary>
    ''' Draws a smooth curve through three model points as a chain of short straight shapes, with
    ''' the same transform, region check and pen as DwgLine.
    ''' </summary>
    Private Sub DwgPL(ByVal iE As Integer, ByRef X As Double(), ByRef Y As Double())

        Dim MySheet As Excel.Worksheet
        MySheet = Globals.ThisWorkbook.Application.ActiveSheet

        Dim iRg, m As Integer
        Dim yr As Single()
        Dim xr As Single()
        Dim m_a, m_b, m_c, m_d As Double
        ReDim yr(3) : ReDim xr(3)

        ' The curve is skipped only when all three points coincide.
        If X(1) = X(2) And X(2) = X(3) And Y(1) = Y(2) And Y(2) = Y(3) Then
            If iPss = 1 Then
                OutCellErr(iRowData_2D(iE), 9, "始点、中間点、終点の座標値が一致しています。")
            Else
                '複数スケールの時には、領域内より優先して描画することがある
            End If
            Exit Sub
        End If

        For m = 1 To 3
            xr(m) = cUo + X(m) / cScale(1) / Dtpp
            yr(m) = cVo - Y(m) / cScale(1) / Dtpp

        Next
        Call JudgeRegion(xr(1), yr(1), iRg)
        If iRg <> 0 Then
            Exit Sub        '外部領域の場合[iRg=1,2]
        End If
        Call JudgeRegion(xr(2), yr(2), iRg)
        If iRg <> 0 Then
            Exit Sub        '外部領域の場合[iRg=1,2]
        End If

        Call JudgeRegion(xr(3), yr(3), iRg)
        If iRg <> 0 Then
            Exit Sub        '外部領域の場合[iRg=1,2]
        End If

        Dim xxi(3), yyi(3) As Single

        xxi(1) = xr(1)
        yyi(1) = yr(1)


        ' Quadratic Lagrange weights in the parameter a give point 1 at a = −1, point 2 at a = 0
        ' and point 3 at a = 1, and the three weights always sum to 1. Example: a = 0.5 gives
        ' −0.125, 0.75 and 0.375. The chain starts at point 1, and a advances by 0.1 until it
        ' exceeds 1.
        m_a = -0.9
        Do

            m_b = -0.5 * m_a * (1.0# - m_a)
            m_c = (1.0# - m_a) * (1.0# + m_a)
            m_d = 0.5 * m_a * (1.0# + m_a)

            xxi(2) = m_b * xr(1) + m_c * xr(2) + m_d * xr(3)
            yyi(2) = m_b * yr(1) + m_c * yr(2) + m_d * yr(3)

            With MySheet.Shapes.AddLine(xxi(1), yyi(1), xxi(2), yyi(2))

                With .Line
                    .Weight = cThk
                    .ForeColor.RGB = RGB(cCr(1), cCr(2), cCr(3))

                    If cLnKd = "実" Then
                        .DashStyle = MsoLineDashStyle.msoLineSolid
                    ElseIf cLnKd = "破" Then
                        .DashStyle = MsoLineDashStyle.msoLineDash
                    ElseIf cLnKd = "鎖" Then
                        .DashStyle = MsoLineDashStyle.msoLineDashDot
                    End If
                End With
            End With
            ' Each piece starts where the previous one ended, so the pieces join into one
            ' continuous polyline.
            xxi(1) = xxi(2)
            yyi(1) = yyi(2)
            m_a = m_a + 0.1
        Loop Until m_a > 1.0#


    End Sub

End Class
