Option Explicit On
Option Strict On

Imports System.IO
Imports System.Net
Imports System.Net.Mail

Module Reports

    ''' <summary>
    ''' Asks WebLink for one report, archives it in the subscription's folder and, where emailing
    ''' is on, mails it to the user. Returns "" on success, else the message for the log; a report
    ''' WebLink lacks gives "Report ... does not exist".
    ''' </summary>
    Public Function sendReport(ByVal location As Object, ByVal fileName As Object, ByVal userEmail As Object,
                               ByVal numberOfDays As Integer, ByVal useSSL As Boolean, ByVal returnEmail As String,
                               ByVal smtpServer As String, ByVal portNumber As Integer, ByVal senderEmail As String,
                               ByVal senderPassword As String, ByVal frequencyIndex As Object,
                               ByVal useDefaultTimespan As Boolean, ByVal sendEmail As Boolean, ByVal userId As Object) As String

        Dim reportName As String = fileName.ToString
        Dim url As String = "http://localhost:" & Main.weblinkPortNumber & "/" & Uri.EscapeDataString(reportName) &
                            "?user=" & Uri.EscapeDataString(userId.ToString)
        ' The days parameter is sent only when the subscription overrides the default timespan;
        ' numberOfDays 30 adds "&days=30", otherwise WebLink picks the span itself.
        If Not useDefaultTimespan Then
            url &= "&days=" & numberOfDays
        End If

        Try
            ' CreateDirectory makes any missing folders in the path and simply returns the folder
            ' when it already exists.
            Dim archiveFolder As DirectoryInfo = Directory.CreateDirectory(location.ToString)
            ' Today's date goes between the name and the extension, so sales.csv is archived as
            ' sales_MM_dd_yyyy.csv; a second run on the same day writes to the same name.
            Dim archiveFile As String = Path.Combine(archiveFolder.FullName, Path.GetFileNameWithoutExtension(reportName) &
                                                     Format(Now, "_MM_dd_yyyy") & Path.GetExtension(reportName))
            Using client As New WebClient
                ' The report is downloaded and archived before the email switch or the address is
                ' checked, so it is kept even when no mail is sent.
                client.DownloadFile(url, archiveFile)
            End Using

            If Not sendEmail Then
                Return ""
            End If
            ' A DBNull or blank address gives a log message, but the report has already been
            ' archived.
            If IsDBNull(userEmail) OrElse userEmail.ToString.Trim = "" Then
                Return "No email address for user " & userId.ToString & ", report " & reportName
            End If

            Using message As New MailMessage(senderEmail, userEmail.ToString.Trim)
                message.ReplyToList.Add(returnEmail)
                message.Subject = reportName
                message.Body = "Scheduled report " & reportName & " is attached."
                message.Attachments.Add(New Attachment(archiveFile))
                Dim smtp As New SmtpClient(smtpServer, portNumber)
                smtp.EnableSsl = useSSL
                smtp.Credentials = New NetworkCredential(senderEmail, senderPassword)
                smtp.Send(message)
            End Using
            Return ""

        Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse AndAlso
                                      CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotFound
            ' Only an HTTP 404 from WebLink gets this message; other HTTP errors and connection
            ' failures fall through to the general handler.
            Return "Report " & reportName & " does not exist"
        Catch ex As Exception
            ' GetBaseException reports the innermost cause, such as the socket error under a
            ' failed SMTP send, not the outer wrapper.
            Return "Report " & reportName & " for user " & userId.ToString & " failed: " & ex.GetBaseException().Message
        End Try
    End Function

End Module
