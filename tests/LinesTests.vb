Imports Microsoft.Office.Interop.Excel

Public Class LinesTests

    ''' <summary>L1 runs along y = 0 from A to B, L2 along y = x + 3 from C to D.</summary>
    Private Shared Function SheetLines(ParamArray commands As String()) As Worksheet
        ' Points A to E are in rows 36 to 40 and lines L1 and L2 in G36:I37; commands go from row
        ' 58 on, after the base cells.
        Dim sheet = CleanSheet("計算シートLines")
        Type(sheet, "C8=100", "D8=100", "C29=出力", "D29=出力",
             "B36=A", "C36=0", "D36=0", "B37=B", "C37=10", "D37=0", "B38=C", "C38=2", "D38=5",
             "B39=D", "C39=8", "D39=11", "B40=E", "C40=4", "D40=8",
             "G36=L1", "H36=A", "I36=B", "G37=L2", "H37=C", "I37=D")
        Type(sheet, commands)
        Return sheet
    End Function

    <Fact>
    Public Sub RunsTheFourCommands()
        Dim sheet = SheetLines("G58=交点", "H58=L1", "I58=L2", "G59=線間隔", "H59=L1", "I59=L2",
                               "G60=垂線", "H60=E", "I60=L2", "G61=比率", "H61=L2", "I61=0.5")
        Invoke("IniSet_Lines")
        Invoke("Calc_Lines")

        Assert.Equal(0, Field("iErr"))
        ' y = 0 and y = x + 3 meet at x = -3, outside both segments, and the point is still
        ' written.
        Assert.Equal(-3.0, CDbl(Cell(sheet, "L58")), 9)
        Assert.Equal(0.0, CDbl(Cell(sheet, "M58")), 9)
        ' The segments do not cross: the widest end spacing is D above L1, the narrowest C above L1.
        Assert.Null(Cell(sheet, "L59"))
        ' N59 and O59 hold the widest and narrowest spacing: D (8,11) lies 11 above y = 0 and C
        ' (2,5) lies 5 above it.
        Assert.Equal(11.0, CDbl(Cell(sheet, "N59")), 9)
        Assert.Equal(5.0, CDbl(Cell(sheet, "O59")), 9)
        ' The foot of the perpendicular from E (4,8) to y = x + 3 is found by projecting C→E =
        ' (2,3) on (1,1): (2+3)/2 = 2.5, giving (4.5, 7.5), at distance |8 − 4 − 3|/√2 = √0.5.
        Assert.Equal(4.5, CDbl(Cell(sheet, "L60")), 9)
        Assert.Equal(7.5, CDbl(Cell(sheet, "M60")), 9)
        Assert.Equal(Math.Sqrt(0.5), CDbl(Cell(sheet, "N60")), 9)
        ' Ratio 0.5 on L2 is the midpoint of C (2,5) and D (8,11), which is (5,8), √(3² + 3²) =
        ' √18 from C.
        Assert.Equal(5.0, CDbl(Cell(sheet, "L61")), 9)
        Assert.Equal(8.0, CDbl(Cell(sheet, "M61")), 9)
        Assert.Equal(Math.Sqrt(18), CDbl(Cell(sheet, "N61")), 9)
        ' The axis names are 1.6 mm high.
        Assert.Equal(1.6 / 0.3527777, Shapes(sheet).Single(Function(s) s.Name.StartsWith("TextBox") AndAlso s.TextFrame.Characters().Caption = "x").TextEffect.FontSize, 3)
        ' Apart from the axis names x and y, the text boxes are the five point names and the two
        ' line names.
        Assert.Equal({"A", "B", "C", "D", "E", "L1", "L2"}, Texts(sheet).Where(Function(t) t <> "x" AndAlso t <> "y").OrderBy(Function(t) t))
    End Sub

    <Fact>
    Public Sub CrossingLinesHaveNoNarrowestSpacing()
        Dim sheet = SheetLines("G58=線間隔", "H58=L1", "I58=L3")
        ' L3 runs from F (5,-2) to G (5,6) and crosses L1 at (5,0), so the narrowest spacing in
        ' O58 is 0.
        Type(sheet, "B41=F", "C41=5", "D41=-2", "B42=G", "C42=5", "D42=6", "G38=L3", "H38=F", "I38=G")
        Invoke("IniSet_Lines")
        Invoke("Calc_Lines")

        Assert.Equal(5.0, CDbl(Cell(sheet, "L58")), 9)
        Assert.Equal(0.0, CDbl(Cell(sheet, "M58")), 9)
        Assert.Equal(0.0, CDbl(Cell(sheet, "O58")), 9)
    End Sub

    <Fact>
    Public Sub MarksACommandOnAnUnknownLine()
        ' L9 is not defined in G36:I37, so the command's row is marked, it gets no result, and
        ' nothing is drawn.
        Dim sheet = SheetLines("G58=交点", "H58=L1", "I58=L9")
        Invoke("IniSet_Lines")
        Invoke("Calc_Lines")

        Assert.Equal("NG ", Cell(sheet, "J58"))
        Assert.Equal("線2が入力されていません。", Cell(sheet, "K58"))
        Assert.Null(Cell(sheet, "L58"))
        Assert.Equal(0, sheet.Shapes.Count)
    End Sub

End Class
