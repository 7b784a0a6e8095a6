' Answers the program's dialogs from the test process: a Windows Forms timer on the test's own
' thread finds the open dialog and closes it, as a user would.
Imports System.Reflection

Public Class Dialogs
    Implements IDisposable

    Private ReadOnly timer As New Timer() With {.Interval = 100}
    Private ReadOnly inputs As Queue(Of String)
    Private ReadOnly handled As New HashSet(Of Form)

    ''' <summary>The Dialogs answering now, if any.</summary>
    Public Shared Property Current As Dialogs

    ''' <summary>The texts of the message boxes shown, in order.</summary>
    Public ReadOnly Property Messages As New List(Of String)
    ''' <summary>The swatch clicked in a colour dialog, and its colour.</summary>
    Public Property Swatch As Integer = 3
    Public Property SwatchColor As Drawing.Color
    ''' <summary>The style and size chosen in a font dialog.</summary>
    Public Property FontStyle As String = "Bold Italic"
    Public Property FontSize As String = "12"

    ''' <summary>Each InputBox is answered with the next of these texts.</summary>
    Public Sub New(ParamArray inputTexts As String())
        inputs = New Queue(Of String)(inputTexts)
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
        Current = Me
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse handled.Contains(f) Then Continue For
            handled.Add(f)
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
            ElseIf f.Text = "Color" Then
                Dim swatches = f.Controls.Cast(Of Control)().First(Function(c) c.GetType().Name = "BaseColorControl")
                Dim chosen = swatches.Controls(Swatch)
                SwatchColor = CType(chosen.GetType().GetField("internalcolor", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(chosen), Drawing.Color)
                chosen.GetType().GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(chosen, {EventArgs.Empty})
            ElseIf f.Text = "Font" Then
                Dim lists = f.Controls.OfType(Of ListBox)().ToList()
                lists(0).SelectedItem = FontSize
                lists(1).SelectedItem = FontStyle
            Else
                f.Controls.OfType(Of TextBox)().First().Text = inputs.Dequeue()
            End If
            Dim ok = f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK")
            ok.PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
        Current = Nothing
    End Sub
End Class
