' Stand-in for the VSTO runtime's start (Microsoft.VisualStudio.Tools.Applications.Runtime): it
' makes the host items in StartupObject order, initializes them, builds the ribbons that the
' workbook hands over and raises their Load. The VSTO runtime cannot run here; see the README.
Imports System.Reflection
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute

        Public ReadOnly Property Index As Integer

        Public Sub New(startupIndex As Integer)
            Index = startupIndex
        End Sub
    End Class

    Public NotInheritable Class CustomizationHost
        Private ReadOnly HostItems As New List(Of HostItemBase)

        ''' <summary>The ribbons built, in the order the workbook handed them over.</summary>
        Public ReadOnly Property Ribbons As New List(Of RibbonBase)

        Private Sub New()
        End Sub

        ''' <summary>Starts the customization in the assembly on the open workbook.</summary>
        Public Shared Function Start(customization As Assembly, workbook As Excel.Workbook) As CustomizationHost
            Dim host As New CustomizationHost()
            Dim factory As New Factory(workbook)
            Dim startupTypes = From t In customization.GetTypes()
                               Let a = t.GetCustomAttribute(Of StartupObjectAttribute)()
                               Where a IsNot Nothing
                               Order By a.Index
                               Select t
            For Each t In startupTypes
                host.HostItems.Add(CType(Activator.CreateInstance(t, factory, CType(Nothing, IServiceProvider)), HostItemBase))
            Next
            For Each item In host.HostItems
                item.RunInitialize()
            Next
            For Each book In host.HostItems.OfType(Of WorkbookBase)()
                host.Ribbons.AddRange(book.RunCreateRibbonObjects().Cast(Of RibbonBase)())
            Next
            For Each item In host.HostItems
                item.RunFinish()
            Next
            For Each ribbon In host.Ribbons
                ribbon.RaiseLoad()
            Next
            Return host
        End Function
    End Class

End Namespace
