''' <summary>
''' Connects the workbook's Sheet5 worksheet to the VSTO runtime: the constructor passes the factory
''' and service provider to WorksheetBase, and Initialize, after the base setup, stores the instance
''' in Globals.Sheet5.
''' </summary>
<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(5)> _
Public NotInheritable Class Sheet5
    Inherits Global.Microsoft.Office.Tools.Excel.WorksheetBase

    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As Global.System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "Sheet5", "Sheet5")
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.Sheet5 = Me
    End Sub

End Class
