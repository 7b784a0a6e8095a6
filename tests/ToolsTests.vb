Imports System.IO

''' <summary>The drawing tools and the DXF export, each from its own handler.</summary>
Public Class ToolsTests

    ''' <summary>
    ''' Millimetres per point, as in FxTests.
    ''' </summary>
    Private Const Dtpp As Double = 0.3527777

    <Fact>
    Public Sub ColourChoiceWritesTheDialogsColourOnCalculationSheetsOnly()
        Dim sheet = CleanSheet("計算シート2D")
        ' Swatch 9 makes Dialogs click the tenth control of the colour dialog's base colour grid
        ' and record its colour before the click.
        Using answers As New Dialogs() With {.Swatch = 9}
            ' Item 3 of the drop-down writes the dialog's colour to D15:F15 as three numbers.
            Choose("DropDownColor", "3")
            Assert.Empty(answers.Messages)
            Assert.Equal(CDbl(answers.SwatchColor.R), Cell(sheet, "D15"))
            Assert.Equal(CDbl(answers.SwatchColor.G), Cell(sheet, "E15"))
            Assert.Equal(CDbl(answers.SwatchColor.B), Cell(sheet, "F15"))
            Assert.NotEqual(answers.SwatchColor.R & "," & answers.SwatchColor.G & "," & answers.SwatchColor.B, "0,0,0")
        End Using

        ' On a sheet that is not a calculation sheet, only the message is shown and UsedRange
        ' stays Nothing, so no cell is written.
        Dim other = CleanSheet("Sheet4")
        Using answers As New Dialogs()
            Choose("DropDownColor", "4")
            Assert.Equal({" 計算シート2D、計算シートFx　または　計算シートLines　シートを選択して下さい。 "}, answers.Messages)
        End Using
        Assert.Null(other.UsedRange)
    End Sub

    <Fact>
    Public Sub FontChoiceLandsInD24AndE24AndOnTheTextsDrawnAfter()
        Dim sheet = CleanSheet("計算シートLines")
        ' Dialogs selects the size in the font dialog's first list box and the style in its
        ' second.
        Using answers As New Dialogs() With {.FontStyle = "Bold Italic", .FontSize = "12"}
            Click("ButtonFont")
        End Using
        ' D24 keeps the size in millimetres: 12 pt × 0.3527777 ≈ 4.2333, checked to 5 places.
        Assert.Equal(12 * Dtpp, CDbl(Cell(sheet, "D24")), 5)
        ' E24 gets whatever font name the dialog had selected, so the test reads it back instead
        ' of expecting a name.
        Dim name = CStr(Cell(sheet, "E24"))
        Assert.False(String.IsNullOrEmpty(name))

        ' Two points A and B are enough for the Lines job to draw text boxes with the new font.
        Type(sheet, "C8=100", "D8=100", "C29=出力", "B36=A", "C36=0", "D36=0", "B37=B", "C37=10", "D37=5")
        Invoke("IniSet_Lines")
        Invoke("Calc_Lines")
        Dim texts = Shapes(sheet).Where(Function(s) s.Name.StartsWith("TextBox")).ToList()
        Assert.Contains(texts, Function(s) s.TextFrame.Characters().Caption = "A")
        ' Every text box, the axis names included, takes E24's font as its East Asian font, bold
        ' and italic.
        Assert.All(texts, Sub(s)
                              Assert.Equal(name, s.TextFrame2.TextRange.Font.NameFarEast)
                              Assert.Equal(Microsoft.Office.Core.MsoTriState.msoTrue, s.TextEffect.FontBold)
                              Assert.Equal(Microsoft.Office.Core.MsoTriState.msoTrue, s.TextEffect.FontItalic)
                          End Sub)
    End Sub

    <Fact>
    Public Sub EraseDeletesOneKindOfShapeAtATime()
        Dim sheet = TwoDTests.Sheet2D()
        Invoke("IniSet_2D")
        Invoke("Calc_2D")
        ' Shapes are counted by name prefix and text boxes by caption prefix; the counts are taken
        ' once, before any erasing.
        Dim kind = Function(prefix As String) Shapes(sheet).Where(Function(s) s.Name.StartsWith(prefix)).Count()
        Dim named = Function(prefix As String) Texts(sheet).Where(Function(t) t.StartsWith(prefix)).Count()
        Dim nLines = kind("Straight"), nTexts = kind("TextBox"), nPoints = named("Pt="), nElements = named("El=")
        Assert.Equal(1, kind("Oval"))

        ' 再選択を可能にする is chosen first, as the zoom and move tests do before each of their choices.
        Choose("DropDownErase", "再選択を可能にする")
        Choose("DropDownErase", "円")
        Assert.Equal({0, nLines, nTexts}, {kind("Oval"), kind("Straight"), kind("TextBox")})
        Choose("DropDownErase", "点名")
        ' Erasing point names removes only the captions starting "Pt=", so the text count drops by
        ' nPoints while "El=" captions stay.
        Assert.Equal({0, nElements, nTexts - nPoints}, {named("Pt="), named("El="), kind("TextBox")})
        Choose("DropDownErase", "要素名")
        Assert.Equal({0, nTexts - nPoints - nElements}, {named("El="), kind("TextBox")})
        ' After point and element names are gone, the texts left are the axis names x and y and
        ' ABC, ordered by length.
        Assert.Equal({"x", "y", "ABC"}, Texts(sheet).OrderBy(Function(t) t.Length))
        Choose("DropDownErase", "テキスト")
        Assert.Equal({0, nLines}, {kind("TextBox"), kind("Straight")})
        ' Lines are erased last; by then circle and texts are gone, so the sheet has no shapes
        ' left.
        Choose("DropDownErase", "線")
        Assert.Equal(0, sheet.Shapes.Count)
    End Sub

    <Fact>
    Public Sub ZoomAndMovesChangeTheSheetThenMeetTheLicenceCheck()
        ' Starting from C24 = 2, zoom 125 divides the scale by 1.25, giving 1.6.
        Dim sheet = TwoDTests.Sheet2D("C24=2")
        Invoke("IniSet_2D")
        Invoke("Calc_2D")
        Dim drawing = Shapes(sheet).Select(Function(s) s.Name).ToList()

        ' One empty folder for each of the three jobs; each job has already changed its cell
        ' before its licence check fails, so the shapes stay as drawn.
        Using answers As New Dialogs(SheetTests.EmptyFolder(), SheetTests.EmptyFolder(), SheetTests.EmptyFolder())
            Choose("DropDownZoom", "再選択を可能にする")
            Choose("DropDownZoom", "125")
            Assert.Equal(1.6, CDbl(Cell(sheet, "C24")), 9)
            Choose("DropDownMoveUD", "再選択を可能にする")
            Choose("DropDownMoveUD", "10")
            Assert.Equal(50.0, Cell(sheet, "D8"))
            Choose("DropDownMoveLR", "再選択を可能にする")
            Choose("DropDownMoveLR", "-5")
            Assert.Equal(45.0, Cell(sheet, "C8"))
            Assert.Equal(3, answers.Messages.Count)
            Assert.All(answers.Messages, Sub(m) Assert.Contains("見つかりません", m))
        End Using
        Assert.Equal(drawing, Shapes(sheet).Select(Function(s) s.Name))
    End Sub

    ''' <summary>The DXF file as its pairs of group code and value.</summary>
    Private Shared Function DxfPairs(file As String) As List(Of KeyValuePair(Of String, String))
        ' The file is read as code page 932 and its lines are taken in pairs, group code then
        ' value; an odd last line is dropped by the integer division.
        Dim lines = IO.File.ReadAllLines(file, Text.Encoding.GetEncoding(932))
        Return Enumerable.Range(0, lines.Length \ 2).Select(
            Function(i) New KeyValuePair(Of String, String)(lines(2 * i).Trim(), lines(2 * i + 1).Trim())).ToList()
    End Function

    ''' <summary>The values of the group codes of each entity of the kind.</summary>
    Private Shared Function Entities(pairs As List(Of KeyValuePair(Of String, String)), kind As String) As List(Of Dictionary(Of String, String))
        ' The scan starts at the ENTITIES marker; each code 0 with the kind starts an entity,
        ' whose codes are gathered up to the next code 0, a repeated code keeping its last value.
        Dim found As New List(Of Dictionary(Of String, String))
        Dim start = pairs.FindIndex(Function(p) p.Value = "ENTITIES")
        For i = start To pairs.Count - 1
            If pairs(i).Key = "0" AndAlso pairs(i).Value = kind Then
                Dim entity As New Dictionary(Of String, String)
                Dim j = i + 1
                While pairs(j).Key <> "0"
                    entity(pairs(j).Key) = pairs(j).Value
                    j += 1
                End While
                found.Add(entity)
            End If
        Next
        Return found
    End Function

    <Fact>
    Public Sub DxfExportWritesTheDrawing()
        ' These cells, on top of TwoDTests' base sheet, give the line types, layer colours and the
        ' text entity checked below.
        Dim sheet = TwoDTests.Sheet2D("N45=破線", "D13=204", "D14=128", "E14=128", "F14=128", "M47=2", "N47=鎖", "J48=図面名", "G49=/END")
        Invoke("IniSet_2D")
        Invoke("Calc_2D")
        Dim file = Path.Combine(SheetTests.EmptyFolder(), "drawing")
        ' The file name is answered without an extension, and the export adds ".dxf".
        Using answers As New Dialogs(file)
            Invoke("OutDxf")
            ' Two message boxes are shown, the second reporting that the export ended normally.
            Assert.Equal(2, answers.Messages.Count)
            Assert.Contains("正常に終了", answers.Messages(1))
        End Using

        Dim pairs = DxfPairs(file & ".dxf")
        ' A header variable is followed by its code 10 pair and then its code 20 pair, so x sits
        ' one pair after the name and y two.
        Dim header = Function(name As String, code As String) pairs(pairs.FindIndex(Function(p) p.Value = name) + If(code = "10", 1, 2)).Value
        ' The extents hold the points and the circle R1 around P3 (50,50) with radius 10.
        Assert.Equal({"0", "0", "100", "60"}, {header("$EXTMIN", "10"), header("$EXTMIN", "20"), header("$EXTMAX", "10"), header("$EXTMAX", "20")})
        ' Each layer's name is the pair just after its LAYER marker, and the value compared here
        ' is three pairs after it.
        Dim layers = Enumerable.Range(0, pairs.Count).Where(Function(i) pairs(i).Value = "LAYER" AndAlso pairs(i).Key = "0").
            ToDictionary(Function(i) pairs(i + 1).Value, Function(i) pairs(i + 3).Value)
        Assert.Equal({"12", "8", "7", "7", "7", "7"}, Enumerable.Range(1, 6).Select(Function(n) layers("LY" & n)))

        Dim lines = Entities(pairs, "LINE")
        ' One straight line and 20 segments for the curve.
        Assert.Equal(1 + 20, lines.Count)
        ' Codes 8 and 6 are the layer and line type, and 10, 20, 11 and 21 the start and end, here
        ' (0,0) to (100,0).
        Assert.Equal({"LY1", "DASHED2", "0", "0", "100", "0"}, {"8", "6", "10", "20", "11", "21"}.Select(Function(c) lines(0)(c)))
        ' The curve's segments join P1 to P2 through P3, its middle point.
        Assert.Equal({"0", "0"}, {lines(1)("10"), lines(1)("20")})
        ' The last curve segment ends at P2, (100,0).
        Assert.Equal(100.0, Val(lines(20)("11")), 9)
        Assert.Equal(0.0, Val(lines(20)("21")), 9)
        Dim circle = Entities(pairs, "CIRCLE").Single()
        Assert.Equal({"LY2", "CENTER1", "50", "50", "10"}, {"8", "6", "10", "20", "40"}.Select(Function(c) circle(c)))
        Dim text = Entities(pairs, "TEXT").Single()
        ' Codes 40 and 50 are the text's height and rotation, and code 1 its content, which comes
        ' from J48.
        Assert.Equal({"97", "49", "2", "-30", "図面名"}, {"10", "20", "40", "50", "1"}.Select(Function(c) text(c)))

        ' A cancelled or empty file name writes nothing.
        Using answers As New Dialogs("")
            Invoke("OutDxf")
            Assert.Empty(answers.Messages)
        End Using
        ' An empty name must not lead to a file called just ".dxf" in the working folder.
        Assert.False(IO.File.Exists(".dxf"))
    End Sub

End Class
