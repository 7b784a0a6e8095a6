''' <summary>
''' Connects the workbook itself to the VSTO runtime. The constructor passes the factory and service
''' provider to WorkbookBase and also keeps the factory in Globals.Factory. Initialize, after the
''' base setup, stores the instance in Globals.ThisWorkbook. CreateRibbonObjects hands the runtime a
''' one-element array holding a new Ribbon1.
''' </summary>
<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(0)> _
Public NotInheritable Class ThisWorkbook
    Inherits Global.Microsoft.Office.Tools.Excel.WorkbookBase

    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As Global.System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "ThisWorkbook", "ThisWorkbook")
        Globals.Factory = factory
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.ThisWorkbook = Me
    End Sub

    Protected Overrides Function CreateRibbonObjects() As Global.Microsoft.Office.Tools.Ribbon.IRibbonExtension()
        Return New Global.Microsoft.Office.Tools.Ribbon.IRibbonExtension() {New Ribbon1()}
    End Function

End Class
