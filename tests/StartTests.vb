Imports Microsoft.Office.Tools.Ribbon

Public Class StartTests

    <Fact>
    Public Sub StartMakesHostItemsInOrderAndBuildsTheRibbon()
        ' GlobalsMember reads Host.Runtime first, so this is where the one shared start happens if
        ' no test has run yet.
        Assert.IsType(Of ThisWorkbook)(GlobalsMember("ThisWorkbook"))
        Dim names = {"計算シート2D", "計算シートFx", "計算シートLines", "Sheet4", "Sheet5", "Sheet6", "Sheet7"}
        For n = 1 To 7
            Dim sheet = GlobalsMember("Sheet" & n)
            Assert.Equal("Sheet" & n, sheet.GetType().Name)
            ' Select activates the sheet that the SheetN cookie binds, the Nth of the workbook, so
            ' names gives the expected order of the workbook's sheets.
            CType(sheet, Microsoft.Office.Tools.Excel.WorksheetBase).Select()
            Assert.Equal(names(n - 1), CType(CType(GlobalsMember("ThisWorkbook"), ThisWorkbook).Application.ActiveSheet, Microsoft.Office.Interop.Excel.Worksheet).Name)
        Next
        ' Exactly one ribbon is built, and Globals hands out that same instance.
        Assert.Same(Ribbon, Runtime.Ribbons.Single())

        Dim tab = Ribbon.Tabs.Single()
        Assert.Equal("dalleTor", tab.Label)
        Assert.Equal({"計算", "図面操作", "Dxf出力"}, tab.Groups.Select(Function(g) g.Label))
        Dim controls = tab.Groups.SelectMany(Function(g) g.Items).ToList()
        ' Group items are flattened in group order, so this also checks the order within each
        ' group.
        Assert.Equal({"Button2D", "ButtonFx", "ButtonLines", "Separator1", "ButtonStReset", "DropDownColor", "ButtonFont",
                      "DropDownErase", "DropDownZoom", "Separator2", "DropDownMoveUD", "DropDownMoveLR", "ButtonDxf", "Label2"},
                     controls.Select(Function(c) c.Name))
        Dim images = controls.OfType(Of RibbonButton)().Select(Function(b) b.Image).Concat(
                     controls.OfType(Of RibbonDropDown)().Select(Function(d) d.Image)).ToList()
        ' The six buttons and five drop-downs give 11 images; the separators and the label have
        ' none.
        Assert.Equal(11, images.Count)
        Assert.All(images, Sub(i) Assert.NotNull(i))
    End Sub

End Class
