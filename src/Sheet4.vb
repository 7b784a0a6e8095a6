''' <summary>
''' Connects the workbook's Sheet4 worksheet to the VSTO runtime: the constructor passes the factory
''' and service provider to WorksheetBase, and Initialize, after the base setup, stores the instance
''' in Globals.Sheet4.
''' </summary>
<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(4)> _
Public NotInheritable Class Sheet4
    Inherits Global.Microsoft.Office.Tools.Excel.WorksheetBase

    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As Global.System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "Sheet4", "Sheet4")
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.Sheet4 = Me
    End Sub

End Class
