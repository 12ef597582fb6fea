Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports System.Xml.Linq
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Tools
Imports MyPhoneExplorer_AddIn
Imports Xunit

''' <summary>
''' These helpers are shared by both test classes; PhoneTests also builds its controls and contacts
''' with Control and Contact.
''' </summary>
Public Module Host
    ''' <summary>The add-in, loaded once as Outlook loads it: Globals take one ThisAddIn only.</summary>
    Public ReadOnly Ribbon As IRibbonExtensibility = OutlookAddIn.Load(GetType(Ribbon1).Assembly).RequestRibbon()

    ''' <summary>A control as Outlook shows it for the given selected items.</summary>
    Public Function Control(ByVal id As String, ByVal ParamArray items As Object()) As IRibbonControl
        ' The context is always a Selection, and it is empty when no items are given, so even tab
        ' controls such as groupSync are tested with a Selection.
        Return New RibbonControl(id, New Selection(items))
    End Function

    ''' <summary>
    ''' Each 'Name=Value' pair is set by late-bound property name. A value is cut at its next '=',
    ''' and a name that ContactItem lacks makes CallByName throw.
    ''' </summary>
    Public Function Contact(ByVal fields As String) As ContactItem
        Dim item As New ContactItem()
        For Each field As String In fields.Split(";"c)
            CallByName(item, field.Split("="c)(0), CallType.Let, field.Split("="c)(1))
        Next
        Return item
    End Function

    ''' <summary>
    ''' The onLoad callback runs first, as Outlook runs it before asking for labels; the label tests
    ''' build their ribbon through this.
    ''' </summary>
    Public Function LoadedRibbon() As Ribbon1
        Dim ribbon As New Ribbon1()
        ribbon.Ribbon_Load(New RibbonUI())
        Return ribbon
    End Function
End Module

Public Class RibbonTests

    <Fact>
    Public Sub LoadGivesTheXmlWithEveryControlAndItsCallbacks()
        Dim xml As XDocument = XDocument.Parse(Ribbon.GetCustomUI("Microsoft.Outlook.Explorer"))
        ' Assert.Equal compares in order, so the ids must appear in exactly this document order.
        Dim ids = xml.Descendants().Select(Function(e) CStr(e.Attribute("id"))).Where(Function(id) id IsNot Nothing)
        Assert.Equal({"groupSync", "btnSyncMulti", "btnSyncPb", "btnSyncOrg", "idxDial", "idxDialHome", "idxDialMobile",
                      "idxDialBusiness", "idxDialFax", "idxDialOther", "idxSend", "idxSendMulti"}, ids)
        ' Every callback name in the XML must be a public instance method of Ribbon1, because the
        ' callbacks are found by name at run time.
        Dim callbacks = xml.Descendants().Attributes().Where(Function(a) {"onLoad", "loadImage", "getLabel", "getVisible", "onAction"}.Contains(a.Name.LocalName))
        For Each callback As XAttribute In callbacks
            Assert.NotNull(GetType(Ribbon1).GetMethod(callback.Value, BindingFlags.Public Or BindingFlags.Instance))
        Next
        ' Calling onLoad late-bound on the add-in, loaded the way Outlook loads it, checks that
        ' the named method accepts a RibbonUI.
        CallByName(Ribbon, xml.Root.Attribute("onLoad").Value, CallType.Method, New RibbonUI())
    End Sub

    <Fact>
    Public Sub LabelsComeFromTheGermanFile()
        ' pLng reads CurrentUICulture, so this makes it open Lang\de.lng. The culture stays set on
        ' this thread after the test.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("de")
        Dim ribbon As Ribbon1 = LoadedRibbon()
        Assert.Equal("Synchronisation", ribbon.ribbonButtonGetLabel(Control("groupSync")))
        Assert.Equal("MultiSync starten", ribbon.ribbonButtonGetLabel(Control("btnSyncMulti")))
        Assert.Equal("Telefonbuch synchronisieren", ribbon.ribbonButtonGetLabel(Control("btnSyncPb")))
        Assert.Equal("&SMS schreiben", ribbon.ribbonButtonGetLabel(Control("idxSendMulti")))
        Assert.Equal("&Anrufen", ribbon.ribbonButtonGetLabel(Control("idxDial")))
        Dim anna As ContactItem = Contact("Home2TelephoneNumber=030 2222;MobileTelephoneNumber=0171 1111")
        ' The home label shows the second home number here because HomeTelephoneNumber is empty.
        Assert.Equal("Privat [030 2222]", ribbon.ribbonButtonGetLabel(Control("idxDialHome", anna)))
        Assert.Equal("Mobil [0171 1111]", ribbon.ribbonButtonGetLabel(Control("idxDialMobile", anna)))
        ' With two contacts selected, the label drops the bracketed number.
        Assert.Equal("Mobil", ribbon.ribbonButtonGetLabel(Control("idxDialMobile", anna, anna)))
    End Sub

    <Fact>
    Public Sub LabelsFallBackToTheDefaultsWithoutALanguageFile()
        ' No Lang\fr.lng is expected, so pLng returns the default passed to it for each key.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("fr")
        Dim ribbon As Ribbon1 = LoadedRibbon()
        Assert.Equal("Run MultiSync", ribbon.ribbonButtonGetLabel(Control("btnSyncMulti")))
        Assert.Equal("Write &SMS", ribbon.ribbonButtonGetLabel(Control("idxSend")))
        ' With both home numbers filled, the first one wins.
        Assert.Equal("Home [030 1]", ribbon.ribbonButtonGetLabel(Control("idxDialHome", Contact("HomeTelephoneNumber=030 1;Home2TelephoneNumber=030 2"))))
    End Sub

    <Fact>
    Public Sub DialButtonsShowOnlyForFilledFieldsOfOneContact()
        Dim ribbon As New Ribbon1()
        ' Only filled fields show their dial button: the fax number makes idxDialFax visible and
        ' the empty home field hides idxDialHome. Two contacts or a mail item hide the buttons.
        Dim anna As ContactItem = Contact("MobileTelephoneNumber=0171 1111;HomeFaxNumber=030 9")
        Assert.True(ribbon.ribbonButtonIsVisible(Control("idxDialMobile", anna)))
        Assert.True(ribbon.ribbonButtonIsVisible(Control("idxDialFax", anna)))
        Assert.False(ribbon.ribbonButtonIsVisible(Control("idxDialHome", anna)))
        Assert.False(ribbon.ribbonButtonIsVisible(Control("idxDialMobile", anna, anna)))
        Assert.False(ribbon.ribbonButtonIsVisible(Control("idxDialMobile", New MailItem())))
    End Sub

    <Fact>
    Public Sub SendMultiShowsWhenAnySelectedItemIsAContact()
        Dim ribbon As New Ribbon1()
        ' One contact among the items is enough, even a new one whose mobile number is empty.
        Assert.True(ribbon.ribbonButtonIsVisible(Control("idxSendMulti", New MailItem(), New ContactItem())))
        Assert.False(ribbon.ribbonButtonIsVisible(Control("idxSendMulti", New MailItem(), New MailItem())))
    End Sub

    <Fact>
    Public Sub ImagesAre48PixelPictures()
        Dim ribbon As New Ribbon1()
        Dim picture As stdole.IPictureDisp = ribbon.ribbonGetImage("SYNC")
        ' 48 px × 2540 \ 96 gives 1270 HIMETRIC units each way; Type 1 is the bitmap picture type.
        Assert.Equal(1270, picture.Width)
        Assert.Equal(1270, picture.Height)
        Assert.Equal(1S, picture.Type)
        ' An image name with no matching resource gives Nothing rather than an exception.
        Assert.Null(ribbon.ribbonGetImage("UNKNOWN"))
    End Sub

End Class
