Imports Microsoft.Office.Interop.Excel

Public Class FxTests

    ''' <summary>
    ''' Millimetres per point, since 1 pt is 1/72 inch; dividing a length in mm by it gives points,
    ''' as SegmentsOn does with its origin offsets.
    ''' </summary>
    Private Const Dtpp As Double = 0.3527777

    ''' <summary>
    ''' Type splits each text at its first "=" only, so "D44==G44^2" puts the formula =G44^2 in D44
    ''' and "B45=y^2=x+4" puts the text y^2=x+4 in B45; texts in more are typed after the base, so
    ''' "B45=" blanks a base cell.
    ''' </summary>
    Private Shared Function SheetFx(ParamArray more As String()) As Worksheet
        Dim sheet = CleanSheet("計算シートFx")
        Type(sheet, "C8=148", "D8=105", "C29=-2", "D29=2",
             "B44=y=x^2", "D44==G44^2",
             "B45=y^2=x+4", "C45=2", "D45==G45+4", "F45=1")
        Type(sheet, more)
        Return sheet
    End Function

    ''' <summary>The segments whose two ends, mapped back to x and y, both lie on f.</summary>
    Private Shared Function SegmentsOn(sheet As Worksheet, f As Func(Of Double, Double, Boolean)) As Integer
        ' C24 is read back as the plot's scale, which toX and toY multiply in after turning points
        ' into millimetres.
        Dim scale = CDbl(Cell(sheet, "C24"))
        ' The origin in points comes from C8 and D8 (148 and 105 typed by SheetFx) with fixed
        ' offsets: u0 = 378/Dtpp ≈ 1071.5 and v0 = 129/Dtpp ≈ 365.7.
        Dim u0 = (230 + 148) / Dtpp, v0 = (234 - 105) / Dtpp
        Dim toX = Function(u As Double) (u - u0) * scale * Dtpp
        ' Sheet positions grow downwards, so v is subtracted from v0 to give y growing upwards.
        Dim toY = Function(v As Double) (v0 - v) * scale * Dtpp
        ' Only shapes named Straight Connector count, and a shape's box gives no direction, so the
        ' segment is tried on both diagonals: top-left to bottom-right, then bottom-left to
        ' top-right.
        Return Shapes(sheet).Where(Function(s) s.Name.StartsWith("Straight Connector")).Count(
            Function(s)
                Dim x1 = toX(s.Left), x2 = toX(s.Left + s.Width)
                Return (f(x1, toY(s.Top)) AndAlso f(x2, toY(s.Top + s.Height))) OrElse
                       (f(x1, toY(s.Top + s.Height)) AndAlso f(x2, toY(s.Top)))
            End Function)
    End Function

    <Fact>
    Public Sub PlotsBothEquationsWithTheirLegend()
        Dim sheet = SheetFx()
        ' IniSet_Fx runs before Calc_Fx on every run here.
        Invoke("IniSet_Fx")
        Invoke("Calc_Fx")

        Assert.Equal(0, Field("iErr"))
        ' The tolerance of 0.001 lets a segment count only if both its mapped ends satisfy the
        ' equation.
        Assert.Equal(500, SegmentsOn(sheet, Function(x, y) Math.Abs(y - x * x) < 0.001))
        Assert.Equal(1000, SegmentsOn(sheet, Function(x, y) Math.Abs(y * y - (x + 4)) < 0.001))
        Assert.Contains("y=x^2", Texts(sheet))
        Assert.Contains("y^2=x+4", Texts(sheet))
        Assert.Contains("x", Texts(sheet))
        Assert.Contains("y", Texts(sheet))
    End Sub

    <Fact>
    Public Sub PlotsAConstantFunctionOnItsOwnYRangeAtAGivenScale()
        ' A first run on the base sheet leaves a finished plot; the second SheetFx clears its
        ' shapes and cells before the constant function is typed.
        SheetFx()
        Invoke("IniSet_Fx")
        Invoke("Calc_Fx")
        ' Row 45 is blanked and D44 keeps a reference to G44 through 0*G44, so the formula still
        ' yields 3 for every x.
        Dim sheet = SheetFx("C24=0.05", "B45=", "C45=", "D45=", "F45=", "B44=y=3", "D44==0*G44+3")
        Invoke("IniSet_Fx")
        Invoke("Calc_Fx")

        Assert.Equal(0, Field("iErr"))
        ' The 500 segments of the plot and the last tick of the Y axis, which runs from 0 to 3
        ' in steps of 0.3.
        Assert.Equal(500 + 1, SegmentsOn(sheet, Function(x, y) Math.Abs(y - 3) < 0.001))
        Assert.Contains("3", Texts(sheet))
        Assert.Contains("2.7", Texts(sheet))
    End Sub

    <Fact>
    Public Sub MarksBadEquationRowsAndPlotsNothing()
        ' Row 44 gets a y power of 3, row 46 has no x formula in D46, and rows 47 and 48 add
        ' further equations after the two base rows.
        Dim sheet = SheetFx("C44=3", "B46=y=x", "B47=y=2x", "D47==2*G47", "B48=y=x^3", "D48==G48^3")
        Invoke("IniSet_Fx")
        Invoke("Calc_Fx")

        ' The expected marks and messages include the program's trailing and full-width spaces, so
        ' they must match exactly.
        Assert.Equal("NG ", Cell(sheet, "J44"))
        Assert.Equal("yのべき数は1か2を入力して下さい。 ", Cell(sheet, "K44"))
        Assert.Equal("xの関数式を入力して下さい。 ", Cell(sheet, "K46"))
        Assert.Equal("式の数が最大値　 2　を超えました。", Cell(sheet, "K48"))
        ' Excel colours are R + 256·G + 65536·B, so 192 is red 192 with no green or blue.
        Assert.Equal(192.0, sheet.Range("C44").Font.Color)
        ' One bad row is enough for nothing to be drawn, not even the rows that are correct.
        Assert.Equal(0, sheet.Shapes.Count)
    End Sub

End Class
