Imports Microsoft.Office.Interop.Excel

Public Class TwoDTests

    ''' <summary>
    ''' Sheet lengths are divided by this factor to get shape positions and sizes, as in the
    ''' expected values below.
    ''' </summary>
    Private Const Dtpp As Double = 0.3527777

    ''' <summary>Points P1 to P4 and one element of each kind, names of both asked for.</summary>
    Friend Shared Function Sheet2D(ParamArray more As String()) As Worksheet
        Dim sheet = CleanSheet("計算シート2D")
        Type(sheet, "C8=50", "D8=40", "C24=1", "D24=2", "C29=出力", "D29=出力",
             "B41=P1", "C41=0", "D41=0", "B42=P2", "C42=100", "D42=0", "B43=P3", "C43=50", "D43=50",
             "B44=P4", "C44=100", "D44=50", "B45=/END",
             "G45=L1", "H45=直線", "I45=P1", "J45=P2", "L45=0.5", "M45=1", "N45=破",
             "G46=C1", "H46=曲線", "I46=P1", "J46=P3", "K46=P2",
             "G47=R1", "H47=円", "I47=P3", "J47=10",
             "G48=T1", "H48=テキスト", "I48=P4", "J48=ABC", "K48=30",
             "G49=K1", "H49=複写", "I49=L1", "J49=0", "K49=20", "L49=2",
             "G50=K2", "H50=回転複写", "I50=L1", "J50=P3", "K50=90", "L50=1",
             "G51=/END")
        ' The extra entries are typed after the defaults, so a test can replace a default cell, as
        ' J45=P9 does.
        Type(sheet, more)
        Return sheet
    End Function

    Private Shared Function Lines(sheet As Worksheet) As List(Of Shape)
        ' Only connector shapes are kept, so the oval and the text box never enter the line
        ' totals.
        Return Shapes(sheet).Where(Function(s) s.Name.StartsWith("Straight Connector")).ToList()
    End Function

    <Fact>
    Public Sub DrawsEachKindWithCopiesAndNames()
        ' D13=255 sets the colour that the dashed line's RGB is later checked against.
        Dim sheet = Sheet2D("D13=255")
        Invoke("IniSet_2D")
        Invoke("Calc_2D")

        Assert.Equal(0, Field("iErr"))
        ' The axes (6 lines), the line, the curve in 20 segments, 2 copies and 1 rotated copy.
        Assert.Equal(6 + 1 + 20 + 3, Lines(sheet).Count)
        ' P1 at (0,0) is offset by C8=50 and D8=40, and the line is 100 long. Vertical sheet
        ' values are subtracted because shape tops grow downward.
        Dim u0 = (311.5 + 50) / Dtpp, v0 = (235 - 40) / Dtpp, len = 100 / Dtpp
        ' The dash comes from N45, and the line from P1 to P2 is horizontal at P1's height.
        Dim line = Lines(sheet).Single(Function(s) s.Line.DashStyle = Microsoft.Office.Core.MsoLineDashStyle.msoLineDash AndAlso Math.Abs(s.Top - v0) < 0.01)
        Assert.Equal(u0, line.Left, 2)
        Assert.Equal(len, line.Width, 2)
        ' The weight 0.5 from L45 is converted by the same factor.
        Assert.Equal(0.5 / Dtpp, line.Line.Weight, 3)
        Assert.Equal(255, line.Line.ForeColor.RGB)
        ' The second copy is shifted 2 × 20 up; the rotated copy turns (0,0)-(100,0) by 90° about P3.
        Assert.Single(Lines(sheet), Function(s) Math.Abs(s.Top - (v0 - 40 / Dtpp)) < 0.01 AndAlso Math.Abs(s.Width - len) < 0.01 AndAlso Math.Abs(s.Left - u0) < 0.01)
        ' The rotated copy is expected to stand upright at P1's x, spanning 100 upward.
        Assert.Single(Lines(sheet), Function(s) Math.Abs(s.Left - u0) < 0.01 AndAlso Math.Abs(s.Top - (v0 - len)) < 0.01 AndAlso Math.Abs(s.Height - len) < 0.01)

        Dim oval = Shapes(sheet).Single(Function(s) s.Name.StartsWith("Oval"))
        Assert.Equal(20 / Dtpp, oval.Width, 2)
        ' The circle's left edge is P3's x of 50 minus the radius of 10 from J47, so 40 past the
        ' origin.
        Assert.Equal(u0 + 40 / Dtpp, oval.Left, 2)
        Dim text = Shapes(sheet).Single(Function(s) s.Name.StartsWith("TextBox") AndAlso s.TextFrame.Characters().Caption = "ABC")
        Assert.Equal(30.0F, text.Rotation)
        ' Copies are labelled with their index and their source, so the rotated copy repeats c1L1.
        Assert.Equal({"El=L1", "El=C1", "El=R1", "El=T1", "El=K1", "El=K2", "El=c1L1", "El=c2L1", "El=c1L1"},
                     Texts(sheet).Where(Function(t) t.StartsWith("El=")))
        ' Points beyond P4 are numbered 5 to 10.
        Assert.Equal({"Pt=P1", "Pt=P2", "Pt=P3", "Pt=P4", "Pt=5", "Pt=6", "Pt=7", "Pt=8", "Pt=9", "Pt=10"},
                     Texts(sheet).Where(Function(t) t.StartsWith("Pt=")))
    End Sub

    <Fact>
    Public Sub MarksAMissingPointAndAWrongKindAndDrawsNothing()
        Dim sheet = Sheet2D("J45=P9", "H46=四角")
        Invoke("IniSet_2D")
        Invoke("Calc_2D")

        Assert.Equal("NG ", Cell(sheet, "O45"))
        Assert.Equal("点が入力されてません。 ", Cell(sheet, "P45"))
        ' 192 is the font colour that marks the faulty input cell.
        Assert.Equal(192.0, sheet.Range("J45").Font.Color)
        Assert.Equal("NG ", Cell(sheet, "O46"))
        Assert.Equal("作図指示が間違っています。 ", Cell(sheet, "P46"))
        Assert.Equal(192.0, sheet.Range("H46").Font.Color)
        ' With these errors no shape is drawn at all, not even the axes.
        Assert.Equal(0, sheet.Shapes.Count)
    End Sub

    <Fact>
    Public Sub CopiesOfACopyAreRefused()
        Dim sheet = Sheet2D("I49=K2")
        Invoke("IniSet_2D")
        Invoke("Calc_2D")

        ' K1 now names K2, itself a copy, as its source.
        Assert.Equal("複写データの複写はできません。", Cell(sheet, "P49"))
        Assert.Equal(0, sheet.Shapes.Count)
    End Sub

End Class
