' Gives the add-in shared access points: one ThisAddIn instance and one Outlook Factory, each of
' which can be set only once, plus ribbon and form-region collections built lazily from them.
' Factory must be set before Ribbons is first read, and ThisAddIn before FormRegions, because
' those getters dereference the fields. ThisRibbonCollection and ThisFormRegionCollection add
' indexers that narrow results to one Explorer or Inspector window. The per-window form-region
' lookups return a WindowFormRegionCollection.
Option Strict On
Option Explicit On

Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Office = Microsoft.Office.Core

<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "15.0.0.0")> _
Partial Friend NotInheritable Class Globals

    ''' <summary>
    ''' Set once through the ThisAddIn property. FormRegions and the ThisFormRegionCollection
    ''' indexers read it.
    ''' </summary>
    Private Shared _ThisAddIn As ThisAddIn

    ''' <summary>
    ''' Source of the ribbon factory that is used when Ribbons is first built.
    ''' </summary>
    Private Shared _factory As Global.Microsoft.Office.Tools.Outlook.Factory

    ''' <summary>
    ''' Created on the first read of Ribbons and reused after that.
    ''' </summary>
    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    ''' <summary>
    ''' Created on the first read of FormRegions and reused after that.
    ''' </summary>
    Private Shared _ThisFormRegionCollection As ThisFormRegionCollection

    ''' <summary>
    ''' The constructor is private, so the class is used only through its shared members.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    Friend Shared Property ThisAddIn() As ThisAddIn
        Get
            Return _ThisAddIn
        End Get
        Set(ByVal value As ThisAddIn)
            ' Write-once rule: the first non-Nothing value stays, and any later assignment throws
            ' NotSupportedException. Assigning Nothing while the field is unset leaves it unset,
            ' so a real value can still be assigned later.
            If _ThisAddIn Is Nothing Then
                _ThisAddIn = value
            Else
                Throw New System.NotSupportedException
            End If
        End Set
    End Property

    Friend Shared Property Factory() As Global.Microsoft.Office.Tools.Outlook.Factory
        Get
            Return _factory
        End Get
        Set(ByVal value As Global.Microsoft.Office.Tools.Outlook.Factory)
            ' Follows the same write-once rule as ThisAddIn.
            If _factory Is Nothing Then
                _factory = value
            Else
                Throw New System.NotSupportedException
            End If
        End Set
    End Property

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            If (_ThisRibbonCollection Is Nothing) Then
                ' If Factory was never set, _factory is Nothing and this call throws
                ' NullReferenceException.
                _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property

    Friend Shared ReadOnly Property FormRegions() As ThisFormRegionCollection
        Get
            If (_ThisFormRegionCollection Is Nothing) Then
                ' Goes through the ThisAddIn property, so the add-in must already be assigned or
                ' this call fails on Nothing.
                _ThisFormRegionCollection = New ThisFormRegionCollection(ThisAddIn.GetFormRegions())
            End If
            Return _ThisFormRegionCollection
        End Get
    End Property

End Class

<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "15.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Global.Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    Friend Sub New(ByVal factory As Global.Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub

    ''' <summary>
    ''' Returns the ribbons tied to one Inspector window, resolved by the base class's
    ''' GetRibbonContextCollection.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal inspector As Outlook.Inspector) As ThisRibbonCollection
        Get
            Return MyBase.GetRibbonContextCollection(Of ThisRibbonCollection)(inspector)
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as the Inspector overload, but for an Explorer window.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal explorer As Outlook.Explorer) As ThisRibbonCollection
        Get
            Return MyBase.GetRibbonContextCollection(Of ThisRibbonCollection)(explorer)
        End Get
    End Property

End Class

<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class ThisFormRegionCollection
    Inherits Global.Microsoft.Office.Tools.Outlook.FormRegionCollectionBase

    Public Sub New(ByVal list As Global.System.Collections.Generic.IList(Of Global.Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub

    ''' <summary>
    ''' Does not use the list this collection was built from. It asks the add-in for the form
    ''' regions of the given Explorer, requests a WindowFormRegionCollection, and casts the result
    ''' back to that type.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal explorer As Outlook.Explorer) As WindowFormRegionCollection
        Get
            Return CType(Globals.ThisAddIn.GetFormRegions(explorer, GetType(WindowFormRegionCollection)), WindowFormRegionCollection)
        End Get
    End Property

    ''' <summary>
    ''' Same per-window lookup as the Explorer overload, but for an Inspector.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal inspector As Outlook.Inspector) As WindowFormRegionCollection
        Get
            Return CType(Globals.ThisAddIn.GetFormRegions(inspector, GetType(WindowFormRegionCollection)), WindowFormRegionCollection)
        End Get
    End Property

End Class

''' <summary>
''' Per-window form-region list returned by the ThisFormRegionCollection indexers. It only passes
''' its list on to the base class.
''' </summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class WindowFormRegionCollection
    Inherits Global.Microsoft.Office.Tools.Outlook.FormRegionCollectionBase

    Public Sub New(ByVal list As Global.System.Collections.Generic.IList(Of Global.Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub

End Class
