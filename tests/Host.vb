' The one started workbook that all tests share (the Globals setters allow one start per
' process), and the ways a test reaches the customization: its ribbon, its sheets, and the
' private parts of Ribbon1 behind the licence check, by reflection.
Imports System.IO
Imports System.Reflection
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Host

    Private ReadOnly Started As New Lazy(Of CustomizationHost)(AddressOf Start)
    Private book As Workbook
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Private Function Start() As CustomizationHost
        Dim copy = Path.Combine(Path.GetTempPath(), "dalleTor-tests-" & Guid.NewGuid().ToString("N") & ".xlsx")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dalleTor.xlsx"), copy)
        book = Workbook.Open(copy)
        Return CustomizationHost.Start(GetType(Ribbon1).Assembly, book)
    End Function

    Public ReadOnly Property Runtime As CustomizationHost
        Get
            Return Started.Value
        End Get
    End Property

    ''' <summary>Globals.Ribbons.Ribbon1, as the program reaches its ribbon.</summary>
    Public ReadOnly Property Ribbon As Ribbon1
        Get
            Dim ribbons = GlobalsMember("Ribbons")
            Return CType(ribbons.GetType().GetProperty("Ribbon1", Flags).GetValue(ribbons), Ribbon1)
        End Get
    End Property

    Public Function GlobalsMember(name As String) As Object
        Dim unused = Runtime
        Return GetType(Ribbon1).Assembly.GetType("dalleTor.Globals").GetProperty(name, Flags).GetValue(Nothing)
    End Function

    ''' <summary>Activates the sheet after clearing its cells and shapes.</summary>
    Public Function CleanSheet(name As String) As Worksheet
        Dim unused = Runtime
        Dim sheet = book.Worksheets(name)
        sheet.Activate()
        For Each shape As Shape In sheet.Shapes
            shape.Delete()
        Next
        If sheet.UsedRange IsNot Nothing Then
            For Each cell As Range In sheet.UsedRange
                cell.Value = Nothing
                cell.Font.Color = 0
            Next
        End If
        Return sheet
    End Function

    ''' <summary>Types each "A1=value" into the sheet.</summary>
    Public Sub Type(sheet As Worksheet, ParamArray cells As String())
        For Each c In cells
            Dim parts = c.Split({"="c}, 2)
            sheet.Range(parts(0)).Value = parts(1)
        Next
    End Sub

    Public Function Cell(sheet As Worksheet, address As String) As Object
        Return sheet.Range(address).Value
    End Function

    ''' <summary>Calls a private Sub of the ribbon, e.g. IniSet_2D.</summary>
    Public Sub Invoke(name As String, ParamArray args As Object())
        Dim method = GetType(Ribbon1).GetMethod(name, Flags)
        Answered(Sub()
                     Try
                         method.Invoke(Ribbon, args)
                     Catch ex As TargetInvocationException
                         Throw ex.InnerException
                     End Try
                 End Sub)
    End Sub

    ''' <summary>The user clicks the ribbon button.</summary>
    Public Sub Click(name As String)
        Answered(Sub() CType(Control(name), RibbonButton).PerformClick())
    End Sub

    ''' <summary>The user chooses the item of the ribbon drop-down.</summary>
    Public Sub Choose(name As String, item As String)
        Answered(Sub() CType(Control(name), RibbonDropDown).PerformSelect(item))
    End Sub

    ''' <summary>Runs the action; outside a test's own Dialogs, a message box fails the test
    ''' instead of waiting for a user.</summary>
    Private Sub Answered(action As Action)
        If Dialogs.Current IsNot Nothing Then
            action()
            Return
        End If
        Using answers As New Dialogs()
            action()
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    Public Function Field(name As String) As Object
        Return GetType(Ribbon1).GetField(name, Flags).GetValue(Ribbon)
    End Function

    Public Function Control(name As String) As RibbonControl
        Return CType(GetType(Ribbon1).GetProperty(name, Flags).GetValue(Ribbon), RibbonControl)
    End Function

    Public Function Shapes(sheet As Worksheet) As List(Of Shape)
        Return sheet.Shapes.Cast(Of Shape)().ToList()
    End Function

    Public Function Texts(sheet As Worksheet) As List(Of String)
        Return Shapes(sheet).Where(Function(s) s.Name.StartsWith("TextBox")).Select(Function(s) s.TextFrame.Characters().Caption).ToList()
    End Function

End Module
