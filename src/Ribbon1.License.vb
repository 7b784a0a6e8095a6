Imports System.Windows.Forms

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Decodes an encoded string two characters at a time: it first normalizes the input to
    ''' half-width uppercase, then looks up each pair among Mark(No, 1..47). It emits the character
    ''' at the matching position of the 47-symbol alphabet below; for example, a pair found at K =
    ''' 11 yields "A". Because both parameters are ByRef, the caller's input variable is overwritten
    ''' with the normalized text.
    ''' </summary>
    Private Sub FRivi(ByRef MIn As String, ByRef MOut As String,
        ByVal No As Integer)

        Dim S1 As String
        Dim N1 As Integer

        Call StringConvertNU(MIn, MOut)

        MIn = MOut
        MOut = ""
        ' Each step of 2 consumes one encoded symbol, so an 8-character input decodes to 4
        ' characters.
        For I = 1 To Len(MIn) Step 2

            S1 = Mid(MIn, I, 2)

            ' N1 stays 0 when no entry of Mark for this No equals the pair.
            N1 = 0
            For K = 1 To 47
                If S1 = Mark(No, K) Then
                    N1 = K
                    Exit For
                End If
            Next K

            ' An unknown pair still produces one output character ("?") so later positions keep
            ' their alignment, and the shared iErr counter records the miss.
            If N1 = 0 Then
                iErr += 1
                MOut = MOut & "?"
            Else
                MOut = MOut & Mid("0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ&@.-_*!#\/?", N1, 1)
            End If
        Next I

    End Sub

    ''' <summary>
    ''' Both arguments are ByRef, so the caller's StrIn also ends up half-width; comparisons that go
    ''' through here ignore full-width/half-width and letter case differences.
    ''' </summary>
    Private Sub StringConvertNU(ByRef StrIn As String, ByRef StrOut As String)

        StrIn = StrConv(StrIn, VbStrConv.Narrow) '半角変換をするパラメータ
        StrOut = StrConv(StrIn, VbStrConv.Uppercase) '大文字変換をするパラメータ

    End Sub



    ''' <summary>
    ''' Builds NoRnd characters drawn from NumaAlphb. When iL is nonzero, odd positions use only
    ''' index 1 or 2 and even positions use 1..47; when iL is 0, every position uses 1..47. A NoRnd
    ''' of zero or less returns an empty string.
    ''' </summary>
    Private Sub CreateRam(ByVal NoRnd As Integer, ByRef StrRnd As String,
            ByVal iL As Integer)

        Dim N1 As Integer

        StrRnd = ""
        For J = 1 To NoRnd
            Randomize()
            If Not iL = 0 And J Mod 2 = 1 Then
                ' Int(2 * Rnd() + 1) is 1 or 2, because Rnd() is in [0, 1).
                N1 = Int((2 * Rnd() + 1))
            Else
                N1 = Int((47 * Rnd() + 1))
            End If
            StrRnd = StrRnd & NumaAlphb(N1)
        Next J

    End Sub

    ''' <summary>
    ''' Debug output goes to Sheet4 only when iBug is nonzero. The shared iRowDebug cursor advances
    ''' by 2, which leaves a blank row before each heading.
    ''' </summary>
    Private Sub DumpOutC(ByVal Msg As String)

        If iBug = 0 Then
            Exit Sub
        End If

        Globals.Sheet4.Select()
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet = Globals.ThisWorkbook.Application.ActiveSheet
        iRowDebug += 2
        ws.Cells(iRowDebug, 1).Value = "［　" & Msg & "　］"

    End Sub
    ''' <summary>
    ''' Writes the heading, then a row of 1-based column indices and a row of values A(1..nC),
    ''' starting at column 3. Element 0 of the array is never written.
    ''' </summary>
    Private Sub DumpOut1I(ByVal Msg As String, ByRef A() As Integer, ByVal nC As Integer)

        If iBug = 0 Then
            Exit Sub
        End If

        Globals.Sheet4.Select()
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet = Globals.ThisWorkbook.Application.ActiveSheet
        iRowDebug += 2
        ws.Cells(iRowDebug, 1).Value = "［　" & Msg & "　］"

        iRowDebug += 1
        For I = 1 To nC
            ws.Cells(iRowDebug, I + 2).Value = I
        Next I

        iRowDebug += 1
        For I = 1 To nC
            ws.Cells(iRowDebug, I + 2).Value = A(I)
        Next I

    End Sub

    ''' <summary>
    ''' Same layout as DumpOut1I, for Double arrays.
    ''' </summary>
    Private Sub DumpOut1D(ByVal Msg As String, ByRef A() As Double, ByVal nC As Integer)

        If iBug = 0 Then
            Exit Sub
        End If

        Globals.Sheet4.Select()
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet = Globals.ThisWorkbook.Application.ActiveSheet
        iRowDebug += 2
        ws.Cells(iRowDebug, 1).Value = "［　" & Msg & "　］"

        iRowDebug += 1
        For I = 1 To nC
            ws.Cells(iRowDebug, I + 2).Value = I
        Next I

        iRowDebug += 1
        For I = 1 To nC
            ws.Cells(iRowDebug, I + 2).Value = A(I)
        Next I

    End Sub
    ''' <summary>
    ''' After the column-index row, each matrix row J gets its own sheet row, with J in column 2 and
    ''' A(J, 1..nC) from column 3.
    ''' </summary>
    Private Sub DumpOut2I(ByVal Msg As String, ByRef A(,) As Integer, ByVal nR As Integer, ByVal nC As Integer)

        If iBug = 0 Then
            Exit Sub
        End If

        Globals.Sheet4.Select()
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet = Globals.ThisWorkbook.Application.ActiveSheet
        iRowDebug += 2
        ws.Cells(iRowDebug, 1).Value = "［　" & Msg & "　］"

        iRowDebug += 1
        For I = 1 To nC
            ws.Cells(iRowDebug, I + 2).Value = I
        Next I

        For J = 1 To nR
            iRowDebug += 1
            ws.Cells(iRowDebug, 2).Value = J
            For I = 1 To nC
                ws.Cells(iRowDebug, I + 2).Value = A(J, I)
            Next I

        Next J

    End Sub

    ''' <summary>
    ''' Same layout as DumpOut2I, for Double matrices.
    ''' </summary>
    Private Sub DumpOut2D(ByVal Msg As String, ByRef A(,) As Double, ByVal nR As Integer, ByVal nC As Integer)

        If iBug = 0 Then
            Exit Sub
        End If

        Globals.Sheet4.Select()
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet = Globals.ThisWorkbook.Application.ActiveSheet
        iRowDebug += 2
        ws.Cells(iRowDebug, 1).Value = "［　" & Msg & "　］"

        iRowDebug += 1
        For I = 1 To nC
            ws.Cells(iRowDebug, I + 2).Value = I
        Next I

        For J = 1 To nR
            iRowDebug += 1
            ws.Cells(iRowDebug, 2).Value = J
            For I = 1 To nC
                ws.Cells(iRowDebug, I + 2).Value = A(J, I)
            Next I

        Next J

    End Sub

    ''' <summary>
    ''' Reads the 16-line activation file, decodes its fields, validates them, and on success
    ''' rewrites the file with fresh random padding and keys. iLicense carries the outcome: a failed
    ''' check sets a nonzero code, and the rewrite happens only when it is still 0 after all checks.
    ''' </summary>
    Private Sub ChekLicense()

        Dim StrAll(16) As String

        Dim Str60 As String
        Dim Str1, Str2, Str3, Str4 As String
        Dim Str9B, Str10A, Str11 As String
        Dim Str13 As String
        Dim Str16, Str16A As String

        Dim Str5, Str9 As String
        Dim Str10 As String

        Dim SPass As String
        Dim StrIn, StrOut As String

        Dim ILer1 As Integer
        Dim StrL2, StrL4, StrL5 As String
        Dim StrL3 As Integer
        Dim StU, StC As String

        Dim StrToday, StrToday2 As String
        Dim StrDate1, StrDate2 As String

        '----------------------------
        Str3 = "" : Str4 = "" : Str10 = "" : Str11 = ""
        Str16 = ""
        '----------------------------

        SPass = InputBox("フォルダ名を指定してください。例　C:\iDA",
                         "selveTro_ActiveFile.txtファイルの保存フォルダ")

        StrL2 = SPass & "\selveTro_ActiveFile.txt"

        ' Codes 1 and 2 return at once. The later checks all run, so several messages can appear
        ' and the last failing check decides the code.
        If IO.File.Exists(StrL2) = False Then
            MessageBox.Show("selveTro_ActiveFile.txtファイルが見つかりません。" & vbLf & vbLf &
                            "selveTro_ActiveFile.txtファイルを指定したフォルダーにコピーして下さい。")
            iLicense = 1
            Exit Sub
        End If

        Dim sr As New IO.StreamReader(StrL2, System.Text.Encoding.Default)

        For I = 1 To 16
            StrAll(I) = sr.ReadLine()

            If I >= 3 And Len(StrAll(I)) <> 60 Then
                MessageBox.Show("ファイル　selveTro_ActiveFile.txt　の内容が破損してるのでライセンス認証できません。")
                iLicense = 2
                sr.Close()
                Exit Sub
            End If
        Next I

        sr.Close()

        Str1 = StrAll(1)
        Str2 = StrAll(2)
        StrL3 = Mid(StrAll(3), 3, 1)

        StrIn = Mid(StrAll(3), 4, 4)
        Call FRivi(StrIn, StrOut, StrL3)

        ' The 4 encoded characters decode to a two-digit length. For example, "08" gives 8, so 16
        ' characters are read from column 8. A "?" makes Val return 0, and an empty field is read.
        ILer1 = Val(StrOut)
        StrIn = Mid(StrAll(3), 8, ILer1 * 2)
        Call FRivi(StrIn, Str3, StrL3)

        StrIn = Mid(StrAll(4), 5, 4)
        Call FRivi(StrIn, StrOut, StrL3)

        ILer1 = Val(StrOut)
        StrIn = Mid(StrAll(4), 9, ILer1 * 2)
        Call FRivi(StrIn, Str4, StrL3)

        StrL3 = Mid(StrAll(6), 9, 1)

        StrIn = Mid(StrAll(9), 3, 8)
        Call FRivi(StrIn, Str9, StrL3)

        StrIn = Mid(StrAll(9), 21, 8)
        Call FRivi(StrIn, StrOut, StrL3)

        Str9 = Str9 & StrOut

        StrIn = Mid(StrAll(10), 1, 4)
        Call FRivi(StrIn, StrOut, StrL3)

        ILer1 = Val(StrOut)
        StrIn = Mid(StrAll(10), 5, ILer1 * 2)
        Call FRivi(StrIn, Str10, StrL3)

        StrIn = Mid(StrAll(11), 1, 4)
        Call FRivi(StrIn, StrOut, StrL3)

        ILer1 = Val(StrOut)
        StrIn = Mid(StrAll(11), 5, ILer1 * 2)
        Call FRivi(StrIn, Str11, StrL3)

        StrL3 = Mid(StrAll(12), 9, 1)

        StrIn = Mid(StrAll(13), 1, 16)
        Call FRivi(StrIn, Str13, StrL3)

        StrIn = Mid(StrAll(15), 7, 8)
        Call FRivi(StrIn, Str16, StrL3)

        StrIn = Mid(StrAll(15), 25, 8)
        Call FRivi(StrIn, StrOut, StrL3)

        Str16 = Str16 & StrOut

        StrToday = Format(Date.Now, "yyyMMdd")

        StU = System.Windows.Forms.SystemInformation.UserName
        StC = System.Windows.Forms.SystemInformation.ComputerName

        Call StringConvertNU(StU, Str5)
        Call StringConvertNU(StC, Str9B)

        If Str3 <> "SELVETRO" Then 'アプリケーション名
            MessageBox.Show("アプリケーション名が違うのでライセンス認証できません。")
            iLicense = 3
        End If

        ILer1 = Val(Str13)
        ' Int(Log10(N)) + 1 counts the decimal digits of N. For example, 12345678 gives Int(7.09)
        ' + 1 = 8.
        If Int(Math.Log10(ILer1)) + 1 < 8 Then '使用年月日のけた数をチェック
            MessageBox.Show("アプリケーションの使用日が読み取れないのでライセンス認証できません。")
            iLicense = 4
        End If

        ILer1 = Val(Str16)
        If Int(Math.Log10(ILer1)) + 1 < 8 Then '使用期限年月日のけた数をチェック
            MessageBox.Show("アプリケーションの使用期限が読み取れないのでライセンス認証できません。")
            iLicense = 5
        End If

        Call ChengeFomat(StrToday, StrToday2)
        Call ChengeFomat(Str13, StrDate1)

        If DateValue(StrToday2) < DateValue(StrDate1) Then '現在の日付以降かのチェック
            MessageBox.Show("パソコンの内蔵時計の時刻が読み取れないのでライセンス認証できません。")
            iLicense = 6
        End If

        Call ChengeFomat(Str16, StrDate2)

        If DateValue(StrToday2) > DateValue(StrDate2) Then '使用期限以内かのチェック
            MessageBox.Show("サブスクリプションの有効期限切れです。引き続きご使用されるときは再度ご購入願います。")
            iLicense = 6
        End If

        If Str5 <> Str10 Then
            MessageBox.Show("このパソコンではアプリケーションは使用できません。再度アクティベーションを実行願います。")
            iLicense = 7
        End If

        If Str9B <> Str11 Then
            MessageBox.Show("このパソコンではアプリケーションは使用できません。再度アクティベーションを実行願います。")
            iLicense = 8
        End If

        If iLicense <> 0 Then
            Exit Sub '相違があるときは終了
        End If

        ' FileMode.Create truncates the same file, so the previous contents are replaced.
        Dim writer As New IO.StreamWriter(
            New IO.FileStream(StrL2, IO.FileMode.Create))

        writer.WriteLine(Str1)
        writer.WriteLine(Str2)

        Call CreateRam(2, Str60, 0)
        writer.Write(Str60)

        StrL3 = Int(10 * Rnd(1))
        Str60 = Trim(Str(StrL3))
        writer.Write(Str60)

        '----------------------------------3ブロック（アプリケーション名）1行目5ブロック
        ILer1 = Len(Str3)

        ' The length field is always two digits; for example, 8 becomes "08". Str adds a leading
        ' space for positive numbers, which Trim removes.
        If ILer1 < 10 Then
            StrL5 = "0" & Trim(Str(ILer1))
        ElseIf ILer1 > 25 Then
            ILer1 = 25
            StrL5 = Trim(Str(ILer1))
        Else
            StrL5 = Trim(Str(ILer1))
        End If

        Call FMont(StrL5, StrL4, StrL3)
        writer.Write(StrL4)

        StrL5 = Str3

        If ILer1 = 25 Then
            StrL5 = Left(Str3, 25)
        End If

        Call FMont(StrL5, StrL4, StrL3)
        writer.Write(StrL4)

        ILer1 = 53 - ILer1 * 2
        Call CreateRam(ILer1, Str60, 1)
        writer.WriteLine(Str60)


        Call CreateRam(4, Str60, 0)
        writer.Write(Str60)

        '----------------------------------ライセンス4ブロック3行目5ブロック
        ILer1 = Len(Str4)

        If ILer1 < 10 Then
            StrL5 = "0" & Trim(Str(ILer1))
        ElseIf ILer1 > 25 Then
            ILer1 = 25
            StrL5 = Trim(Str(ILer1))
        Else
            StrL5 = Trim(Str(ILer1))
        End If

        Call FMont(StrL5, StrL4, StrL3)
        writer.Write(StrL4)

        StrL5 = Str4

        If ILer1 = 25 Then
            StrL5 = Left(Str4, 25)
        End If

        Call FMont(StrL5, StrL4, StrL3)
        writer.Write(StrL4)

        ILer1 = 52 - ILer1 * 2
        Call CreateRam(ILer1, Str60, 1)
        writer.WriteLine(Str60)

        Call CreateRam(60, Str60, 0)
        writer.WriteLine(Str60)

        Call CreateRam(8, Str60, 1)
        writer.Write(Str60)

        ''----------------------------------ライセンス6、7ブロック

        Randomize()

        StrL3 = Int(10 * Rnd())
        Str60 = Trim(Str(StrL3))
        writer.Write(Str60)

        ''----------------------------------ライセンス8ブロック
        Call CreateRam(51, Str60, 1)
        writer.WriteLine(Str60)

        Call CreateRam(8, Str60, 0)
        writer.Write(Str60)

        Call CreateRam(52, Str60, 1)
        writer.WriteLine(Str60)

        Call CreateRam(8, Str60, 1)
        writer.Write(Str60)

        Call CreateRam(12, Str60, 0)
        writer.Write(Str60)

        Call CreateRam(40, Str60, 1)
        writer.WriteLine(Str60)

        Call CreateRam(2, Str60, 1)
        ' The 2 + 8 + 10 random characters place the second half of Str9 at column 21, matching
        ' the reader.
        writer.Write(Str60)

        Str10A = Left(Str9, 4)
        Call FMont(Str10A, StrL4, StrL3)
        writer.Write(StrL4)

        Call CreateRam(10, Str60, 0)
        writer.Write(Str60)

        Str10A = Right(Str9, 4)
        Call FMont(Str10A, StrL4, StrL3)
        writer.Write(StrL4)

        Call CreateRam(32, Str60, 1)
        writer.WriteLine(Str60)

        '----------------------------------5行目1、3ブロック------ここから
        ''----------------------------------ライセンス10ブロック
        ILer1 = Len(Str10)

        If ILer1 < 10 Then
            StrL5 = "0" & Trim(Str(ILer1))
        ElseIf ILer1 > 29 Then
            ILer1 = 29
            StrL5 = Trim(Str(ILer1))
        Else
            StrL5 = Trim(Str(ILer1))
        End If

        Call FMont(StrL5, StrL4, StrL3)
        writer.Write(StrL4)

        StrL5 = Str10
        Call FMont(StrL5, StrL4, StrL3)
        writer.Write(StrL4)

        ILer1 = 56 - ILer1 * 2
        Call CreateRam(ILer1, Str60, 1)
        writer.WriteLine(Str60)

        ''----------------------------------ライセンス11ブロック
        ILer1 = Len(Str11)

        If ILer1 < 10 Then
            StrL5 = "0" & Trim(Str(ILer1))
        ElseIf ILer1 > 29 Then
            ILer1 = 29
            StrL5 = Trim(Str(ILer1))
        Else
            StrL5 = Trim(Str(ILer1))
        End If

        Call FMont(StrL5, StrL4, StrL3)
        writer.Write(StrL4)

        StrL5 = Str11
        Call FMont(StrL5, StrL4, StrL3)
        writer.Write(StrL4)

        ILer1 = 56 - ILer1 * 2
        Call CreateRam(ILer1, Str60, 1)
        writer.WriteLine(Str60)

        '----------------------------------5行目1、3ブロック------ここまで

        Call CreateRam(8, Str60, 1)
        writer.Write(Str60)

        ''----------------------------------ライセンス12,13ブロック

        Randomize()

        StrL3 = Int(10 * Rnd())
        Str60 = Trim(Str(StrL3))
        writer.Write(Str60)

        ''----------------------------------ライセンス14ブロック

        Call CreateRam(51, Str60, 1)
        writer.WriteLine(Str60)

        ' Today's 8-digit date becomes the stored last-use date, taking 16 characters plus 44
        ' random characters.
        Call FMont(StrToday, StrL4, StrL3)
        writer.Write(StrL4)


        Call CreateRam(44, Str60, 1)
        writer.WriteLine(Str60)

        Call CreateRam(60, Str60, 0)
        writer.WriteLine(Str60)

        Call CreateRam(6, Str60, 1)
        writer.Write(Str60)

        ' The 6 + 8 + 10 characters before it put the second half of the expiry date at column 25,
        ' where the reader takes it.
        Str16A = Left(Str16, 4)
        Call FMont(Str16A, StrL4, StrL3)
        writer.Write(StrL4)

        Call CreateRam(10, Str60, 0)
        writer.Write(Str60)

        Str16A = Right(Str16, 4)
        Call FMont(Str16A, StrL4, StrL3)
        writer.Write(StrL4)

        Call CreateRam(28, Str60, 1)
        writer.WriteLine(Str60)

        Call CreateRam(60, Str60, 1)
        writer.WriteLine(Str60)

        writer.Close()

    End Sub

End Class
