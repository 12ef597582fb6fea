' Stand-in for Outlook, a console program: Outlook.exe <items file> [<item numbers> [<control id>]]
' It loads the add-in from its own folder as VSTO would, prints each control of the add-in's
' ribbon XML as Outlook shows it (the tab for the Explorer, the context menu that Outlook opens for
' the chosen items), and clicks the control given when it is shown.
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Xml.Linq
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Tools

Module Program

    Function Main(ByVal args As String()) As Integer
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: Outlook.exe <items file> [<item numbers, comma separated> [<control id>]]")
            Return 1
        End If
        Dim items As List(Of Object) = ReadItems(args(0))
        Dim chosen As Object() = If(args.Length > 1, args(1).Split(","c).Select(Function(n) items(CInt(n) - 1)).ToArray(), New Object() {})
        ' Here a single item that is not a contact gets no context menu, unlike Outlook, which
        ' opens a menu of that item's own type, such as ContextMenuMailItem.
        Dim menu As String = If(chosen.Length > 1, "ContextMenuMultipleItems", If(chosen.Length = 1 AndAlso TypeOf chosen(0) Is ContactItem, "ContextMenuContactItem", Nothing))
        Dim selection As New Selection(chosen)

        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim ribbon As IRibbonExtensibility = OutlookAddIn.Load(Assembly.LoadFrom(Path.Combine(folder, "MyPhoneExplorerAddIn.dll"))).RequestRibbon()
        ' This stub asks only for the Explorer ribbon, unlike Outlook, which also calls
        ' GetCustomUI with the ribbon ID of each inspector window it opens.
        Dim customUI As XElement = XElement.Parse(ribbon.GetCustomUI("Microsoft.Outlook.Explorer"))
        CallByName(ribbon, customUI.Attribute("onLoad").Value, CallType.Method, New RibbonUI())

        Dim clicks As New Dictionary(Of String, Action)
        For Each container As XElement In customUI.Descendants().Where(Function(e) e.Name.LocalName = "tab" OrElse e.Name.LocalName = "contextMenu")
            Dim context As Object = If(container.Name.LocalName = "tab", New Explorer(), If(CStr(container.Attribute("idMso")) = menu, selection, Nothing))
            If context Is Nothing Then Continue For
            Console.WriteLine(container.Name.LocalName & " " & CStr(container.Attribute("idMso")))
            For Each element As XElement In container.Descendants().Where(Function(e) e.Attribute("id") IsNot Nothing)
                Dim control As New RibbonControl(element.Attribute("id").Value, context)
                Dim label As String = If(element.Attribute("getLabel") Is Nothing, CStr(element.Attribute("label")), CStr(CallByName(ribbon, element.Attribute("getLabel").Value, CallType.Method, control)))
                Dim line As String = Space(2 + 2 * element.Ancestors().TakeWhile(Function(a) a IsNot container).Count()) & control.Id & "  """ & label & """"
                Dim visible As Boolean = True
                If element.Attribute("getVisible") IsNot Nothing Then
                    visible = CBool(CallByName(ribbon, element.Attribute("getVisible").Value, CallType.Method, control))
                    line &= If(visible, "  visible", "  hidden")
                End If
                If element.Attribute("image") IsNot Nothing Then
                    Dim picture As stdole.IPictureDisp = CType(CallByName(ribbon, customUI.Attribute("loadImage").Value, CallType.Method, element.Attribute("image").Value), stdole.IPictureDisp)
                    line &= "  image " & picture.Width * 96 \ 2540 & "x" & picture.Height * 96 \ 2540 & " px"
                End If
                Console.WriteLine(line)
                Dim onAction As XAttribute = element.Attribute("onAction")
                If visible AndAlso onAction IsNot Nothing Then clicks(control.Id) = Sub() CallByName(ribbon, onAction.Value, CallType.Method, control)
            Next
        Next

        If args.Length < 3 Then Return 0
        If Not clicks.ContainsKey(args(2)) Then
            Console.WriteLine(args(2) & " is not shown for this selection: nothing clicked")
            Return 1
        End If
        Console.WriteLine("click " & args(2))
        ' Outlook stays open while the phone program runs: wait up to 10 s for the line it logs.
        Dim log As New FileInfo(Path.Combine(folder, "phone.log"))
        Dim before As Long = If(log.Exists, log.Length, 0)
        clicks(args(2))()
        For wait As Integer = 1 To 100
            log.Refresh()
            If log.Exists AndAlso log.Length > before Then Exit For
            Thread.Sleep(100)
        Next
        Return 0
    End Function

    ''' <summary>One Outlook item a line: its type, then properties set by name, "Name=Value;...".</summary>
    Private Function ReadItems(ByVal itemsFile As String) As List(Of Object)
        Dim items As New List(Of Object)
        For Each line As String In File.ReadAllLines(itemsFile).Where(Function(l) l.Trim() <> "")
            Dim parts As String() = line.Split(New Char() {" "c}, 2)
            Dim item As Object = Activator.CreateInstance(GetType(Selection).Assembly.GetType("Microsoft.Office.Interop.Outlook." & parts(0), True))
            For Each field As String In If(parts.Length > 1, parts(1).Split(";"c), New String() {})
                Dim eq As Integer = field.IndexOf("="c)
                CallByName(item, field.Substring(0, eq), CallType.Let, field.Substring(eq + 1))
            Next
            items.Add(item)
        Next
        Return items
    End Function

End Module
