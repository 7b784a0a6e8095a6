' The host's part, as Excel would play it: opens the workbook in the stand-in, starts the
' customization, then types cells, clicks buttons and chooses drop-down items as the arguments say.
' Usage: example.exe WORKBOOK.xlsx SHEET [CELL=VALUE | BUTTON | DROPDOWN=ITEM] ...
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

Module Program

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: example WORKBOOK.xlsx SHEET [CELL=VALUE | BUTTON | DROPDOWN=ITEM] ...")
            Return 2
        End If
        Dim book = Workbook.Open(args(0))
        Dim host = CustomizationHost.Start(GetType(dalleTor.Ribbon1).Assembly, book)
        ' Controls are keyed by Name, so a later control with the same name replaces an earlier
        ' one.
        Dim controls As New Dictionary(Of String, RibbonControl)
        For Each ribbon In host.Ribbons
            For Each ribbonTab In ribbon.Tabs
                Console.WriteLine("Tab " & ribbonTab.Label)
                For Each group In ribbonTab.Groups
                    Console.WriteLine("  Group " & group.Label)
                    For Each control In group.Items
                        Console.WriteLine("    " & control.Name & " " & control.Label)
                        controls(control.Name) = control
                    Next
                Next
            Next
        Next

        book.Worksheets(args(1)).Activate()
        For Each arg In args.Skip(2)
            ' Only the first "=" splits, so a value or item may itself contain "=".
            Dim parts = arg.Split({"="c}, 2)
            Dim control As RibbonControl = Nothing
            ' An unknown name leaves control as Nothing, so both type tests fail and the argument
            ' falls through to the cell test.
            controls.TryGetValue(parts(0), control)
            ' Buttons are tested first, so "Btn=x" still clicks a button named Btn and ignores the
            ' value.
            If TypeOf control Is RibbonButton Then
                CType(control, RibbonButton).PerformClick()
            ElseIf TypeOf control Is RibbonDropDown AndAlso parts.Length = 2 Then
                CType(control, RibbonDropDown).PerformSelect(parts(1))
            ElseIf parts.Length = 2 AndAlso Regex.IsMatch(parts(0), "^[A-Za-z]+[0-9]+$") Then
                ' The active sheet is re-read for each argument, so cells go to whichever sheet is
                ' active then, not necessarily args(1).
                Dim sheet = CType(book.Application.ActiveSheet, Worksheet)
                sheet.Range(parts(0)).Value = parts(1)
            Else
                Console.Error.WriteLine("not a cell, button or drop-down item: " & arg)
                Return 2
            End If
        Next

        ' The sheet printed is the one active after all actions.
        Dim active = CType(book.Application.ActiveSheet, Worksheet)
        Console.WriteLine("Sheet " & active.Name)
        If active.UsedRange IsNot Nothing Then
            For Each cell As Range In active.UsedRange
                If cell.Value IsNot Nothing Then Console.WriteLine("  " & cell.Address & " " & CStr(cell.Value))
            Next
        End If
        Console.WriteLine("Shapes " & active.Shapes.Count)
        For Each shape As Shape In active.Shapes
            ' The colour prints as six hex digits of the line's RGB value.
            Console.WriteLine(String.Format("  {0} left {1:0.#} top {2:0.#} width {3:0.#} height {4:0.#} colour {5:X6} weight {6:0.##} dash {7} text {8}",
                shape.Name, shape.Left, shape.Top, shape.Width, shape.Height, shape.Line.ForeColor.RGB,
                shape.Line.Weight, shape.Line.DashStyle, shape.TextFrame.Characters().Text))
        Next
        ' An unrecognized argument returns 2 before this, so the workbook is saved only when every
        ' argument was handled.
        book.Save()
        Return 0
    End Function

End Module
