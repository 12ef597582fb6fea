' Stand-in for Office's ribbon interfaces and Outlook's object model: plain classes, no COM and
' no Outlook behind them; only the members that the add-in and the Outlook stand-in call.

Namespace Microsoft.Office.Core

    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal ribbonID As String) As String
    End Interface

    ''' <summary>The ribbon that Office hands to the onLoad callback.</summary>
    Public Interface IRibbonUI
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Id As String
        ''' <summary>The window or Selection that the control is shown for.</summary>
        ReadOnly Property Context As Object
    End Interface

    Public Class RibbonUI
        Implements IRibbonUI
    End Class

    ''' <summary>What Office hands to the callbacks: a control of the ribbon XML and its context.</summary>
    Public Class RibbonControl
        Implements IRibbonControl

        Public Sub New(ByVal id As String, ByVal context As Object)
            Me.Id = id
            Me.Context = context
        End Sub

        Public ReadOnly Property Id As String Implements IRibbonControl.Id
        Public ReadOnly Property Context As Object Implements IRibbonControl.Context
    End Class

End Namespace

Namespace Microsoft.Office.Interop.Outlook

    Public Class ContactItem
        Public Property FullName As String = ""
        Public Property HomeTelephoneNumber As String = ""
        Public Property Home2TelephoneNumber As String = ""
        Public Property MobileTelephoneNumber As String = ""
        Public Property BusinessTelephoneNumber As String = ""
        Public Property Business2TelephoneNumber As String = ""
        Public Property BusinessFaxNumber As String = ""
        Public Property HomeFaxNumber As String = ""
        Public Property OtherTelephoneNumber As String = ""
    End Class

    ''' <summary>An Outlook item that is not a contact.</summary>
    Public Class MailItem
    End Class

    ''' <summary>The items selected in an Outlook window; Item counts from 1.</summary>
    Public Class Selection
        Private ReadOnly items As Object()

        Public Sub New(ByVal ParamArray items As Object())
            Me.items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return items.Length
            End Get
        End Property

        Public Function Item(ByVal index As Integer) As Object
            Return items(index - 1)
        End Function
    End Class

    ''' <summary>Outlook's main window, the context of the ribbon tab.</summary>
    Public Class Explorer
    End Class

    Public Class Inspector
    End Class

End Namespace
