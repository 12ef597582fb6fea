Option Strict On
Option Explicit On

Partial Friend NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.OutlookAddIn

    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Outlook.Factory)
        MyBase.New()
        Globals.Factory = factory
    End Sub

    Protected Overrides Sub OnStartup()
        Globals.ThisAddIn = Me
        MyBase.OnStartup()
    End Sub

    ''' <summary>
    ''' This add-in declares no form regions, so every collection is empty.
    ''' </summary>
    Friend Function GetFormRegions() As Global.System.Collections.Generic.IList(Of Global.Microsoft.Office.Tools.Outlook.IFormRegion)
        Return New Global.System.Collections.Generic.List(Of Global.Microsoft.Office.Tools.Outlook.IFormRegion)()
    End Function

    Friend Function GetFormRegions(ByVal window As Object, ByVal type As Global.System.Type) As Global.Microsoft.Office.Tools.Outlook.FormRegionCollectionBase
        Return CType(Global.System.Activator.CreateInstance(type, GetFormRegions()), Global.Microsoft.Office.Tools.Outlook.FormRegionCollectionBase)
    End Function

End Class
