' Stand-in for the VSTO ribbon (Microsoft.Office.Tools.Ribbon): the controls the customization
' builds, with their Click and SelectionChanged events, which the host raises through
' PerformClick and PerformSelect. Office cannot run here; see the README.
Imports System.ComponentModel
Imports System.Drawing

Namespace Microsoft.Office.Tools.Ribbon

    Public Delegate Sub RibbonControlEventHandler(sender As Object, e As RibbonControlEventArgs)
    Public Delegate Sub RibbonUIEventHandler(sender As Object, e As RibbonUIEventArgs)

    ''' <summary>
    ''' Unlike VSTO's RibbonControlEventArgs, this carries no Control or Ribbon, so a handler can
    ''' tell the control only by sender.
    ''' </summary>
    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Enum RibbonControlIdType
        Office = 1
    End Enum

    Public Class RibbonControlId
        Public Property ControlIdType As RibbonControlIdType
    End Class

    Public Interface IRibbonExtension
    End Interface

    ''' <summary>Makes the ribbon controls and keeps the ribbons built on it.</summary>
    Public Class RibbonFactory
        Friend ReadOnly Ribbons As New List(Of RibbonBase)

        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab()
        End Function

        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup()
        End Function

        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton()
        End Function

        Public Function CreateRibbonDropDown() As RibbonDropDown
            Return New RibbonDropDown()
        End Function

        Public Function CreateRibbonDropDownItem() As RibbonDropDownItem
            Return New RibbonDropDownItem()
        End Function

        Public Function CreateRibbonSeparator() As RibbonSeparator
            Return New RibbonSeparator()
        End Function

        Public Function CreateRibbonLabel() As RibbonLabel
            Return New RibbonLabel()
        End Function
    End Class

    Public MustInherit Class RibbonBase
        Inherits Component
        Implements IRibbonExtension

        Public ReadOnly Property Factory As RibbonFactory
        Public Property Name As String
        Public Property RibbonType As String
        Public ReadOnly Property Tabs As IList(Of RibbonTab) = New List(Of RibbonTab)

        Public Event Load As RibbonUIEventHandler

        Protected Sub New(ribbonFactory As RibbonFactory)
            Factory = ribbonFactory
            ribbonFactory.Ribbons.Add(Me)
        End Sub

        Friend Sub RaiseLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs())
        End Sub
    End Class

    Public MustInherit Class RibbonComponent
        Public Property Name As String
        Public Property Label As String
    End Class

    Public MustInherit Class RibbonControl
        Inherits RibbonComponent
    End Class

    Public Class RibbonTab
        Inherits RibbonComponent

        Public ReadOnly Property ControlId As New RibbonControlId()
        Public ReadOnly Property Groups As IList(Of RibbonGroup) = New List(Of RibbonGroup)

        ''' <summary>
        ''' Empty in this stub, unlike VSTO, where these suspend and resume the tab's layout; the
        ''' calls have no effect here.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonGroup
        Inherits RibbonComponent

        Public ReadOnly Property Items As IList(Of RibbonControl) = New List(Of RibbonControl)

        ''' <summary>
        ''' Empty here, as on RibbonTab.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonButton
        Inherits RibbonControl

        Public Property Image As Image
        Public Property ShowImage As Boolean

        Public Event Click As RibbonControlEventHandler

        ''' <summary>The user clicks the button.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs())
        End Sub
    End Class

    Public Class RibbonDropDown
        Inherits RibbonControl

        Public Property Image As Image
        Public Property ShowImage As Boolean
        Public ReadOnly Property Items As IList(Of RibbonDropDownItem) = New List(Of RibbonDropDownItem)
        Public Property SelectedItem As RibbonDropDownItem

        Public Event SelectionChanged As RibbonControlEventHandler

        ''' <summary>The user chooses the item with this label; as in Office, SelectionChanged is
        ''' raised only when the choice differs from the one selected.</summary>
        Public Sub PerformSelect(label As String)
            Dim item = Items.First(Function(i) i.Label = label)
            If item Is SelectedItem Then Return
            SelectedItem = item
            RaiseEvent SelectionChanged(Me, New RibbonControlEventArgs())
        End Sub
    End Class

    Public Class RibbonDropDownItem
        Inherits RibbonComponent
    End Class

    Public Class RibbonSeparator
        Inherits RibbonControl
    End Class

    Public Class RibbonLabel
        Inherits RibbonControl
    End Class

    ''' <summary>The ribbons of the customization, found on the ribbon factory.</summary>
    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly ribbonFactory As RibbonFactory

        Protected Sub New(factory As RibbonFactory)
            ribbonFactory = factory
        End Sub

        Protected Function GetRibbon(Of T As RibbonBase)() As T
            Return ribbonFactory.Ribbons.OfType(Of T)().FirstOrDefault()
        End Function
    End Class

End Namespace
