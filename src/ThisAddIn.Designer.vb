Option Strict On
Option Explicit On

Partial Friend NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.OutlookAddIn

End Class
