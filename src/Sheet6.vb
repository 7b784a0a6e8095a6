''' <summary>
''' Connects the workbook's Sheet6 worksheet to the VSTO runtime: the constructor passes the factory
''' and service provider to WorksheetBase, and Initialize, after the base setup, stores the instance
''' in Globals.Sheet6.
''' </summary>
<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(6)> _
Public NotInheritable Class Sheet6
    Inherits Global.Microsoft.Office.Tools.Excel.WorksheetBase

    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Excel.Factory, ByVal serviceProvider As Global.System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "Sheet6", "Sheet6")
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Globals.Sheet6 = Me
    End Sub

End Class
