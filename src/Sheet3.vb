''' <summary>
''' Connects the workbook's Sheet3 worksheet to the VSTO runtime: the constructor passes the factory
''' and service provider to WorksheetBase, and Initialize, after the base setup, stores the instance
''' in Globals.Sheet3.
''' </summary>
<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(3)> _
Public NotInheritable Class Sheet3
    Inherits Global.Microsoft.Office.Tools.Excel.WorksheetBase

    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As Global.System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "Sheet3", "Sheet3")
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.Sheet3 = Me
    End Sub

End Class
