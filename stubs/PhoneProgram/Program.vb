' Stand-in for the phone program MyPhoneExplorer.exe: no phone here. It takes key=value
' arguments; for action sync, dial or sms it prints one line and appends it to phone.log in its
' own folder. Anything else goes to standard error, with exit code 1.
Imports System.Collections.Generic
Imports System.IO

Module Program

    Function Main(ByVal args As String()) As Integer
        Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each arg As String In args
            Dim eq As Integer = arg.IndexOf("="c)
            If eq > 0 Then values(arg.Substring(0, eq)) = arg.Substring(eq + 1)
        Next
        Dim action As String = Nothing, value As String = Nothing
        values.TryGetValue("action", action)
        Dim key As String = If(action = "sync", "type", If(action = "dial" OrElse action = "sms", "number", Nothing))
        If key Is Nothing OrElse Not values.TryGetValue(key, value) Then
            Console.Error.WriteLine("unknown command: " & String.Join(" ", args))
            Return 1
        End If
        Dim line As String = action & " " & value
        Console.WriteLine(line)
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "phone.log"), line & Environment.NewLine)
        Return 0
    End Function

End Module
