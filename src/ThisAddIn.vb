Partial Class ThisAddIn

    ''' <summary>
    ''' Each ribbon request gets a new Ribbon1, which supplies the XML and the callbacks.
    ''' </summary>
    Protected Overrides Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
        Return New Ribbon1()
    End Function

End Class
