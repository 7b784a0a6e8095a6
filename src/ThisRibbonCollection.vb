' Gives typed access to the project's ribbons. Ribbon1 looks up its instance through the base
' collection, which is built from the RibbonFactory passed to the constructor.
Option Strict On
Option Explicit On

Imports Microsoft.Office.Tools.Ribbon
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Resources
Imports System

<System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
 System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits RibbonCollectionBase

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend ReadOnly Property Ribbon1() As Ribbon1
        Get
            ' The instance is fetched by type from the base collection on each call, so no field
            ' is kept here.
            Return Me.GetRibbon(Of Ribbon1)()
        End Get
    End Property

    Friend Sub New(ByVal factory As RibbonFactory)
        MyBase.New(factory)
    End Sub
End Class
