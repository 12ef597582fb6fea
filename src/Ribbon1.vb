' Supplies an Outlook ribbon. GetCustomUI returns ribbon XML read from an embedded resource, and
' public callbacks then supply labels, images, visibility and click handling, each keyed by
' control Id. Ribbon_Load stores the ribbon handle and caches five dial-button label prefixes.
' When exactly one contact is selected, the label and visibility callbacks store it in curContact.
' The label callback also records the chosen phone number in a num field that ribbonOnAction reads
' later, so a dial button acts only once its label has been built. Sync and SMS buttons hand off
' to RunSync and SendSMS.
Imports Microsoft.Office.Core
Imports Office = Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

<ComVisible(True)>
Public Class Ribbon1
    Implements Office.IRibbonExtensibility

    ''' <summary>
    ''' Set in Ribbon_Load to the IRibbonUI that Office passes in.
    ''' </summary>
    Private ribbon As Office.IRibbonUI
    ''' <summary>
    ''' The lng fields are label prefixes for the five dial buttons. They are filled from pLng once
    ''' in Ribbon_Load and used by ribbonButtonGetLabel as the start of each dial label.
    ''' </summary>
    Private lngHome As String
    Private lngMobile As String
    Private lngWork As String
    Private lngFax As String
    Private lngOther As String
    ''' <summary>
    ''' The num fields are phone numbers written only by ribbonButtonGetLabel for a single selected
    ''' contact and read by ribbonOnAction. They start as Nothing and keep their last value when a
    ''' later contact lacks that number.
    ''' </summary>
    Private numHome As String
    Private numMobile As String
    Private numWork As String
    Private numFax As String
    Private numOther As String
    ''' <summary>
    ''' The last single selected contact seen by the label or visibility callbacks.
    ''' </summary>
    Private curContact As Outlook.ContactItem

    ''' <summary>
    ''' Does nothing beyond logging through DBL.
    ''' </summary>
    Public Sub New()
        DBL("This Addin Onload")
    End Sub

#Region "Ribbon Callbacks"
    'Create callback methods here. For more information about adding callback methods, visit http://go.microsoft.com/fwlink/?LinkID=271226

    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements Office.IRibbonExtensibility.GetCustomUI
        DBL("GetCustomUI")
        ' GetResourceText matches this name case-insensitively and returns Nothing if no embedded
        ' resource matches.
        Return GetResourceText("MyPhoneExplorer_AddIn.Ribbon1.xml")
    End Function

    ''' <summary>
    ''' Caches the dial-button prefixes once, so the label callback, which runs per control and
    ''' selection, does not look them up again.
    ''' </summary>
    Public Sub Ribbon_Load(ByVal ribbonUI As Office.IRibbonUI)
        DBL("Ribbon_Load")
        ribbon = ribbonUI
        lngHome = pLng("TelHome", "Phonebook", "Home")
        lngMobile = pLng("TelCell", "Phonebook", "Mobile")
        lngWork = pLng("TelWork", "Phonebook", "Work")
        lngFax = pLng("TelFax", "Phonebook", "Fax")
        lngOther = pLng("TelOther", "Phonebook", "Other")
        DBL("Ribbon_Load ende")
    End Sub

    ''' <summary>
    ''' Dispatches on control.Id. Sync buttons pass a mode string to RunSync, and dial buttons call
    ''' DoCall with the number captured by ribbonButtonGetLabel. Unknown Ids do nothing.
    ''' </summary>
    Public Sub ribbonOnAction(ByVal control As IRibbonControl)

        Select Case control.Id
            Case "btnSyncMulti"
                RunSync("multi")
            Case "btnSyncPb"
                RunSync("phonebook")
            Case "btnSyncOrg"
                RunSync("organizer")
            Case "idxDialHome"
                ' A num field still holding Nothing compares equal to "" in Visual Basic. So a
                ' dial click before any number was captured exits here instead of calling DoCall.
                If numHome = "" Then
                    Exit Sub
                End If
                DoCall(numHome)
            Case "idxDialMobile"
                If numMobile = "" Then
                    Exit Sub
                End If
                DoCall(numMobile)
            Case "idxDialBusiness"
                If numWork = "" Then
                    Exit Sub
                End If
                DoCall(numWork)
            Case "idxDialFax"
                If numFax = "" Then
                    Exit Sub
                End If
                DoCall(numFax)
            Case "idxDialOther"
                If numOther = "" Then
                    Exit Sub
                End If
                DoCall(numOther)
            Case "idxSendMulti"
                ' control.Context is typed Object, and TypeName gives its runtime COM type name.
                ' Only an Outlook Selection is passed on to SendSMS.
                If TypeName(control.Context) = "Selection" Then
                    SendSMS(control.Context)
                End If
            Case "idxSend"
                If TypeName(control.Context) = "Selection" Then
                    SendSMS(control.Context)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Works in two stages. Ids with fixed text return straight away with pLng text. Dial Ids start
    ''' from their cached prefix and continue to the selection check, which may append a number. An
    ''' unknown Id leaves aLabel empty and returns "".
    ''' </summary>
    Public Function ribbonButtonGetLabel(ByVal control As IRibbonControl) As String
        Dim aLabel As String = ""
        Select Case control.Id
            Case "btnSyncMulti"
                ' Replace strips every "&" from the text, so "Run &MultiSync" becomes "Run
                ' MultiSync".
                Return Replace(pLng("Menu_MultiSync", "Main", "Run MultiSync"), "&", "")
            Case "btnSyncPb"
                Return Replace(pLng("SyncPhonebook", "MultiSync", "Sync phonebook"), "&", "")
            Case "btnSyncOrg"
                Return Replace(pLng("SyncOrganizer", "MultiSync", "Sync organizer"), "&", "")
            Case "idxDialHome"
                aLabel = lngHome
            Case "idxDialMobile"
                aLabel = lngMobile
            Case "idxDialBusiness"
                aLabel = lngWork
            Case "idxDialFax"
                aLabel = lngFax
            Case "idxDialOther"
                aLabel = lngOther
            Case "idxSendMulti"
                Return pLng("WriteSMS", "Main", "Write &SMS")
            Case "idxSend"
                Return pLng("WriteSMS", "Main", "Write &SMS")
            Case "idxDial"
                Return pLng("Call", "KontextMenu", "&Call")
            Case "groupSync"
                Return pLng("Sync", "Toolbars", "Sync")
            Case Else
        End Select
        ' A number is appended only when exactly one item is selected and that item is a
        ' ContactItem. Otherwise the label is the bare prefix and the num fields are not changed.
        If TypeName(control.Context) = "Selection" Then
            ' The TypeName check above guards this implicit conversion from the Object-typed
            ' Context.
            Dim sel As Outlook.Selection = control.Context
            If sel.Count = 1 Then
                If TypeName(sel.Item(1)) = "ContactItem" Then
                    curContact = sel.Item(1)
                    With curContact
                        Select Case control.Id
                            Case "idxDialHome"
                                ' Uses the first non-empty of the primary and secondary home
                                ' numbers. For example, with HomeTelephoneNumber "" and
                                ' Home2TelephoneNumber "555", the label becomes prefix & " [555]"
                                ' and numHome becomes "555".
                                If Not .HomeTelephoneNumber = "" Then
                                    aLabel = aLabel & " [" & .HomeTelephoneNumber & "]"
                                    numHome = .HomeTelephoneNumber
                                ElseIf Not .Home2TelephoneNumber = "" Then
                                    aLabel = aLabel & " [" & .Home2TelephoneNumber & "]"
                                    numHome = .Home2TelephoneNumber
                                End If
                            Case "idxDialMobile"
                                If Not .MobileTelephoneNumber = "" Then
                                    aLabel = aLabel & " [" & .MobileTelephoneNumber & "]"
                                    numMobile = .MobileTelephoneNumber
                                End If
                            Case "idxDialBusiness"
                                If Not .BusinessTelephoneNumber = "" Then
                                    aLabel = aLabel & " [" & .BusinessTelephoneNumber & "]"
                                    numWork = .BusinessTelephoneNumber
                                ElseIf Not .Business2TelephoneNumber = "" Then
                                    aLabel = aLabel & " [" & .Business2TelephoneNumber & "]"
                                    numWork = .Business2TelephoneNumber
                                End If
                            Case "idxDialFax"
                                ' Prefers the business fax over the home fax. The visibility
                                ' callback tests the same pair, so a visible fax button always
                                ' gets a number here.
                                If Not .BusinessFaxNumber = "" Then
                                    aLabel = aLabel & " [" & .BusinessFaxNumber & "]"
                                    numFax = .BusinessFaxNumber
                                ElseIf Not .HomeFaxNumber = "" Then
                                    aLabel = aLabel & " [" & .HomeFaxNumber & "]"
                                    numFax = .HomeFaxNumber
                                End If
                            Case "idxDialOther"
                                If Not .OtherTelephoneNumber = "" Then
                                    aLabel = aLabel & " [" & .OtherTelephoneNumber & "]"
                                    numOther = .OtherTelephoneNumber
                                End If
                        End Select
                    End With
                End If
            End If
        End If
        Return aLabel
    End Function

    ''' <summary>
    ''' Maps an image name to an embedded 48-pixel bitmap converted for COM through
    ''' PictureConverter. Any other name returns Nothing.
    ''' </summary>
    Public Function ribbonGetImage(ByVal imageName As String) As stdole.IPictureDisp
        Select Case imageName
            Case "SYNC"
                Return PictureConverter.ImageToPictureDisp(My.Resources.sync_48)
            Case "SYNC_PB"
                Return PictureConverter.ImageToPictureDisp(My.Resources.sync_pb_48)
            Case "SYNC_ORG"
                Return PictureConverter.ImageToPictureDisp(My.Resources.sync_org_48)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' The multi-send button is visible when any selected item is a contact. Dial buttons are
    ''' visible only for a single selected contact that has the matching number, and every
    ''' non-Selection context hides them.
    ''' </summary>
    Public Function ribbonButtonIsVisible(ByVal control As IRibbonControl) As Boolean
        If TypeName(control.Context) = "Selection" Then
            Dim sel As Outlook.Selection = control.Context
            If control.Id = "idxSendMulti" Then
                'Eingestellte Elemente durchlaufen
                For i As Integer = 1 To sel.Count
                    ' Outlook collections are 1-based, hence 1 To Count. The method returns at the
                    ' first contact, so a selection of mail, contact, mail returns True at i = 2.
                    If TypeName(sel.Item(i)) = "ContactItem" Then
                        Return True
                    End If
                Next
                Return False
            ElseIf sel.Count = 1 Then
                If TypeName(sel.Item(1)) = "ContactItem" Then
                    ' Also updates curContact, the field shared with the label callback.
                    curContact = sel.Item(1)
                    With curContact
                        Select Case control.Id
                            Case "idxDialHome"
                                ' Same pair of fields the label callback picks from, so the button
                                ' shows exactly when a number can be captured for it.
                                Return (Not .HomeTelephoneNumber = "") Or (Not .Home2TelephoneNumber = "")
                            Case "idxDialMobile"
                                Return (Not .MobileTelephoneNumber = "")
                            Case "idxDialBusiness"
                                Return (Not .BusinessTelephoneNumber = "") Or (Not .Business2TelephoneNumber = "")
                            Case "idxDialFax"
                                Return (Not .HomeFaxNumber = "") Or (Not .BusinessFaxNumber = "")
                            Case "idxDialOther"
                                Return Not .OtherTelephoneNumber = ""
                            ' Other Ids, including the fixed-text ones, are hidden when a single
                            ' contact is selected.
                            Case Else
                                Return False
                        End Select
                    End With
                End If
            End If
        End If
        Return False
    End Function

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Scans every manifest resource name with an ordinal case-insensitive comparison and reads the
    ''' first match to the end as text.
    ''' </summary>
    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        Dim asm As Assembly = Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        For i As Integer = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                ' Using disposes the reader, which also closes the resource stream.
                Using resourceReader As StreamReader = New StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next
        ' Reached only when no resource name matched.
        Return Nothing
    End Function

#End Region


End Class
