' Exports the 2D drawing held in the shared element arrays as a DXF text file, and provides
' helpers for formatting numbers and checking DXF output. OutDxf writes the sections in a fixed
' order: header, line-type, text-style and layer tables, an empty BLOCKS section, then one entity
' per drawable element. Element data comes from parallel arrays indexed by element number: KofE_2D
' gives the kind, iCon_2D maps to point indexes in PtX_2D/PtY_2D, and Cor_2D, LnKd_2D, Rad_2D,
' Rot_2D and Cmt_2D supply the rest. Numbers go through ConvertStringD, and layer colours come
' from CoNoSet matching RGB values against the Rdxf/Gdxf/Bdxf palette. CompareDxf and DXFtoCode
' are standalone tools that work on fixed file paths.
Imports System.IO

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase


    ''' <summary>
    ''' Runs only when the active sheet has the expected name, at least one element exists (nElm_2D)
    ''' and iErr is zero, because those arrays come from that sheet's calculation. Every value is
    ''' written as a group-code line followed by a value line, and each WriteLine call emits both
    ''' lines joined by vbCrLf.
    ''' </summary>
    Private Sub OutDxf()
        '
        'Cor_2D や KofE_2D の値を使って、Dxfファイルを作成する
        '
        Dim SnX, SnY As Single
        Dim a, n As Integer
        Dim X(3), Y(3), GX, GY, GL, GM, Mm, Ca, Cm, CL As Double

        Dim WS As Microsoft.Office.Interop.Excel.Worksheet
        Dim shtn As String
        Dim FName, DriveName As String
        ' Holds the padded colour number for each layer; CoNoSet overwrites it, and if CoNoSet
        ' exits early the previous layer's value is kept.
        Dim Scnt As String = "     0"
        Dim sX As String = ""
        Dim sY As String = ""
        Dim sRad As String = ""
        Dim sRot As String = ""
        Dim sH As String
        Dim DxfFile As System.IO.StreamWriter = Nothing

        ' On any exception the Catch block closes the writer and reports the message; a partly
        ' written file stays on disk.
        Try

            '実行可能性を判定
            WS = Globals.ThisWorkbook.Application.ActiveSheet
            shtn = WS.Name
            If shtn <> "計算シート2D" Then
                MessageBox.Show(" 計算シート2D" & "　シートを選択して下さい。 ")
                Exit Sub
            End If
            If nElm_2D = 0 Then
                MessageBox.Show(" 作図要素が無いので処理を中止します。")
                Exit Sub
            End If
            If iErr <> 0 Then
                MessageBox.Show(" 計算シート2Dの計算が正常終了していないので処理を中止します。 ")
                Exit Sub
            End If

            'Dxfファイルオープン
            Do
                ' Answering No at the overwrite prompt loops back here for another name, while an
                ' empty entry (or Cancel) ends the procedure without writing anything.
                FName = InputBox("C:\DxfData\File1のようにパスとファイル名を指定してください。", "Dxfファイル名の指定")
                If FName = "" Then Exit Sub
                ' Typing a name that already ends in .dxf aborts the whole export rather than
                ' prompting again, because ".dxf" is always appended below.
                If UCase(Right(FName, 4)) = ".DXF" Then
                    MessageBox.Show("拡張子　.Dxf　は不要です。")
                    Exit Sub
                Else
                    DriveName = FName & ".dxf"
                    If File.Exists(DriveName) Then
                        Select Case MessageBox.Show("同名のファイルが存在します。置き換えますか？", "生成ファイルの確認", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                            Case DialogResult.Yes
                                Exit Do
                            Case DialogResult.No
                                Continue Do
                            Case DialogResult.Cancel
                                Exit Sub
                        End Select
                    Else
                        Exit Do
                    End If
                End If
            Loop
            ' FileMode.Create overwrites an existing file, which is why overwriting is confirmed
            ' above. The text is Shift-JIS, the code page that $DWGCODEPAGE declares.
            DxfFile = New System.IO.StreamWriter(New System.IO.FileStream(DriveName, System.IO.FileMode.Create), System.Text.Encoding.GetEncoding(932))
            MessageBox.Show("Dxfファイル" & DriveName & "を作成します。AutoCadのVer.は、Release12J　です。")

            '共通レイヤーなどの出力
            DxfFile.WriteLine("999" & vbCrLf & "This Dxf file was generated using application selveTro.")
            DxfFile.WriteLine("  0" & vbCrLf & "SECTION")                   'DxfFile書きこみ、ヘッダ部分
            DxfFile.WriteLine("  2" & vbCrLf & "HEADER")
            DxfFile.WriteLine("  9" & vbCrLf & "$ACADVER")
            DxfFile.WriteLine("  1" & vbCrLf & "AC1009")
            DxfFile.WriteLine("  9" & vbCrLf & "$DWGCODEPAGE")
            DxfFile.WriteLine("  3" & vbCrLf & "dos932")
            DxfFile.WriteLine("  9" & vbCrLf & "$TEXTSTYLE")
            DxfFile.WriteLine("  7" & vbCrLf & "STANDARD")
            DxfFile.WriteLine("  9" & vbCrLf & "$INSBASE")
            DxfFile.WriteLine(" 10" & vbCrLf & "0")
            DxfFile.WriteLine(" 20" & vbCrLf & "0")
            DxfFile.WriteLine(" 30" & vbCrLf & "0")
            DxfFile.WriteLine("  9" & vbCrLf & "$EXTMIN")
            ' Str is used so the decimal separator is always a period whatever the regional
            ' settings, which DXF readers require; Trim drops the leading space that Str adds to
            ' positive numbers.
            DxfFile.WriteLine(" 10" & vbCrLf & Trim(Str(xMin)))
            DxfFile.WriteLine(" 20" & vbCrLf & Trim(Str(yMin)))
            DxfFile.WriteLine("  9" & vbCrLf & "$EXTMAX")
            DxfFile.WriteLine(" 10" & vbCrLf & Trim(Str(xMax)))
            DxfFile.WriteLine(" 20" & vbCrLf & Trim(Str(yMax)))
            DxfFile.WriteLine("  9" & vbCrLf & "$LIMMIN")
            DxfFile.WriteLine(" 10" & vbCrLf & Trim(Str(xMin)))
            DxfFile.WriteLine(" 20" & vbCrLf & Trim(Str(yMin)))
            DxfFile.WriteLine("  9" & vbCrLf & "$LIMMAX")
            DxfFile.WriteLine(" 10" & vbCrLf & Trim(Str(xMax)))
            DxfFile.WriteLine(" 20" & vbCrLf & Trim(Str(yMax)))
            DxfFile.WriteLine("  9" & vbCrLf & "$LTSCALE")
            ' Linetype scale for the whole drawing; the dash lengths (group 49) defined in the
            ' tables below are multiplied by this value when displayed.
            DxfFile.WriteLine(" 40" & vbCrLf & "0.5")
            DxfFile.WriteLine("  0" & vbCrLf & "ENDSEC")
            '
            '
            DxfFile.WriteLine("  0" & vbCrLf & "SECTION")          'ラインタイプなどの設定
            DxfFile.WriteLine("  2" & vbCrLf & "TABLES")
            DxfFile.WriteLine("  0" & vbCrLf & "TABLE")
            DxfFile.WriteLine("  2" & vbCrLf & "LTYPE")
            DxfFile.WriteLine(" 70" & vbCrLf & "     9")
            DxfFile.WriteLine("  0" & vbCrLf & "LTYPE")
            DxfFile.WriteLine("  2" & vbCrLf & "CONTINUOUS")
            DxfFile.WriteLine(" 70" & vbCrLf & "    64")
            DxfFile.WriteLine("  3" & vbCrLf & "実線")
            DxfFile.WriteLine(" 72" & vbCrLf & "    65")
            DxfFile.WriteLine(" 73" & vbCrLf & "     0")
            DxfFile.WriteLine(" 40" & vbCrLf & "0.0")

            ' Each pattern's total length (group 40) equals the sum of the absolute dash and gap
            ' lengths (group 49), with negative values as gaps; for DASHED2 that is 2.5 + 2.5 =
            ' 5.0, and for CENTER1 it is 6.25 + 1.25 + 1.25 + 1.25 = 10.0.
            DxfFile.WriteLine("  0" & vbCrLf & "LTYPE")
            DxfFile.WriteLine("  2" & vbCrLf & "DASHED2")
            DxfFile.WriteLine(" 70" & vbCrLf & "    64")
            DxfFile.WriteLine("  3" & vbCrLf & "----    ----    ----    ----    ")
            DxfFile.WriteLine(" 72" & vbCrLf & "    65")
            DxfFile.WriteLine(" 73" & vbCrLf & "     2")
            DxfFile.WriteLine(" 40" & vbCrLf & "5.0")
            DxfFile.WriteLine(" 49" & vbCrLf & "2.5")
            DxfFile.WriteLine(" 49" & vbCrLf & "-2.5")

            DxfFile.WriteLine("  0" & vbCrLf & "LTYPE")
            DxfFile.WriteLine("  2" & vbCrLf & "DASHED3")
            DxfFile.WriteLine(" 70" & vbCrLf & "    64")
            DxfFile.WriteLine("  3" & vbCrLf & "------  ------  ------  ------  ")
            DxfFile.WriteLine(" 72" & vbCrLf & "    65")
            DxfFile.WriteLine(" 73" & vbCrLf & "     2")
            DxfFile.WriteLine(" 40" & vbCrLf & "5.0")
            DxfFile.WriteLine(" 49" & vbCrLf & "3.75")
            DxfFile.WriteLine(" 49" & vbCrLf & "-1.25")

            DxfFile.WriteLine("  0" & vbCrLf & "LTYPE")
            DxfFile.WriteLine("  2" & vbCrLf & "CENTER1")
            DxfFile.WriteLine(" 70" & vbCrLf & "    64")
            DxfFile.WriteLine("  3" & vbCrLf & "----- - ----- - ----- - ----- - ")
            DxfFile.WriteLine(" 72" & vbCrLf & "    65")
            DxfFile.WriteLine(" 73" & vbCrLf & "     4")
            DxfFile.WriteLine(" 40" & vbCrLf & "10.0")
            DxfFile.WriteLine(" 49" & vbCrLf & "6.25")
            DxfFile.WriteLine(" 49" & vbCrLf & "-1.25")
            DxfFile.WriteLine(" 49" & vbCrLf & "1.25")
            DxfFile.WriteLine(" 49" & vbCrLf & "-1.25")

            DxfFile.WriteLine("  0" & vbCrLf & "LTYPE")
            DxfFile.WriteLine("  2" & vbCrLf & "CENTER2")
            DxfFile.WriteLine(" 70" & vbCrLf & "    64")
            DxfFile.WriteLine("  3" & vbCrLf & "----------  --  ----------  --  ")
            DxfFile.WriteLine(" 72" & vbCrLf & "    65")
            DxfFile.WriteLine(" 73" & vbCrLf & "     4")
            DxfFile.WriteLine(" 40" & vbCrLf & "20.0")
            DxfFile.WriteLine(" 49" & vbCrLf & "12.5")
            DxfFile.WriteLine(" 49" & vbCrLf & "-2.5")
            DxfFile.WriteLine(" 49" & vbCrLf & "2.5")
            DxfFile.WriteLine(" 49" & vbCrLf & "-2.5")

            DxfFile.WriteLine("  0" & vbCrLf & "ENDTAB")
            '
            '
            DxfFile.WriteLine("  0" & vbCrLf & "TABLE")          'テキストスタイルの設定
            DxfFile.WriteLine("  2" & vbCrLf & "STYLE")
            DxfFile.WriteLine(" 70" & vbCrLf & "     1")
            DxfFile.WriteLine("  0" & vbCrLf & "STYLE")
            DxfFile.WriteLine("  2" & vbCrLf & "STANDARD")
            DxfFile.WriteLine(" 70" & vbCrLf & "     0")
            DxfFile.WriteLine(" 40" & vbCrLf & "0.0")
            DxfFile.WriteLine(" 41" & vbCrLf & "1.0")
            DxfFile.WriteLine(" 50" & vbCrLf & "0.0")
            DxfFile.WriteLine(" 71" & vbCrLf & "     0")
            DxfFile.WriteLine(" 42" & vbCrLf & "0.2")
            DxfFile.WriteLine("  3" & vbCrLf & "txt.shx")
            ' The text style pairs a primary font file with a big-font file, which lets the
            ' Shift-JIS text in TEXT entities display.
            DxfFile.WriteLine("  4" & vbCrLf & "bigfont.shx")
            DxfFile.WriteLine("  0" & vbCrLf & "ENDTAB")
            '
            '

            RGBdxfSet()
            ' Layer "0" is written first, then layers LY1 to LY6, whose colour indexes come from
            ' the first column of iRed/iGreen/iBlue; entities below refer to these names through
            ' Cor_2D.
            DxfFile.WriteLine("  0" & vbCrLf & "TABLE")     'レイヤー情報            1全レイヤー数 2起動中のレイヤー名, 70,62必須入力,6ラインタイプ
            DxfFile.WriteLine("  2" & vbCrLf & "LAYER")
            DxfFile.WriteLine(" 70" & vbCrLf & "    3")
            DxfFile.WriteLine("  0" & vbCrLf & "LAYER")
            DxfFile.WriteLine("  2" & vbCrLf & "0")
            DxfFile.WriteLine(" 70" & vbCrLf & "   64")
            DxfFile.WriteLine(" 62" & vbCrLf & "    7")
            DxfFile.WriteLine("  6" & vbCrLf & "CONTINUOUS")
            For a = 1 To 6
                ' Scnt is passed ByRef into an Object parameter, so CoNoSet writes the padded
                ' colour number straight back into it before group 62 is written.
                CoNoSet(iRed(a, 1), iGreen(a, 1), iBlue(a, 1), Scnt)
                DxfFile.WriteLine("  0" & vbCrLf & "LAYER")
                DxfFile.WriteLine("  2" & vbCrLf & "LY" & Trim(Str(a)))
                DxfFile.WriteLine(" 70" & vbCrLf & "   64")
                DxfFile.WriteLine(" 62" & vbCrLf & Scnt)
                DxfFile.WriteLine("  6" & vbCrLf & "CONTINUOUS")
            Next
            DxfFile.WriteLine("  0" & vbCrLf & "ENDTAB")
            DxfFile.WriteLine("  0" & vbCrLf & "ENDSEC")
            '
            '
            DxfFile.WriteLine("  0" & vbCrLf & "SECTION")        '線がなければブランクのセクションとなる
            DxfFile.WriteLine("  2" & vbCrLf & "BLOCKS")
            DxfFile.WriteLine("  0" & vbCrLf & "ENDSEC")
            '
            '実要素作図セクション
            DxfFile.WriteLine("  0" & vbCrLf & "SECTION")
            DxfFile.WriteLine("  2" & vbCrLf & "ENTITIES")
            ' Only the kinds handled below produce output; copy entries are skipped, and an
            ' element of any other kind writes nothing.
            For n = 1 To nElm_2D
                If KofE_2D(n) = "複写" Or KofE_2D(n) = "回転複写" Then Continue For
                If KofE_2D(n) = "直線" Then                                                   'KofE_2D(n) = "直線" の場合
                    DxfFile.WriteLine("  0" & vbCrLf & "LINE")
                    ' A colour code of 0 selects layer "0"; any other value n selects layer "LYn",
                    ' for example 3 gives "LY3".
                    If Cor_2D(n) = 0 Then
                        DxfFile.WriteLine("  8" & vbCrLf & "0")                               '　作図レイヤーの設定
                    Else
                        DxfFile.WriteLine("  8" & vbCrLf & "LY" & Trim(Str(Cor_2D(n))))
                    End If
                    ' Only the first character of the line kind is checked; any other first
                    ' character writes no group 6, so the entity keeps its layer's line type.
                    If Left(LnKd_2D(n), 1) = "実" Then
                        DxfFile.WriteLine("  6" & vbCrLf & "Continuous")                   '　作図線要素の設定
                    ElseIf Left(LnKd_2D(n), 1) = "破" Then
                        DxfFile.WriteLine("  6" & vbCrLf & "DASHED2")
                    ElseIf Left(LnKd_2D(n), 1) = "鎖" Then
                        DxfFile.WriteLine("  6" & vbCrLf & "CENTER1")
                    End If
                    DxfFile.WriteLine(" 62" & vbCrLf & "  256")                   '　制御色情報はＰＭのレイヤー情報を使用する場合に設定
                    '
                    '　座標データを書きこむ
                    X(1) = PtX_2D(iCon_2D(1, n))                                         '　x,y,zを書きこむが、２D図形なのでzは省略
                    Y(1) = PtY_2D(iCon_2D(1, n))
                    ' sX and sY are reused buffers; each pair is written before the next
                    ' ConvertStringD call overwrites it.
                    ConvertStringD(X(1), Y(1), sX, sY)
                    DxfFile.WriteLine(" 10" & vbCrLf & sX)
                    DxfFile.WriteLine(" 20" & vbCrLf & sY)
                    X(2) = PtX_2D(iCon_2D(2, n))
                    Y(2) = PtY_2D(iCon_2D(2, n))
                    ConvertStringD(X(2), Y(2), sX, sY)
                    DxfFile.WriteLine(" 11" & vbCrLf & sX)
                    DxfFile.WriteLine(" 21" & vbCrLf & sY)
                    '
                ElseIf KofE_2D(n) = "曲線" Then
                    ' A three-point curve is drawn as a chain of straight LINE entities along the
                    ' parabola that passes through point 1, the middle point and point 3.
                    X(1) = PtX_2D(iCon_2D(1, n))                 'まず、曲線を直線群に分解するが、そのため一番目の点を取り込む
                    X(2) = PtX_2D(iCon_2D(2, n))                 '中間点x座標
                    X(3) = PtX_2D(iCon_2D(3, n))
                    Y(1) = PtY_2D(iCon_2D(1, n))
                    Y(2) = PtY_2D(iCon_2D(2, n))
                    Y(3) = PtY_2D(iCon_2D(3, n))
                    GX = X(1)
                    GY = Y(1)
                    ' The parameter runs from -1 at point 1, through 0 at the middle point, to 1
                    ' at point 3. Starting at -0.9 with GX/GY already at point 1 means each pass
                    ' draws one segment from the previous end to the new point, giving about
                    ' twenty segments.
                    For Mm = -0.9 To 1 Step 0.1
                        DxfFile.WriteLine("  0" & vbCrLf & "LINE")
                        If Cor_2D(n) = 0 Then
                            DxfFile.WriteLine("  8" & vbCrLf & "0")
                        Else
                            DxfFile.WriteLine("  8" & vbCrLf & "LY" & Trim(Str(Cor_2D(n))))
                        End If
                        If Left(LnKd_2D(n), 1) = "実" Then
                            DxfFile.WriteLine("  6" & vbCrLf & "Continuous")
                        ElseIf Left(LnKd_2D(n), 1) = "破" Then
                            DxfFile.WriteLine("  6" & vbCrLf & "DASHED2")
                        ElseIf Left(LnKd_2D(n), 1) = "鎖" Then
                            DxfFile.WriteLine("  6" & vbCrLf & "CENTER1")
                        End If
                        '
                        Ca = -0.5 * Mm * (1 - Mm)
                        Cm = (1 - Mm) * (1 + Mm)
                        CL = 0.5 * Mm * (1 + Mm)
                        GL = Ca * X(1) + Cm * X(2) + CL * X(3)
                        GM = Ca * Y(1) + Cm * Y(2) + CL * Y(3)
                        ConvertStringD(GX, GY, sX, sY)
                        DxfFile.WriteLine(" 10" & vbCrLf & sX)
                        DxfFile.WriteLine(" 20" & vbCrLf & sY)
                        ConvertStringD(GL, GM, sX, sY)
                        DxfFile.WriteLine(" 11" & vbCrLf & sX)
                        DxfFile.WriteLine(" 21" & vbCrLf & sY)
                        ' The new end becomes the next segment's start, so the segments join
                        ' without gaps.
                        GX = GL
                        GY = GM
                    Next

                ElseIf KofE_2D(n) = "円" Then
                    DxfFile.WriteLine("  0" & vbCrLf & "CIRCLE")                             'KofE_2D(n) = "円" の場合
                    If Cor_2D(n) = 0 Then
                        DxfFile.WriteLine("  8" & vbCrLf & "0")                               '　作図レイヤーの設定
                    Else
                        DxfFile.WriteLine("  8" & vbCrLf & "LY" & Trim(Str(Cor_2D(n))))
                    End If
                    If Left(LnKd_2D(n), 1) = "実" Then                                                  '　作図線要素の設定
                        DxfFile.WriteLine("  6" & vbCrLf & "Continuous")
                    ElseIf Left(LnKd_2D(n), 1) = "破" Then
                        DxfFile.WriteLine("  6" & vbCrLf & "DASHED2")
                    ElseIf Left(LnKd_2D(n), 1) = "鎖" Then
                        DxfFile.WriteLine("  6" & vbCrLf & "CENTER1")
                    End If
                    DxfFile.WriteLine(" 62" & vbCrLf & "  256")                   '　制御色情報はＰＭのレイヤー情報を使用する場合に設定
                    '
                    X(1) = PtX_2D(iCon_2D(1, n))                                  'センターの座標　
                    Y(1) = PtY_2D(iCon_2D(1, n))
                    ConvertStringD(X(1), Y(1), sX, sY)
                    ' Only sRad is used; the radius is passed twice because ConvertStringD always
                    ' formats two values, and sRot is discarded.
                    ConvertStringD(Rad_2D(n), Rad_2D(n), sRad, sRot)
                    DxfFile.WriteLine(" 10" & vbCrLf & sX)
                    DxfFile.WriteLine(" 20" & vbCrLf & sY)
                    DxfFile.WriteLine(" 40" & vbCrLf & sRad)
                    '
                ElseIf KofE_2D(n) = "テキスト" Then                                'テキスト情報の書き込み
                    DxfFile.WriteLine("  0" & vbCrLf & "TEXT")
                    If Cor_2D(n) = 0 Then
                        DxfFile.WriteLine("  8" & vbCrLf & "0")
                    Else
                        DxfFile.WriteLine("  8" & vbCrLf & "LY" & Trim(Str(Cor_2D(n))))
                    End If
                    DxfFile.WriteLine(" 62" & vbCrLf & "  256")                   '　制御色情報はＰＭのレイヤー情報を使用

                    ' Centres the text on its point. Each character is taken to be as wide as the
                    ' text height, so the start moves left by half of height times length and down
                    ' by half of the height. For example, height 2.5 with 4 characters shifts the
                    ' start 5 left and 1.25 down.
                    SnX = Scale(2, 1)                                                        '' Scale(2,1)=テキストの長さで、中央寄せのためテキスト座標の算定が必要
                    SnY = Len(Trim(Cmt_2D(n)))
                    X(1) = PtX_2D(iCon_2D(1, n)) - SnX * SnY / 2
                    Y(1) = PtY_2D(iCon_2D(1, n)) - SnX / 2
                    ConvertStringD(X(1), Y(1), sX, sY)
                    DxfFile.WriteLine(" 10" & vbCrLf & sX)
                    DxfFile.WriteLine(" 20" & vbCrLf & sY)
                    sH = ""                                                    'テキストの高さ
                    ' Y(1) here is only filler for the second argument; sY has already been
                    ' written above, so overwriting it here does no harm.
                    ConvertStringD(SnX, Y(1), sH, sY)
                    DxfFile.WriteLine(" 40" & vbCrLf & sH)
                    DxfFile.WriteLine(" 41" & vbCrLf & "1")
                    ' The rotation is written with its sign reversed as the DXF text angle (group
                    ' 50).
                    ConvertStringD(-Rot_2D(n), Y(1), sH, sY)                  '　文字回転角度
                    DxfFile.WriteLine(" 50" & vbCrLf & sH)
                    DxfFile.WriteLine("  1" & vbCrLf & Trim(Cmt_2D(n)))
                    '
                End If
            Next
            ' ENDSEC closes ENTITIES, and EOF must be the last pair for DXF readers to accept the
            ' file.
            DxfFile.WriteLine("  0" & vbCrLf & "ENDSEC")
            DxfFile.WriteLine("  0" & vbCrLf & "EOF")

            DxfFile.Close()
            MessageBox.Show("Dxfファイル：" & DriveName & "　への出力が正常に終了しました。")
            Exit Sub
        Catch EX As System.Exception
            If DxfFile IsNot Nothing Then DxfFile.Close()
            MessageBox.Show("Dxfファイル作成で予期しないエラーが発生しました。[" & EX.Message & "]")
        End Try

    End Sub

    ''' <summary>
    ''' Compares two DXF files line by line and writes a report. Each report line holds the line
    ''' number, a " XXX " marker when the two lines differ, and both texts.
    ''' </summary>
    Private Sub CompareDxf()
        '
        'コンパレーションプログラム
        '
        Dim Drive1 = "F:\TES12JJW.dxf"
        Dim Drive2 = "F:\Drawing12J.dxf"
        Dim Drive3 = "F:\Compare.txt"

        If File.Exists(Drive1) = False Then
            MessageBox.Show("入力ファイル　" & Drive1 & "　がありません。")
            Exit Sub
        End If
        If File.Exists(Drive2) = False Then
            MessageBox.Show("入力ファイル　" & Drive2 & "　がありません。")
            Exit Sub
        End If
        Dim Read1 = New StreamReader(Drive1, System.Text.Encoding.Default)
        Dim Read2 = New StreamReader(Drive2, System.Text.Encoding.Default)
        Dim Writer As New System.IO.StreamWriter(New System.IO.FileStream(Drive3, System.IO.FileMode.Create))

        Dim msg, msg1, msg2 As String
        Dim m As Integer = 0
        ' The loop stops when the first file ends, so extra lines in the second file are not
        ' reported. A line missing from the second file reads as Nothing, and VB compares that as
        ' an empty string.
        Do Until Read1.Peek = -1
            m = m + 1
            msg1 = Read1.ReadLine
            msg2 = Read2.ReadLine
            msg = "     "
            If msg1 <> msg2 Then
                msg = " XXX "
            End If
            Writer.WriteLine(Str(m) & msg & msg1 & " , " & msg2)
        Loop
        MessageBox.Show("ファイル　" & Drive3 & "　を生成しました。")
        Read1.Close()            'ストリームの終了
        Read2.Close()            'ストリームの終了
        Writer.Close()

    End Sub
    ''' <summary>
    ''' Turns a DXF file into source-like text. Each pair of lines (group code and value) becomes
    ''' one DxfFile.WriteLine statement in the same shape OutDxf uses, with each part wrapped in #
    ''' marks.
    ''' </summary>
    Private Sub DXFtoCode()
        '
        'Dxfファイルの１行と２行を１行目として書き込む
        '
        Dim Drive1 = "F:\TES12JJW.dxf"
        Dim Drive2 = "F:\TES12JJW.txt"

        If File.Exists(Drive1) = False Then
            MessageBox.Show("入力ファイル　" & Drive1 & "　がありません。")
            Exit Sub
        End If
        Dim Read1 = New StreamReader(Drive1, System.Text.Encoding.Default)
        Dim Writer As New System.IO.StreamWriter(New System.IO.FileStream(Drive2, System.IO.FileMode.Create))

        Dim msg1, msg2 As String
        Do Until Read1.Peek = -1
            msg1 = Read1.ReadLine
            ' If the file has an odd number of lines, the last ReadLine returns Nothing and the
            ' value is written as "##".
            msg2 = Read1.ReadLine
            msg1 = "#" & msg1 & "#"
            msg2 = "#" & msg2 & "#"
            Writer.WriteLine(("DxfFile.WriteLine(") & msg1 & (" & vbCrLf & ") & msg2 & (")"))
        Loop
        MessageBox.Show("ファイル　" & Drive2 & "　を生成しました。")
        Read1.Close()            'ストリームの終了
        Writer.Close()

    End Sub
    ''' <summary>
    ''' Right-aligns an integer as text in a six-character field, for example 42 becomes "    42".
    ''' Val turns non-numeric input into 0, and a value longer than six characters is left as it is
    ''' because the loop does not run.
    ''' </summary>
    Private Sub ConvertStringI(ByVal NofI As Object, ByVal n As Object, ByRef sNofI As Object)
        '
        '文字数調整　iNtコードは６文字にしておく
        '
        'n は文字列の最大文字数
        '
        sNofI = Trim(Val(NofI))
        Dim m As Integer
        m = Len(sNofI)
        For i = 1 To 6 - m
            sNofI = " " & sNofI
        Next

    End Sub
    ''' <summary>
    ''' Formats two numbers as plain decimal text for DXF. Each value goes through Decimal and Str,
    ''' so the output uses a period and no exponent notation, and Trim removes the sign space Str
    ''' adds to positive numbers.
    ''' </summary>
    Private Sub ConvertStringD(ByVal X As Object, ByVal Y As Object, ByRef sX As Object, ByRef sY As Object)
        '
        '浮動小数点数を文字型に変換する  Format関数等は使用しない
        '
        sX = Trim(Str(CDec(X)))
        sY = Trim(Str(CDec(Y)))

        Dim px As Integer
        Dim py As Integer
        px = InStr(sX, ".", CompareMethod.Text)   '返値=0：小数点なし
        py = InStr(sY, ".", CompareMethod.Text)
        ' Only text that contains a decimal point is cut, keeping 17 characters when positive and
        ' 18 otherwise, so the minus sign does not eat a digit. For example, "12.3456789012345678"
        ' becomes "12.34567890123456". Whole numbers are never cut.
        If px <> 0 Then
            If X > 0 Then
                sX = Left(sX, 17)
            Else
                sX = Left(sX, 18)
            End If
        End If
        If py <> 0 Then
            If Y > 0 Then
                sY = Left(sY, 17)
            Else
                sY = Left(sY, 18)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Finds the palette index from 1 to 255 whose Rdxf/Gdxf/Bdxf colour is nearest in
    ''' straight-line RGB distance to the given colour. It returns that index as text padded to five
    ''' characters, for example 7 gives "    7".
    ''' </summary>
    Private Sub CoNoSet(ByVal iR As Object, ByVal iG As Object, ByVal iB As Object, ByRef sNoC As Object)
        '    
        'パレットのRGB値から最も近似している色番号CoNoを検索する
        '
        Dim dR As Double
        Dim dG As Double
        Dim dB As Double
        Dim Dlvr(255) As Double
        For i = 1 To 255
            dR = Rdxf(i) - iR
            dG = Gdxf(i) - iG
            dB = Bdxf(i) - iB
            Dlvr(i) = Math.Sqrt(dR ^ 2 + dG ^ 2 + dB ^ 2)
        Next

        Dim SgNo As Integer
        Dim SgDlv As Double
        SgNo = 0
        ' The starting best distance is the largest RGB distance (about 441.7 for channels from 0
        ' to 255) plus 100, so any palette entry whose channel values stay within that range beats
        ' it on the first comparison.
        SgDlv = Math.Sqrt((255 ^ 2) * 3) + 100
        For i = 1 To 255
            ' Because the test is >=, a tie goes to the higher palette index.
            If SgDlv >= Dlvr(i) Then
                SgDlv = Dlvr(i)
                SgNo = i
            End If
        Next

        ' SgNo stays 0 only if no distance was within the starting bound; iErr is raised and sNoC
        ' is left unchanged.
        If SgNo = 0 Then
            MessageBox.Show("Sub CoNoSetでエラー発生。色番号が定まりません。")
            iErr = iErr + 1
            Exit Sub
        End If
        sNoC = Trim(Str(SgNo))                         ' sNoC =色番号("  123")
        Dim s As Integer
        s = Len(sNoC)
        If s = 1 Then
            sNoC = "    " & sNoC
        ElseIf s = 2 Then
            sNoC = "   " & sNoC
        ElseIf s = 3 Then
            sNoC = "  " & sNoC
        ElseIf s = 4 Then
            sNoC = " " & sNoC
        End If
    End Sub

End Class
