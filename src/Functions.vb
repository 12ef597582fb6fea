Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Debug output, the phone program's language texts and its commands. The phone program and its
''' Lang folder lie in the add-in's folder.
''' </summary>
Friend Module Functions

    Private ReadOnly AddInFolder As String = AppDomain.CurrentDomain.BaseDirectory

    Friend Sub DBL(ByVal text As String)
        Debug.WriteLine(text)
    End Sub

    ''' <summary>
    ''' The value of key in section of the UI language's file Lang\&lt;code&gt;.lng, names matched
    ''' without case; the default where the file, the section or the key is missing.
    ''' </summary>
    Friend Function pLng(ByVal key As String, ByVal section As String, ByVal defaultValue As String) As String
        Dim lngFile As String = Path.Combine(AddInFolder, "Lang", CultureInfo.CurrentUICulture.TwoLetterISOLanguageName & ".lng")
        If Not File.Exists(lngFile) Then Return defaultValue
        Dim inSection As Boolean = False
        For Each line As String In File.ReadAllLines(lngFile, Encoding.UTF8)
            line = line.Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                inSection = String.Equals(line.Substring(1, line.Length - 2), section, StringComparison.OrdinalIgnoreCase)
            ElseIf inSection Then
                Dim eq As Integer = line.IndexOf("="c)
                If eq > 0 AndAlso String.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    Return line.Substring(eq + 1).Trim()
                End If
            End If
        Next
        Return defaultValue
    End Function

    Friend Sub RunSync(ByVal syncType As String)
        StartPhoneProgram("action=sync type=" & syncType)
    End Sub

    Friend Sub DoCall(ByVal number As String)
        StartPhoneProgram("action=dial number=""" & number & """")
    End Sub

    ''' <summary>
    ''' An SMS to the mobile numbers of the selected contacts, in selection order; other items and
    ''' contacts without a mobile number are left out.
    ''' </summary>
    Friend Sub SendSMS(ByVal selection As Outlook.Selection)
        Dim numbers As New List(Of String)
        For i As Integer = 1 To selection.Count
            Dim contact As Outlook.ContactItem = TryCast(selection.Item(i), Outlook.ContactItem)
            If contact IsNot Nothing AndAlso contact.MobileTelephoneNumber <> "" Then
                numbers.Add(contact.MobileTelephoneNumber)
            End If
        Next
        StartPhoneProgram("action=sms number=""" & String.Join(";", numbers) & """")
    End Sub

    ''' <summary>Starts the phone program and does not wait for it.</summary>
    Private Sub StartPhoneProgram(ByVal arguments As String)
        DBL("MyPhoneExplorer.exe " & arguments)
        Process.Start(Path.Combine(AddInFolder, "MyPhoneExplorer.exe"), arguments).Dispose()
    End Sub

End Module
