' Stand-in for Outlook (a host program, not to be had here). CreateObject("Outlook.Application")
' finds this class by its ProgId. A mail item's Display shows the draft plainly on standard output;
' nothing is sent.
Imports System.Runtime.InteropServices

Namespace Outlook

    <ProgId("Outlook.Application")>
    Public Class Application
        ''' <summary>Item type 0 is a mail item, the only kind WeldeRix asks for.</summary>
        Public Function CreateItem(itemType As Integer) As MailItem
            If itemType <> 0 Then Throw New NotSupportedException("Only mail items (0) are supported.")
            Return New MailItem()
        End Function
    End Class

    Public Class MailItem
        Public Property [To] As String
        Public Property Subject As String
        Public Property Body As String
        Public ReadOnly Property Attachments As New Attachments()

        Public Sub Display()
            Console.WriteLine("To: " & [To])
            Console.WriteLine("Subject: " & Subject)
            Console.WriteLine("Body: " & Body)
            For Each path In Attachments
                Console.WriteLine("Attachment: " & path)
            Next
        End Sub
    End Class

    Public Class Attachments
        Inherits List(Of String)

        Public Overloads Sub Add(source As String)
            If Not IO.File.Exists(source) Then Throw New IO.FileNotFoundException("Cannot attach a missing file.", source)
            MyBase.Add(source)
        End Sub
    End Class

End Namespace
