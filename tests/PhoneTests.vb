Imports System.IO
Imports System.Threading
Imports Microsoft.Office.Interop.Outlook
Imports MyPhoneExplorer_AddIn
Imports Xunit

''' <summary>Clicks that start the phone-program stand-in, read back from its phone.log.</summary>
Public Class PhoneTests

    Private Shared ReadOnly LogFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "phone.log")

    Private Shared Function LogLines() As String()
        Return If(File.Exists(LogFile), File.ReadAllLines(LogFile), New String() {})
    End Function

    ''' <summary>The lines that the stand-in logs for the clicks, once at least one has come.</summary>
    Private Shared Function Logged(ByVal clicks As Action) As String()
        ' Counting the lines first means the result holds only what these clicks added, whatever
        ' earlier tests left in the shared log.
        Dim before As Integer = LogLines().Length
        clicks()
        ' The phone program is started without waiting for it. So this polls up to 100 × 100 ms =
        ' 10 s for the first new line, then allows 500 ms more for any further lines.
        For wait As Integer = 1 To 100
            If LogLines().Length > before Then Exit For
            Thread.Sleep(100)
        Next
        Thread.Sleep(500)
        Return LogLines().Skip(before).ToArray()
    End Function

    <Fact>
    Public Sub SyncStartsThePhoneProgram()
        Assert.Equal({"sync phonebook"}, Logged(Sub() Call New Ribbon1().ribbonOnAction(Control("btnSyncPb"))))
    End Sub

    <Fact>
    Public Sub DialUsesTheNumberItsLabelShowed()
        Dim ribbon As New Ribbon1()
        Dim anna As ContactItem = Contact("MobileTelephoneNumber=0171 1111")
        ' The test expects one dial line from three calls: only the click made after the label was
        ' computed dials, and it uses the number that label showed.
        Assert.Equal({"dial 0171 1111"}, Logged(Sub()
                                                     ribbon.ribbonOnAction(Control("idxDialMobile", anna))
                                                     ribbon.ribbonButtonGetLabel(Control("idxDialMobile", anna))
                                                     ribbon.ribbonOnAction(Control("idxDialMobile", anna))
                                                 End Sub))
    End Sub

    <Fact>
    Public Sub SmsGoesToTheMobilesOfTheSelectedContacts()
        ' Of the four items, the mail item and the contact without a mobile number are dropped.
        ' That leaves two numbers, joined with ';' in selection order.
        Dim selected As Object() = {Contact("MobileTelephoneNumber=0171 1111"), New MailItem(),
                                    Contact("HomeTelephoneNumber=030 1"), Contact("MobileTelephoneNumber=0172 2222")}
        Assert.Equal({"sms 0171 1111;0172 2222"}, Logged(Sub() Call New Ribbon1().ribbonOnAction(Control("idxSendMulti", selected))))
    End Sub

End Class
