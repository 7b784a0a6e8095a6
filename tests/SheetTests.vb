Imports System.IO
Imports Microsoft.Office.Interop.Excel

''' <summary>What the user starts from the ribbon: the reset button and the licence check in front
''' of every computing job.</summary>
Public Class SheetTests

    ''' <summary>
    ''' The folder is new and empty; tests give it to Dialogs as an InputBox answer, so the licence
    ''' lookup finds nothing there.
    ''' </summary>
    Friend Shared Function EmptyFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "dalleTor-empty-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Each used cell becomes "address=value", which lets a test compare the whole sheet before and
    ''' after a job.
    ''' </summary>
    Friend Shared Function Snapshot(sheet As Worksheet) As List(Of String)
        Return sheet.UsedRange.Cast(Of Range)().Select(Function(c) c.Address & "=" & CStr(c.Value)).ToList()
    End Function

    <Fact>
    Public Sub ResetButtonClearsTheDrawingAndTheErrorMarks()
        ' P2 lies on P1, so the line L1 is refused while drawing and its row is marked.
        Dim sheet = TwoDTests.Sheet2D("C42=0", "I49=C1", "I50=C1")
        Invoke("IniSet_2D")
        Invoke("Calc_2D")
        Assert.Equal("NG ", Cell(sheet, "O45"))
        Assert.NotEqual(0, sheet.Shapes.Count)

        ' Click goes through Host.Answered, so any message box during the reset fails the test.
        Click("ButtonStReset")

        Assert.Equal(0, sheet.Shapes.Count)
        ' The reset removes every NG mark, clears the message in P45 and sets the marked cells'
        ' font colour back to 0.
        Assert.DoesNotContain(Snapshot(sheet), Function(c) c.EndsWith("=NG "))
        Assert.Null(Cell(sheet, "P45"))
        Assert.Equal(0.0, sheet.Range("I45").Font.Color)
        Assert.Equal(0.0, sheet.Range("O45").Font.Color)
    End Sub

    <Fact>
    Public Sub ResetButtonAsksForACalculationSheet()
        ' Sheet5 is not a calculation sheet, so the reset only shows its message.
        Dim sheet = CleanSheet("Sheet5")
        Using answers As New Dialogs()
            Click("ButtonStReset")
            Assert.Equal({" 計算シート2D、計算シートFx　または　計算シートLines　シートを選択して下さい。 "}, answers.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub AJobAsksForItsOwnSheetBeforeTheLicence()
        Dim sheet = TwoDTests.Sheet2D()
        ' The Fx job's check of the active sheet comes first, so the queued folder is never taken
        ' and nothing is drawn on the 2D sheet.
        Using answers As New Dialogs(EmptyFolder())
            Click("ButtonFx")
            Assert.Equal({" 計算シートFx　シートを選択して下さい。 "}, answers.Messages)
        End Using
        Assert.Equal(0, sheet.Shapes.Count)
    End Sub

    <Fact>
    Public Sub WithoutALicenceFileTheJobDrawsNothingAndChangesNoCell()
        Dim sheet = TwoDTests.Sheet2D()
        Dim before = Snapshot(sheet)
        Using answers As New Dialogs(EmptyFolder())
            Click("Button2D")
            Assert.Single(answers.Messages)
            Assert.Contains("見つかりません", answers.Messages(0))
        End Using
        Assert.Equal(0, sheet.Shapes.Count)
        Assert.Equal(before, Snapshot(sheet))
        ' After the failed check iLicense is left non-zero.
        Assert.NotEqual(0, Field("iLicense"))
    End Sub

End Class
