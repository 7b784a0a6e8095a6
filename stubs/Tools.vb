' Stand-in for the VSTO Excel host items (Microsoft.Office.Tools.Excel): the factory and the base
' classes of ThisWorkbook and the sheets, bound to the stand-in workbook. The VSTO runtime cannot
' run here; see the README.
Imports Microsoft.Office.Tools.Ribbon
Imports XlInterop = Microsoft.Office.Interop.Excel

Namespace Microsoft.Office.Tools.Excel

    Public Class Factory
        Friend ReadOnly Workbook As XlInterop.Workbook
        Private ReadOnly ribbonFactory As New RibbonFactory()

        Friend Sub New(book As XlInterop.Workbook)
            Workbook = book
        End Sub

        Public Function GetRibbonFactory() As RibbonFactory
            Return ribbonFactory
        End Function
    End Class

    ''' <summary>What the workbook and its sheets share: the start steps the runtime calls.</summary>
    Public MustInherit Class HostItemBase
        Friend ReadOnly HostFactory As Factory
        Friend ReadOnly Cookie As String

        ''' <summary>The data cache host; there is none here.</summary>
        Public ReadOnly Property DataHost As Object = Nothing

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Protected Sub New(factory As Factory, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            HostFactory = factory
            Cookie = primaryCookie
        End Sub

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Sub BeginInit()
        End Sub

        Protected Sub EndInit()
        End Sub

        Friend Sub RunInitialize()
            Initialize()
        End Sub

        Friend Sub RunFinish()
            InitializeDataBindings()
            FinishInitialization()
        End Sub
    End Class

    Public MustInherit Class WorkbookBase
        Inherits HostItemBase

        Protected Sub New(factory As Factory, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            MyBase.New(factory, serviceProvider, primaryCookie, identifier)
        End Sub

        Public ReadOnly Property Application As XlInterop.Application
            Get
                Return HostFactory.Workbook.Application
            End Get
        End Property

        ''' <summary>The ribbons this workbook hands to the runtime.</summary>
        Protected Overridable Function CreateRibbonObjects() As IRibbonExtension()
            Return New IRibbonExtension() {}
        End Function

        Friend Function RunCreateRibbonObjects() As IRibbonExtension()
            Return CreateRibbonObjects()
        End Function
    End Class

    Public MustInherit Class WorksheetBase
        Inherits HostItemBase

        Protected Sub New(factory As Factory, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            MyBase.New(factory, serviceProvider, primaryCookie, identifier)
        End Sub

        ''' <summary>The cookie SheetN binds the Nth sheet of the workbook.</summary>
        Friend ReadOnly Property InnerObject As XlInterop.Worksheet
            Get
                Return HostFactory.Workbook.Worksheets(CInt(Cookie.Substring("Sheet".Length)))
            End Get
        End Property

        Public Sub [Select]()
            InnerObject.Activate()
        End Sub
    End Class

End Namespace
