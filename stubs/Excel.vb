' Stand-in for Excel (Microsoft.Office.Interop.Excel): cells kept in a ClosedXML workbook, shapes
' kept in memory per sheet. Only the members that the customization, the example and the tests
' call. Excel cannot run here; see the README.
Imports System.Globalization
Imports ClosedXML.Excel
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlHAlign
        xlHAlignCenter = -4108
    End Enum

    Public Enum XlVAlign
        xlVAlignCenter = -4108
    End Enum

    Public Class Application
        Private activeSheetValue As Worksheet

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return activeSheetValue
            End Get
        End Property

        Friend Sub Activate(sheet As Worksheet)
            activeSheetValue = sheet
        End Sub
    End Class

    Public Class Workbook
        Private ReadOnly book As XLWorkbook
        Private ReadOnly sheets As New List(Of Worksheet)

        Private ReadOnly fullName As String

        ''' <summary>
        ''' Each Workbook creates its own Application here, whereas in Excel all open workbooks
        ''' share one Application.
        ''' </summary>
        Public ReadOnly Property Application As Application = New Application()

        ''' <summary>Opens an .xlsx file; its first sheet becomes the active one.</summary>
        Public Shared Function Open(Filename As String) As Workbook
            Return New Workbook(Filename)
        End Function

        Private Sub New(path As String)
            fullName = IO.Path.GetFullPath(path)
            book = New XLWorkbook(fullName)
            For Each ws As IXLWorksheet In book.Worksheets
                sheets.Add(New Worksheet(Me, ws))
            Next
            ' Excel instead reopens a workbook on the sheet that was active when it was saved.
            Application.Activate(sheets(0))
        End Sub

        ''' <summary>A sheet by its 1-based position or by its name.</summary>
        Public Function Worksheets(Index As Object) As Worksheet
            If TypeOf Index Is String Then
                ' VB's = compares case-sensitively under the default Option Compare Binary, while
                ' Excel finds a sheet by name regardless of case.
                Return sheets.First(Function(s) s.Name = CStr(Index))
            End If
            Return sheets(CInt(Index) - 1)
        End Function

        Public Sub Save()
            book.SaveAs(fullName)
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly xlSheet As IXLWorksheet
        Private ReadOnly parentBook As Workbook

        ''' <summary>
        ''' Shapes live only in memory, and Save writes just the ClosedXML workbook, so shapes are
        ''' gone after reopening, unlike Excel, which keeps them in the file.
        ''' </summary>
        Public ReadOnly Property Shapes As New Shapes()

        Friend Sub New(book As Workbook, sheet As IXLWorksheet)
            parentBook = book
            xlSheet = sheet
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return xlSheet.Name
            End Get
        End Property

        ''' <summary>All cells of the sheet: Cells(row, column) is one cell.</summary>
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(xlSheet, 1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber)
            End Get
        End Property

        Public Function Range(Cell1 As String) As Range
            Return New Range(xlSheet.Range(Cell1))
        End Function

        ''' <summary>The cells that hold a value, or Nothing on a blank sheet.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Dim used = xlSheet.RangeUsed()
                ' Excel's UsedRange is never Nothing; on a blank sheet it is A1.
                Return If(used Is Nothing, Nothing, New Range(used))
            End Get
        End Property

        Public Sub Activate()
            parentBook.Application.Activate(Me)
        End Sub
    End Class

    Public Class Range
        Implements IEnumerable

        Private ReadOnly xlSheet As IXLWorksheet
        Private ReadOnly firstRow, firstColumn, lastRow, lastColumn As Integer

        Friend Sub New(sheet As IXLWorksheet, row1 As Integer, column1 As Integer, row2 As Integer, column2 As Integer)
            xlSheet = sheet
            firstRow = row1
            firstColumn = column1
            lastRow = row2
            lastColumn = column2
        End Sub

        Friend Sub New(range As IXLRange)
            Me.New(range.Worksheet, range.RangeAddress.FirstAddress.RowNumber, range.RangeAddress.FirstAddress.ColumnNumber,
                   range.RangeAddress.LastAddress.RowNumber, range.RangeAddress.LastAddress.ColumnNumber)
        End Sub

        ''' <summary>The cell at row and column, counted from the range's first cell; setting it
        ''' sets that cell's value.</summary>
        Default Public Property Item(RowIndex As Integer, ColumnIndex As Integer) As Object
            Get
                Dim r = firstRow + RowIndex - 1
                Dim c = firstColumn + ColumnIndex - 1
                Return New Range(xlSheet, r, c, r, c)
            End Get
            Set(value As Object)
                CType(Item(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        Public ReadOnly Property Address As String
            Get
                ' Gives only the first cell, as a relative reference like A1, whereas Excel's
                ' Address defaults to absolute references that span the whole range, like
                ' $A$1:$B$2.
                Return xlSheet.Cell(firstRow, firstColumn).Address.ToStringRelative()
            End Get
        End Property

        Private Function CellList() As IEnumerable(Of IXLCell)
            If firstRow = lastRow AndAlso firstColumn = lastColumn Then Return {xlSheet.Cell(firstRow, firstColumn)}
            Return xlSheet.Range(firstRow, firstColumn, lastRow, lastColumn).Cells()
        End Function

        ''' <summary>Nothing for a blank cell, a Double for a number, a String for text, and the
        ''' result of a formula (an error as its text). A String starting with = sets a formula,
        ''' one that reads as a number sets the number, as typing does.</summary>
        Public Property Value As Object
            Get
                ' Only the first cell is read, where Excel returns a two-dimensional array for a
                ' multi-cell range; an error comes back as text rather than Excel's error code.
                Dim v As XLCellValue = xlSheet.Cell(firstRow, firstColumn).Value
                Select Case v.Type
                    Case XLDataType.Blank
                        Return Nothing
                    Case XLDataType.Number
                        Return v.GetNumber()
                    Case XLDataType.Text
                        Return v.GetText()
                    Case XLDataType.Boolean
                        Return v.GetBoolean()
                    Case XLDataType.DateTime
                        Return v.GetDateTime()
                    Case Else
                        Return v.ToString(CultureInfo.InvariantCulture)
                End Select
            End Get
            Set(value As Object)
                For Each c As IXLCell In CellList()
                    SetCell(c, value)
                Next
            End Set
        End Property

        Private Shared Sub SetCell(c As IXLCell, value As Object)
            Dim d As Double
            If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then
                c.Value = Blank.Value
            ElseIf TypeOf value Is String Then
                Dim s = CStr(value)
                If s.StartsWith("=") Then
                    c.FormulaA1 = s.Substring(1)
                ElseIf Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                    c.Value = d
                Else
                    c.Value = s
                End If
            ElseIf TypeOf value Is Boolean Then
                c.Value = CBool(value)
            Else
                c.Value = Convert.ToDouble(value, CultureInfo.InvariantCulture)
            End If
        End Sub

        Public ReadOnly Property Font As Font
            Get
                ' A range of mixed colors reads as its first cell's color here, not Excel's Null.
                Return New Font(
                    Function() ToRgb(xlSheet.Cell(firstRow, firstColumn).Style.Font.FontColor),
                    Sub(v)
                        For Each c As IXLCell In CellList()
                            c.Style.Font.FontColor = FromRgb(v)
                        Next
                    End Sub)
            End Get
        End Property

        Private Shared Function ToRgb(color As XLColor) As Object
            ' A theme or indexed color reads as 0, which is black, while Excel resolves it to its
            ' RGB value.
            If color.ColorType <> XLColorType.Color Then Return 0.0
            Return CDbl(color.Color.R + 256 * color.Color.G + 65536 * color.Color.B)
        End Function

        Private Shared Function FromRgb(value As Object) As XLColor
            Dim v = CInt(value)
            Return XLColor.FromArgb(v And &HFF, (v >> 8) And &HFF, (v >> 16) And &HFF)
        End Function

        ''' <summary>Each cell of the range in turn.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return CellList().Select(Function(c) New Range(xlSheet, c.Address.RowNumber, c.Address.ColumnNumber,
                                                           c.Address.RowNumber, c.Address.ColumnNumber)).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>The font of cells or of a text box's characters; Color is an RGB() value.</summary>
    Public Class Font
        Private ReadOnly getColor As Func(Of Object)
        Private ReadOnly setColor As Action(Of Object)

        Friend Sub New(getter As Func(Of Object), setter As Action(Of Object))
            getColor = getter
            setColor = setter
        End Sub

        Public Property Color As Object
            Get
                Return getColor()
            End Get
            Set(value As Object)
                setColor(value)
            End Set
        End Property
    End Class

    ''' <summary>The shapes of one sheet, named as Excel names them; For Each runs over a copy.</summary>
    Public Class Shapes
        Implements IEnumerable

        Private ReadOnly items As New List(Of Shape)
        Private lastId As Integer

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Public Function AddLine(BeginX As Single, BeginY As Single, EndX As Single, EndY As Single) As Shape
            Return Add("Straight Connector", Math.Min(BeginX, EndX), Math.Min(BeginY, EndY),
                       Math.Abs(EndX - BeginX), Math.Abs(EndY - BeginY))
        End Function

        Public Function AddShape(Type As MsoAutoShapeType, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            ' Type is ignored, so every shape is named Oval, while Excel names a shape after its
            ' type.
            Return Add("Oval", Left, Top, Width, Height)
        End Function

        Public Function AddTextbox(Orientation As MsoTextOrientation, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Return Add("TextBox", Left, Top, Width, Height)
        End Function

        Private Function Add(kind As String, left As Single, top As Single, width As Single, height As Single) As Shape
            lastId += 1
            Dim s As New Shape(Me, kind & " " & lastId) With {.Left = left, .Top = top, .Width = width, .Height = height}
            items.Add(s)
            Return s
        End Function

        Friend Sub Remove(s As Shape)
            items.Remove(s)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Shape
        Private ReadOnly owner As Shapes

        Public ReadOnly Property Name As String
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Rotation As Single
        Public ReadOnly Property Line As New LineFormat()
        Public ReadOnly Property Fill As New FillFormat()
        Public ReadOnly Property TextFrame As New TextFrame()
        Public ReadOnly Property TextFrame2 As New TextFrame2()
        Public ReadOnly Property TextEffect As New TextEffectFormat()

        Friend Sub New(shapes As Shapes, shapeName As String)
            owner = shapes
            Name = shapeName
        End Sub

        Public Sub Delete()
            owner.Remove(Me)
        End Sub
    End Class

    Public Class LineFormat
        Public Property Weight As Single = 0.75F
        Public ReadOnly Property ForeColor As New ColorFormat()
        Public Property DashStyle As MsoLineDashStyle = MsoLineDashStyle.msoLineSolid
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
    End Class

    Public Class ColorFormat
        Public Property RGB As Integer
    End Class

    Public Class FillFormat
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
    End Class

    Public Class TextFrame
        Friend Text As String = ""
        Friend TextColor As Object = 0.0

        Public Property HorizontalAlignment As XlHAlign
        Public Property VerticalAlignment As XlVAlign

        Public Function Characters(Optional Start As Object = Nothing, Optional Length As Object = Nothing) As Characters
            ' Start and Length are ignored, so the text of the whole box is always read or set,
            ' unlike Excel, which addresses only that span.
            Return New Characters(Me)
        End Function
    End Class

    ''' <summary>The text of a text box.</summary>
    Public Class Characters
        Private ReadOnly frame As TextFrame

        Friend Sub New(textFrame As TextFrame)
            frame = textFrame
        End Sub

        Public Property Text As String
            Get
                Return frame.Text
            End Get
            Set(value As String)
                frame.Text = value
            End Set
        End Property

        Public Property Caption As String
            Get
                Return frame.Text
            End Get
            Set(value As String)
                frame.Text = value
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Function() frame.TextColor, Sub(v) frame.TextColor = v)
            End Get
        End Property
    End Class

    Public Class TextFrame2
        Public ReadOnly Property TextRange As New TextRange2()
    End Class

    Public Class TextRange2
        Public ReadOnly Property Font As New Font2()
    End Class

    Public Class Font2
        Public Property NameFarEast As String = ""
        Public Property NameAscii As String = ""
    End Class

    Public Class TextEffectFormat
        Public Property FontSize As Single = 11.0F
        Public Property FontBold As MsoTriState = MsoTriState.msoFalse
        Public Property FontItalic As MsoTriState = MsoTriState.msoFalse
    End Class

End Namespace
