' Stand-in for the VSTO runtime: the add-in's base class, its factories and collections, and the
' loader that creates ThisAddIn as VSTO does. Nothing of Office runs behind it.
Imports System.Collections.Generic
Imports System.Reflection

Namespace Microsoft.Office.Tools

    Public MustInherit Class OutlookAddIn

        ''' <summary>
        ''' Loads the add-in as the VSTO runtime does: the type named ThisAddIn, created with a
        ''' Factory, then started.
        ''' </summary>
        Public Shared Function Load(ByVal addInAssembly As Assembly) As OutlookAddIn
            For Each type As Type In addInAssembly.GetTypes()
                If type.Name = "ThisAddIn" Then
                    Dim addIn As OutlookAddIn = CType(Activator.CreateInstance(type, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Object() {New Outlook.Factory()}, Nothing), OutlookAddIn)
                    addIn.OnStartup()
                    Return addIn
                End If
            Next
            Throw New TypeLoadException("No ThisAddIn in " & addInAssembly.FullName)
        End Function

        ''' <summary>Office's request for the add-in's ribbon, which VSTO hands on.</summary>
        Public Function RequestRibbon() As Core.IRibbonExtensibility
            Return CreateRibbonExtensibilityObject()
        End Function

        Protected Overridable Function CreateRibbonExtensibilityObject() As Core.IRibbonExtensibility
            Return Nothing
        End Function

        Protected Overridable Sub OnStartup()
        End Sub

    End Class

End Namespace

Namespace Microsoft.Office.Tools.Outlook

    Public Class Factory
        Public Function GetRibbonFactory() As Ribbon.RibbonFactory
            Return New Ribbon.RibbonFactory()
        End Function
    End Class

    Public Interface IFormRegion
    End Interface

    ''' <summary>The form regions of the add-in or of one window.</summary>
    Public MustInherit Class FormRegionCollectionBase
        Private ReadOnly regions As IList(Of IFormRegion)

        Protected Sub New(ByVal list As IList(Of IFormRegion))
            regions = list
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Ribbon

    Public Class RibbonFactory
    End Class

    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly factory As RibbonFactory

        Protected Sub New(ByVal factory As RibbonFactory)
            Me.factory = factory
        End Sub

        ''' <summary>The designer ribbons of one window: a new collection of the same type.</summary>
        Protected Function GetRibbonContextCollection(Of T)(ByVal context As Object) As T
            Return CType(Activator.CreateInstance(GetType(T), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Object() {factory}, Nothing), T)
        End Function
    End Class

End Namespace
