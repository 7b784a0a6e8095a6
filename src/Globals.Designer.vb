Option Strict On
Option Explicit On


<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
Friend NotInheritable Class Globals

    Private Shared _Sheet1 As Sheet1
    Private Shared _Sheet2 As Sheet2
    Private Shared _Sheet3 As Sheet3
    Private Shared _Sheet4 As Sheet4
    Private Shared _Sheet5 As Sheet5
    Private Shared _Sheet6 As Sheet6
    Private Shared _Sheet7 As Sheet7
    Private Shared _factory As Microsoft.Office.Tools.Excel.Factory
    Private Shared _ThisRibbonCollection As dalleTor.ThisRibbonCollection

    Friend Shared Property Sheet1() As Sheet1
        Get
            Return _Sheet1
        End Get
        Set(ByVal value As Sheet1)
            If _Sheet1 Is Nothing Then
                _Sheet1 = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Sheet2() As Sheet2
        Get
            Return _Sheet2
        End Get
        Set(ByVal value As Sheet2)
            If _Sheet2 Is Nothing Then
                _Sheet2 = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Sheet3() As Sheet3
        Get
            Return _Sheet3
        End Get
        Set(ByVal value As Sheet3)
            If _Sheet3 Is Nothing Then
                _Sheet3 = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Sheet4() As Sheet4
        Get
            Return _Sheet4
        End Get
        Set(ByVal value As Sheet4)
            If _Sheet4 Is Nothing Then
                _Sheet4 = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Sheet5() As Sheet5
        Get
            Return _Sheet5
        End Get
        Set(ByVal value As Sheet5)
            If _Sheet5 Is Nothing Then
                _Sheet5 = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Sheet6() As Sheet6
        Get
            Return _Sheet6
        End Get
        Set(ByVal value As Sheet6)
            If _Sheet6 Is Nothing Then
                _Sheet6 = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Sheet7() As Sheet7
        Get
            Return _Sheet7
        End Get
        Set(ByVal value As Sheet7)
            If _Sheet7 Is Nothing Then
                _Sheet7 = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

    Private Sub New()
    End Sub

    Friend Shared Property ThisWorkbook() As ThisWorkbook
    Friend Shared Property Factory() As Microsoft.Office.Tools.Excel.Factory
        Get
            Return _factory
        End Get
        Set(ByVal value As Microsoft.Office.Tools.Excel.Factory)
            If _factory Is Nothing Then
                _factory = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared ReadOnly Property Ribbons() As dalleTor.ThisRibbonCollection
        Get
            If _ThisRibbonCollection Is Nothing Then
                _ThisRibbonCollection = New dalleTor.ThisRibbonCollection(_factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property
End Class
