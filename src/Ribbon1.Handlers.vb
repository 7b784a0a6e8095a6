' Ribbon event handlers drive three calculation sheets (計算シート2D, 計算シートFx and 計算シートLines), always
' acting on the active worksheet. The run buttons go through Exec_2D, Exec_Fx or Exec_Lines. Each
' one calls CheckSheet to verify the sheet name and licence, then a Calc routine that resets the
' sheet, reads input and draws, stopping as soon as the shared error counter iErr is nonzero. The
' zoom and move drop-downs edit control cells (C24, C8 and D8) and then rerun the matching Exec
' routine, so the drawing is rebuilt from the new values. The colour and font handlers store their
' picks in sheet cells and in shared state such as gColor and the arrays indexed by iPss, the
' sheet pattern number 1 to 3.
Option Explicit On 

Imports Microsoft.Office.Tools.Ribbon
Imports System.Math
Imports System.Drawing
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Upper bound of the element loop in IniSet_2D, so every element slot from 1 to 5000 is
    ''' cleared before each 2D run.
    ''' </summary>
    Const MaxElm_2D As Integer = 5000           ' Max. element

    Private Sub Ribbon1_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button2D_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button2D.Click

        Exec_2D()               '2D実行

    End Sub

    Private Sub ButtonFx_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonFx.Click

        Exec_Fx()               '関数実行

    End Sub

    Private Sub ButtonLines_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonLines.Click

        Exec_Lines()

    End Sub

    ''' <summary>
    ''' Stores a colour for one numbered slot: the selected item's label is read as a number and
    ''' picks the row. For example, label "3" writes R, G and B into row 15, columns D to F.
    ''' </summary>
    Private Sub DropDownColor_SelectionChanged(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles DropDownColor.SelectionChanged
        Dim xlWS As Excel.Worksheet
        Dim strSheetName As String
        Dim cldA As New ColorDialog()
        Dim iItm As Integer
        Dim sItm As String
        Try
            xlWS = Globals.ThisWorkbook.Application.ActiveSheet
            strSheetName = xlWS.Name
            If strSheetName = "計算シート2D" Or strSheetName = "計算シートFx" Or strSheetName = "計算シートLines" Then

                sItm = DropDownColor.SelectedItem.Label
                ' Val returns 0 for a label that does not start with a number, so such items leave
                ' without opening the dialog.
                iItm = Val(sItm)
                If iItm = 0 Then
                    Exit Sub
                End If
                ' Preloading the dialog with gColor means an OK with no change keeps the current
                ' colour.
                cldA.Color = gColor                          'ColorDialogに色を設定しておく（必要なら）
                cldA.AllowFullOpen = True                    '「作成したカスタムカラー」用のボタンを有効にする
                cldA.SolidColorOnly = False

                If cldA.ShowDialog() = DialogResult.OK Then
                    DropDownColor.Label = cldA.Color.ToString
                    gColor = cldA.Color
                End If

                ' These writes happen even when the dialog is cancelled; in that case they store
                ' the previous gColor.
                xlWS.Cells(12 + iItm, 4) = gColor.R
                xlWS.Cells(12 + iItm, 5) = gColor.G
                xlWS.Cells(12 + iItm, 6) = gColor.B

            Else
                MessageBox.Show(" 計算シート2D、計算シートFx　または　計算シートLines　シートを選択して下さい。 ")
            End If
        Catch ex As Exception
            MessageBox.Show("色選択で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub

    ''' <summary>
    ''' Records the chosen font per sheet pattern in the arrays indexed by iPss and echoes the size
    ''' (scaled by Dtpp) and the name into D24 and E24. On other sheets it does nothing and shows no
    ''' message.
    ''' </summary>
    Private Sub ButtonFont_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonFont.Click
        Dim xlWS As Excel.Worksheet
        Dim strSheetName As String
        Dim fdg As New FontDialog()

        Try
            xlWS = Globals.ThisWorkbook.Application.ActiveSheet
            strSheetName = xlWS.Name
            If strSheetName = "計算シート2D" Or strSheetName = "計算シートFx" Or strSheetName = "計算シートLines" Then
                If strSheetName = "計算シート2D" Then
                    iPss = 1
                ElseIf strSheetName = "計算シートFx" Then
                    iPss = 2
                ElseIf strSheetName = "計算シートLines" Then
                    iPss = 3
                End If

                If fdg.ShowDialog() = DialogResult.OK Then
                    ' InFD(iPss) = 1 flags that this pattern has a font chosen through the dialog.
                    InFD(iPss) = 1
                    FontName(iPss) = fdg.Font.Name
                    FontBold(iPss) = fdg.Font.Bold
                    FontItalic(iPss) = fdg.Font.Italic
                    FontSizeInPoints(iPss) = fdg.Font.SizeInPoints
                    xlWS.Cells(24, 4) = FontSizeInPoints(iPss) * Dtpp
                    xlWS.Cells(24, 5) = FontName(iPss)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("フォント選択で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub

    ''' <summary>
    ''' Deletes one family of shapes on the 2D sheet, telling them apart by the shape-name prefix
    ''' ("Stra", "Oval", "Text"). Text boxes are further split by caption prefix: "El=" marks
    ''' element names and "Pt=" marks point names.
    ''' </summary>
    Private Sub DropDownErase_SelectionChanged(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles DropDownErase.SelectionChanged
        Dim xlWS As Excel.Worksheet
        Dim strSheetName As String
        Dim ErCode As String
        Dim Shs As Excel.Shapes
        Dim ShpsStra As Excel.Shape
        Dim ShpsOval As Excel.Shape
        Dim ShpsText0 As Excel.Shape
        Dim ShpsText1 As Excel.Shape
        Dim ShpsText2 As Excel.Shape

        Try
            xlWS = Globals.ThisWorkbook.Application.ActiveSheet
            strSheetName = xlWS.Name

            Shs = xlWS.Shapes
            If strSheetName = "計算シート2D" Then
                ErCode = DropDownErase.SelectedItem.Label
                ' This item exits without deleting anything.
                If ErCode = "再選択を可能にする" Then
                    Exit Sub
                End If
                If ErCode = "線" Then
                    For Each ShpsStra In Shs
                        If Left(ShpsStra.Name, 4) = "Stra" Then
                            ShpsStra.Delete()
                        End If
                    Next ShpsStra
                ElseIf ErCode = "円" Then
                    For Each ShpsOval In Shs
                        If Left(ShpsOval.Name, 4) = "Oval" Then
                            ShpsOval.Delete()
                        End If
                    Next ShpsOval
                ElseIf ErCode = "テキスト" Then
                    For Each ShpsText0 In Shs
                        If Left(ShpsText0.Name, 4) = "Text" Then
                            ' Plain text is any "Text" shape whose caption starts with neither
                            ' "El=" nor "Pt=", so element and point labels survive this choice.
                            If Not Left(ShpsText0.TextFrame.Characters.Caption, 3) = "El=" And Not Left(ShpsText0.TextFrame.Characters.Caption, 3) = "Pt=" Then
                                ShpsText0.Delete()
                            End If
                        End If
                    Next ShpsText0
                ElseIf ErCode = "要素名" Then
                    For Each ShpsText1 In Shs
                        If Left(ShpsText1.Name, 4) = "Text" Then
                            If Left(ShpsText1.TextFrame.Characters.Caption, 3) = "El=" Then
                                ShpsText1.Delete()
                            End If
                        End If
                    Next ShpsText1
                ElseIf ErCode = "点名" Then
                    For Each ShpsText2 In Shs
                        If Left(ShpsText2.Name, 4) = "Text" Then
                            If Left(ShpsText2.TextFrame.Characters.Caption, 3) = "Pt=" Then
                                ShpsText2.Delete()
                            End If
                        End If
                    Next ShpsText2
                End If
            Else
                MessageBox.Show(" 計算シート2D　シートを選択して下さい。 ")
            End If
        Catch ex As Exception
            MessageBox.Show("図形消去で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub

    ''' <summary>
    ''' Rescales the drawing by dividing the value in C24 by the chosen percentage and then
    ''' redrawing. For example, C24 = 10 with item "200" gives 10 / 2 = 5, and item "50" gives 10 /
    ''' 0.5 = 20.
    ''' </summary>
    Private Sub DropDownZoom_SelectionChanged(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles DropDownZoom.SelectionChanged
        Dim xlWS As Excel.Worksheet
        Dim strSheetName As String
        Dim NowZ As Double
        Dim sItm As String
        Try
            xlWS = Globals.ThisWorkbook.Application.ActiveSheet
            strSheetName = xlWS.Name
            If strSheetName = "計算シート2D" Or strSheetName = "計算シートFx" Or strSheetName = "計算シートLines" Then
                sItm = DropDownZoom.SelectedItem.Label
                ' This item exits before C24 is read, so the cell and the drawing stay as they
                ' are.
                If sItm = "再選択を可能にする" Then
                    Exit Sub
                End If
                NowZ = xlWS.Cells(24, 3).Value()
                xlWS.Cells(24, 3).Value = NowZ / (Val(sItm) / 100.0#)
                ' Rerunning the sheet's own Exec routine rebuilds all shapes from the changed
                ' control cell.
                If strSheetName = "計算シート2D" Then
                    Exec_2D()
                ElseIf strSheetName = "計算シートFx" Then
                    Exec_Fx()
                ElseIf strSheetName = "計算シートLines" Then
                    Exec_Lines()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("図形の拡大と縮小で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub

    ''' <summary>
    ''' Shifts the drawing vertically by adding the item's numeric value to D8 and redrawing. For
    ''' example, D8 = 100 with item "-20" gives 80.
    ''' </summary>
    Private Sub DropDownMoveUD_SelectionChanged(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles DropDownMoveUD.SelectionChanged
        Dim xlWS As Excel.Worksheet
        Dim strSheetName As String
        Dim sItm As String
        Dim dTmp As Double
        Try
            xlWS = Globals.ThisWorkbook.Application.ActiveSheet
            strSheetName = xlWS.Name
            If strSheetName = "計算シート2D" Or strSheetName = "計算シートFx" Or strSheetName = "計算シートLines" Then
                sItm = DropDownMoveUD.SelectedItem.Label
                If sItm = "再選択を可能にする" Then
                    Exit Sub
                End If
                dTmp = xlWS.Cells(8, 4).Value()
                xlWS.Cells(8, 4).Value = dTmp + Val(sItm)
                If strSheetName = "計算シート2D" Then
                    Exec_2D()
                ElseIf strSheetName = "計算シートFx" Then
                    Exec_Fx()
                ElseIf strSheetName = "計算シートLines" Then
                    Exec_Lines()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("図形の上下移動で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub

    ''' <summary>
    ''' Horizontal counterpart of the vertical move: it adds the item's value to C8, then redraws
    ''' the active sheet's pattern.
    ''' </summary>
    Private Sub DropDownMoveLR_SelectionChanged(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles DropDownMoveLR.SelectionChanged
        Dim xlWS As Excel.Worksheet
        Dim strSheetName As String
        Dim sItm As String
        Dim dTmp As Double
        Try
            xlWS = Globals.ThisWorkbook.Application.ActiveSheet
            strSheetName = xlWS.Name
            If strSheetName = "計算シート2D" Or strSheetName = "計算シートFx" Or strSheetName = "計算シートLines" Then
                sItm = DropDownMoveLR.SelectedItem.Label
                If sItm = "再選択を可能にする" Then
                    Exit Sub
                End If
                dTmp = xlWS.Cells(8, 3).Value()
                xlWS.Cells(8, 3).Value = dTmp + Val(sItm)
                If strSheetName = "計算シート2D" Then
                    Exec_2D()
                ElseIf strSheetName = "計算シートFx" Then
                    Exec_Fx()
                ElseIf strSheetName = "計算シートLines" Then
                    Exec_Lines()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("図形の左右移動で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub

    ''' <summary>
    ''' Exec_2D redraws the 2D sheet first, and then OutDxf is called. Because Exec_2D is a Sub with
    ''' no result, OutDxf runs whatever the outcome of the 2D pass.
    ''' </summary>
    Private Sub ButtonDxf_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonDxf.Click
        Exec_2D()               '2D実行

        OutDxf()                'ＤＸＦ出力

    End Sub

    ''' <summary>
    ''' Unlike the Calc routines, this button only clears shapes and NG marks on a calculation
    ''' sheet; it does not recalculate or redraw.
    ''' </summary>
    Private Sub ButtonStReset_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonStReset.Click
        Dim xlWS As Excel.Worksheet
        Dim strSheetName As String
        Try
            xlWS = Globals.ThisWorkbook.Application.ActiveSheet
            strSheetName = xlWS.Name
            If strSheetName = "計算シート2D" Or strSheetName = "計算シートFx" Or strSheetName = "計算シートLines" Then
                ResetSheet()
            Else
                MessageBox.Show(" 計算シート2D、計算シートFx　または　計算シートLines　シートを選択して下さい。 ")
            End If
        Catch ex As Exception
            MessageBox.Show("シートのリセットで予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub

    ''' <summary>
    ''' Clears every shape on the active sheet, then scans rows 1 to iRowEnd across columns A to P
    ''' for cells holding exactly "NG ". Each such cell and its right neighbour are emptied, and the
    ''' whole row's A to P font is set back to black. For example, "NG " in row 30, column 5 clears
    ''' E30 and F30 and blackens A30 to P30.
    ''' </summary>
    Private Sub ResetSheet()
        Dim xlWS As Excel.Worksheet
        Dim Shp As Excel.Shape
        Dim iRowEnd, i, j, k As Integer

        xlWS = Globals.ThisWorkbook.Application.ActiveSheet
        '図形をすべて消去
        For Each Shp In xlWS.Shapes
            Shp.Delete()
        Next Shp
        ' OutCellErr marks rows up to the last row the sheet's readers reach.
        If xlWS.Name = "計算シート2D" Then
            ' The 2D scan limit is whichever of the point and element end rows is larger; Fx and
            ' Lines use the fixed rows 53 and 67.
            iRowEnd = Math.Max(iRowPt_2D, iRowElm_2D)
        ElseIf xlWS.Name = "計算シートFx" Then
            iRowEnd = 53
        Else
            iRowEnd = 67
        End If
        'エラー表示("NG "とメッセージ)を消去し、行の文字色を黒に戻す
        For i = 1 To iRowEnd
            For j = 1 To 16
                If CStr(xlWS.Cells(i, j).Value) = "NG " Then
                    xlWS.Cells(i, j) = ""
                    xlWS.Cells(i, j + 1) = ""
                    For k = 1 To 16
                        xlWS.Cells(i, k).Font.Color = RGB(0, 0, 0)
                    Next k
                End If
            Next j
        Next i

    End Sub

    '計算シートの確認、初期設定とライセンス認証；続けて計算してよいときTrue
    Private Function CheckSheet(ByVal strSheet As String, ByVal IniSetX As Action) As Boolean
        ' The order matters: IniSet and the sheet-specific initialiser reset shared state before
        ' ChekLicense runs. The result is True only when iLicense is 0 after the licence check.
        Dim xlWS As Excel.Worksheet

        xlWS = Globals.ThisWorkbook.Application.ActiveSheet
        If xlWS.Name <> strSheet Then
            MessageBox.Show(" " & strSheet & "　シートを選択して下さい。 ")
            Return False
        End If
        IniSet()
        IniSetX()
        ChekLicense()
        Return iLicense = 0

    End Function

    ''' <summary>
    ''' Any exception from the check or the calculation is caught here and shown in a message, so no
    ''' error escapes the ribbon event.
    ''' </summary>
    Private Sub Exec_2D()
        Try
            If CheckSheet("計算シート2D", AddressOf IniSet_2D) Then Calc_2D()
        Catch ex As Exception
            MessageBox.Show("2Dの実行で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub

    ''' <summary>
    ''' Each step runs only if the previous one left iErr at 0. ResetSheet comes first so that
    ''' shapes and NG marks from the last run are gone before the new input is read.
    ''' </summary>
    Private Sub Calc_2D()

        ResetSheet()
        InMain_2D()
        If iErr <> 0 Then
            Exit Sub
        End If
        CreateCopyElem_2D()
        If iErr <> 0 Then
            Exit Sub
        End If
        Dwg_2D()

    End Sub

    ''' <summary>
    ''' Fx pipeline: same pattern as 2D, with no copy step between input and drawing.
    ''' </summary>
    Private Sub Exec_Fx()
        Try
            If CheckSheet("計算シートFx", AddressOf IniSet_Fx) Then Calc_Fx()
        Catch ex As Exception
            MessageBox.Show("Fxの実行で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub

    Private Sub Calc_Fx()

        ResetSheet()
        InMain_Fx()
        If iErr <> 0 Then
            Exit Sub
        End If
        DwgFx()

    End Sub

    ''' <summary>
    ''' Lines pipeline: same reset, input and draw sequence, guarded by CheckSheet on 計算シートLines.
    ''' </summary>
    Private Sub Exec_Lines()
        Try
            If CheckSheet("計算シートLines", AddressOf IniSet_Lines) Then Calc_Lines()
        Catch ex As Exception
            MessageBox.Show("Linesの実行で予期しないエラーが発生しました。[" & ex.Message & "]")
        End Try

    End Sub

    Private Sub Calc_Lines()

        ResetSheet()
        InMain_Lines()
        If iErr <> 0 Then
            Exit Sub
        End If
        Dwg_Lines()

    End Sub

    ''' <summary>
    ''' Sets iPss to 1 and clears all 2D state before input: colour slots 1 to 6, scale and output
    ''' slots 1 to 2, every point slot up to MaxPt_2D and every element slot up to MaxElm_2D.
    ''' Counters nPt_2D and nElm_2D restart at 0.
    ''' </summary>
    Private Sub IniSet_2D()
        Dim ComN1, ComN2 As Integer

        iPss = 1                'in Pattern Set calc sheet(2D=1, Fx=2, Lines=3)

        iErr = 0
        ' Resetting iLicense here means CheckSheet sees only the value ChekLicense leaves, not one
        ' from an earlier run.
        iLicense = 0
        iRowDebug = 0
        Xo(iPss) = 0
        Yo(iPss) = 0
        For ComN1 = 1 To 6
            iRed(ComN1, iPss) = 0
            iGreen(ComN1, iPss) = 0
            iBlue(ComN1, iPss) = 0
        Next ComN1
        For ComN1 = 1 To 2
            Scale(ComN1, iPss) = 0
            iSpNOut(ComN1, iPss) = 0
        Next ComN1

        'ポイントを初期化
        nPt_2D = 0
        For ComN1 = 1 To MaxPt_2D
            PtN_2D(ComN1) = ""
        Next ComN1
        ClaD1(PtX_2D, MaxPt_2D, 0.0#)
        ClaD1(PtY_2D, MaxPt_2D, 0.0#)
        'エレメントを初期化
        nElm_2D = 0
        For ComN1 = 1 To MaxElm_2D
            ElmN_2D(ComN1) = ""
            KofE_2D(ComN1) = ""
            iRowData_2D(ComN1) = 0
            Thk_2D(ComN1) = 0.0#
            Cor_2D(ComN1) = 0
            LnKd_2D(ComN1) = ""
            Cmt_2D(ComN1) = ""
            Rad_2D(ComN1) = 0.0#
            Rot_2D(ComN1) = 0.0#
            ElmNCopy_2D(ComN1) = ""
            NofCpy_2D(ComN1) = 0
            iRowData_2D(ComN1) = 0
            DxCopy_2D(ComN1) = 0.0#
            DyCopy_2D(ComN1) = 0.0#
            DtCopy_2D(ComN1) = 0.0#
            For ComN2 = 1 To 3
                iCon_2D(ComN2, ComN1) = 0
            Next ComN2
        Next ComN1

        ' Current drawing defaults: zero scale, offset, thickness and colour, with line kind "実".
        cScale(1) = 0
        cScale(2) = 0
        cUo = 0
        cVo = 0
        cThk = 0
        cLnKd = "実"
        For ComN2 = 1 To 3
            cCr(ComN2) = 0
        Next ComN2

    End Sub

    ''' <summary>
    ''' Reads input in three stages (control, points, then elements) and stops at the first stage
    ''' that leaves iErr nonzero.
    ''' </summary>
    Private Sub InMain_2D()

        Try
            'Controlデータの入力
            InCntl()
            If iErr <> 0 Then
                Exit Sub
            End If

            'Point Dataの入力
            InPoint_2D()
            If iErr <> 0 Then
                Exit Sub
            End If

            'element Dataの入力
            InElement_2D()

        Catch ex As Exception
            MessageBox.Show("入力処理(2D)で予期しないエラーが発生しました。[" & ex.Message & "]")
            ' An exception also counts as an error, so Calc_2D stops before CreateCopyElem_2D and
            ' Dwg_2D.
            iErr = iErr + 1
        End Try

    End Sub

End Class
