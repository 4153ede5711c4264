' A Windows Forms window that runs a timed scan of report subscriptions in a Firebird database and
' passes each due row to Reports.sendReport, which runs the report and, when emailing is on, mails
' it. Main_Load finds the install folder and unpacks the password-protected config.zip with 7-Zip
' into shared fields and controls. It then loads the logging switches through
' DataAccess.getSettings and only after that starts localTimer. Each tick stops the timer and
' checks for the companion process. It then selects rows not sent since a cutoff or flagged
' FORCE_SEND, decides for each frequency whether to send, and records the result through
' DataAccess. The save button writes the same key=value lines back and archives them again, and
' the shared fields it updates are the ones the next tick reads.
Imports Microsoft.Win32
Imports System.IO

Imports FirebirdSql.Data.FirebirdClient 'used by firebird components

Imports System.Threading
Imports System.Windows.Forms

Public Class Main

    ''' <summary>
    ''' Earliest time of day to send; a year of 1990 or earlier, as in a Date never assigned, turns
    ''' the too-early check off in the tick handler.
    ''' </summary>
    Public Shared sendDeliveryTime As Date
    ''' <summary>
    ''' Mail settings, filled from config.txt at load and from the text boxes on save; for every row
    ''' the tick handler treats an empty string or a port outside 0 to 65532 as not configured, and
    ''' VB compares Nothing equal to an empty string.
    ''' </summary>
    Public Shared senderEmail As String
    Public Shared senderPassword As String
    Public Shared returnemail As String
    Public Shared portNumber As Integer
    Public Shared weblinkPortNumber As Integer
    Public Shared smtpServer As String

    ''' <summary>
    ''' Opened by DataAccess.openDB at the start of each scan and closed after the reader loop or in
    ''' the Catch.
    ''' </summary>
    Private Shared mainDBconnection As FbConnection
    Private Shared foundItems As Integer

    ''' <summary>
    ''' Path of the current day's log, named Scheduled_Reports_MM_dd_yyyy.log; each tick rebuilds it
    ''' from the date, so logging moves to a new file after midnight.
    ''' </summary>
    Public Shared LogFileName As String
    Private Shared LogFilePath As String
    Private Shared LogsFolder As DirectoryInfo
    Private Shared evlMain As EventLog
    Private Shared tDelegate As TimerCallback
    Private Shared oTimer As System.Threading.Timer
    Private Shared WithEvents localTimer As System.Windows.Forms.Timer
    Private Shared exitFlag As Boolean
    ''' <summary>
    ''' SSL choice passed to Reports.sendReport; set from usessl at load and from the checkbox on
    ''' save.
    ''' </summary>
    Private Shared doSSL As Boolean

    '*****************************************************
    'debug triggers
    Private Shared DEBUG_MODE_FIRE_EVENT As Boolean
    ''' <summary>
    ''' These four switches mirror integer settings stored through DataAccess, where only 1 means
    ''' on; Main_Load and SaveDebug_Click set them, and the tick handler checks them before writing
    ''' log lines.
    ''' </summary>
    Private Shared DEBUG_MODE_KEY_MILESTONES As Boolean
    Private Shared DEBUG_MODE_LINE_DETAIL As Boolean
    Private Shared DEBUG_MODE_TIMER_FIRE As Boolean
    Private Shared DEBUG_MODE_DB As Boolean
    '*****************************************************

    Private Shared ConfigFile As String
    ''' <summary>
    ''' Prefix for renamed archives; saveButton_Click appends Now.Ticks so that each save keeps its
    ''' own backup.
    ''' </summary>
    Private Shared ConfigFileBAK As String
    ''' <summary>
    ''' Plain-text settings that exist only between extraction and parsing at load, or between
    ''' writing and archiving on save; both paths delete the file afterwards.
    ''' </summary>
    Private Shared ConfigFileTXT As String
    ''' <summary>
    ''' Set while a scan runs; a tick that finds it set logs the fact and returns at once.
    ''' </summary>
    Private Shared skipProcessing As Boolean
    ''' <summary>
    ''' Set in Main_Load to 7-Zip\7z.exe under the root folder; both the load step and the save step
    ''' run it.
    ''' </summary>
    Public Shared zipExeFileName As String

    Public Sub New()
        InitializeComponent()
        ' Main_Load has no Handles clause, so this AddHandler is what makes it run when the form
        ' loads.
        AddHandler Load, AddressOf Main_Load
    End Sub

    ''' <summary>
    ''' Finds the root folder (a folder given as the first argument wins), sets the paths, reads
    ''' the saved settings out of config.zip and the logging switches from the database, then
    ''' starts the scan timer.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The x86 Program Files path wins when it exists; a folder passed as the first
        ' command-line argument then overrides either choice.
        If Directory.Exists(Constants.PROGRAM_FILES_PATH_x86) Then
            Constants.ROOT_FOLDER = Constants.PROGRAM_FILES_PATH_x86
        Else
            Constants.ROOT_FOLDER = Constants.PROGRAM_FILES_PATH_NOx86
        End If
        If My.Application.CommandLineArgs.Count > 0 AndAlso Directory.Exists(My.Application.CommandLineArgs(0)) Then
            ' Trailing slashes are trimmed and one separator is appended, so D:\Apps and D:\Apps\
            ' both give D:\Apps\ for the string joins below.
            Constants.ROOT_FOLDER = My.Application.CommandLineArgs(0).TrimEnd("\"c, "/"c) & Path.DirectorySeparatorChar
        End If

        Dim serviceFolder As String = Constants.ROOT_FOLDER & "DorroTo\EmailCSV Service\"
        ConfigFile = serviceFolder & "config.zip"
        ConfigFileBAK = serviceFolder & "config.zip.bak"
        ConfigFileTXT = serviceFolder & "config.txt"
        LogFilePath = serviceFolder & "logs\"
        ' CreateDirectory also returns a folder that already exists, so the first tick can write
        ' logs there.
        LogsFolder = Directory.CreateDirectory(LogFilePath)
        LogFileName = LogFilePath & "Scheduled_Reports" & Format(Now, "_MM_dd_yyyy") & ".log"
        zipExeFileName = Constants.ROOT_FOLDER & "7-Zip\7z.exe"

        ' Without config.zip the mail fields keep their defaults (Nothing strings, port 0), and
        ' the timer uses whatever Constants.TIMER_INTERVAL already holds.
        If File.Exists(ConfigFile) = True Then
            Dim BasicProcessInfo As New ProcessStartInfo
            BasicProcessInfo.FileName = zipExeFileName
            BasicProcessInfo.WorkingDirectory = Constants.ROOT_FOLDER & "DorroTo\EmailCSV Service"
            ' The e command extracts config.txt into the working folder; -y answers overwrite
            ' prompts, so a leftover config.txt is replaced.
            BasicProcessInfo.Arguments = " e config.zip -y config.txt"
            BasicProcessInfo.WindowStyle = ProcessWindowStyle.Hidden
            ' With no -p, 7-Zip asks for the password on its input, where no process list shows it.
            BasicProcessInfo.UseShellExecute = False
            BasicProcessInfo.CreateNoWindow = True
            BasicProcessInfo.RedirectStandardInput = True
            Dim archiver As Process = Process.Start(BasicProcessInfo)
            archiver.StandardInput.WriteLine("ZIP_PASSWORD_PLACEHOLDER")
            archiver.StandardInput.Close()
            ' Parsing has to wait until extraction finishes, or ReadAllLines could miss config.txt
            ' or read only part of it.
            archiver.WaitForExit()

            ' Each line splits at its first =, so a value may itself contain = signs; a line with
            ' no = makes Substring(0, -1) throw, and unknown keys fall through the Select.
            For Each line As String In File.ReadAllLines(ConfigFileTXT)
                Dim value As String = line.Substring(line.IndexOf("=") + 1)
                Select Case line.Substring(0, line.IndexOf("="))
                    Case "sendemails"
                        chkSendEmails.Checked = (value = "1")
                    Case "senderemail"
                        txtSenderEmail.Text = value
                        senderEmail = value
                    Case "password"
                        txtPassword.Text = value
                        senderPassword = value
                    Case "smtpserver"
                        txtSMTPserver.Text = value
                        smtpServer = value
                    Case "portnumber"
                        txtPortNumber.Text = value
                        ' Val reads leading digits and yields 0 for text that is not a number,
                        ' e.g. 587 from "587" and 0 from "abc".
                        portNumber = Val(value)
                    Case "weblinkport"
                        txtWeblinkPortNumber.Text = value
                        weblinkPortNumber = Val(value)
                    Case "returnemail"
                        txtReturnAddress.Text = value
                        returnemail = value
                    Case "deliverytime"
                        ' saveButton_Click writes HH:mm, so 07:30 parses to seven and a half
                        ' hours, which are added to today's midnight.
                        sendDeliveryTime = Today.Add(TimeSpan.Parse(value))
                        DeliveryTime.Value = sendDeliveryTime
                    Case "usessl"
                        useSSL.Checked = (value = "1")
                        doSSL = useSSL.Checked
                    Case "interval"
                        scanInterval.Value = Val(value)
                        ' The file keeps the interval in minutes and it is converted here; this
                        ' method starts the timer with it at the end.
                        Constants.TIMER_INTERVAL = CLng(scanInterval.Value * Constants.ONE_MINUTE_IN_MILLISECONDS)
                End Select
            Next
            ' The plain-text copy is removed once parsed, so only the archive stays on disk.
            File.Delete(ConfigFileTXT)
        End If

        Dim dbgDB As Integer, dbgLine As Integer, dbgTimer As Integer, dbgMiles As Integer
        ' The four switches come back as integers, and only the value 1 turns a flag on.
        DataAccess.getSettings(dbgDB, dbgLine, dbgTimer, dbgMiles)
        DEBUG_MODE_DB = (dbgDB = 1)
        DEBUG_MODE_LINE_DETAIL = (dbgLine = 1)
        DEBUG_MODE_TIMER_FIRE = (dbgTimer = 1)
        DEBUG_MODE_KEY_MILESTONES = (dbgMiles = 1)
        chkDataAccess.Checked = DEBUG_MODE_DB
        chkLineDetails.Checked = DEBUG_MODE_LINE_DETAIL
        chkTimer.Checked = DEBUG_MODE_TIMER_FIRE
        chkMilestones.Checked = DEBUG_MODE_KEY_MILESTONES

        ' Started last so that the first tick sees the loaded settings and interval.
        localTimer = New System.Windows.Forms.Timer
        localTimer.Interval = Constants.TIMER_INTERVAL
        localTimer.Start()
    End Sub

    ''' <summary>
    ''' Runs one scan per tick: it picks subscription rows, tests each row's frequency against
    ''' today's date, sends the due ones through Reports.sendReport, and then restarts the timer
    ''' from Finally.
    ''' </summary>
    Private Shared Sub TimerEventProcessor(ByVal myObject As Object, _
                                            ByVal myEventArgs As EventArgs) _
                                            Handles localTimer.Tick

        Dim freqFilter As Double

        Try
            ' The empty log file is created first, and a failure to create it is ignored.
            LogFileName = LogFilePath & "Scheduled_Reports" & Format(Now, "_MM_dd_yyyy") & ".log"
            If File.Exists(LogFileName) = False Then
                Try
                    Dim fs1 As New StreamWriter(LogFileName)
                    fs1.Close()
                Catch ex As Exception

                End Try
            End If

            If DEBUG_MODE_LINE_DETAIL Then
                ' hh:mm:sst lowercased gives a 12-hour stamp that ends in a or p, e.g. 03:07:42p.
                System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": Entering timer handler" & Environment.NewLine)
            End If

            ' The timer stays stopped for the whole scan and restarts only in Finally, so scans
            ' never overlap and the next one begins a full interval after this one ends.
            localTimer.Stop()

            If localTimer Is Nothing Then
                If DEBUG_MODE_LINE_DETAIL Then
                    System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": timer = nothing" & Environment.NewLine)
                End If
            Else
                If DEBUG_MODE_LINE_DETAIL Then
                    System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": timer found" & Environment.NewLine)
                End If
            End If

            If DEBUG_MODE_FIRE_EVENT Then
                System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": Timer fired event" & Environment.NewLine)
            End If

            If DEBUG_MODE_LINE_DETAIL Then
                System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": start processing " & Environment.NewLine)
            End If
            If DEBUG_MODE_TIMER_FIRE Then
                System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": ENTER " & Environment.NewLine)
            End If

            ' Returning here still runs Finally, which clears skipProcessing and restarts the
            ' timer.
            If skipProcessing = True Then
                System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": Skip Processing (true) " & Environment.NewLine)
                Exit Sub
            End If

            skipProcessing = True

            LogFileName = LogFilePath & "Scheduled_Reports" & Format(Now, "_MM_dd_yyyy") & ".log"
            If DEBUG_MODE_TIMER_FIRE Then
                System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": timer reset " & Environment.NewLine)
            End If

            'look for WebLink
            Dim lookForWebLink As Boolean = True
            ' When neither process name is found, the companion executable is started once and
            ' lookForWebLink becomes False, which ends the loop; the scan goes on without waiting
            ' for that process to come up.
            While lookForWebLink = True

                If (Utilities.findOtherInstanceByName("WebLink") <> 0) Or
                (Utilities.findOtherInstanceByName("WebLink.exe") <> 0) Then
                    'OK. running here.
                    Exit While
                Else
                    Process.Start(Constants.ROOT_FOLDER & "DorroTo\WebLink.exe")
                    If lookForWebLink = True Then
                        lookForWebLink = False
                    Else
                        'must not try to auto fix after repeated failures
                        System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": Could not find running WebLink, exiting " & Environment.NewLine)
                        Exit Sub
                    End If

                End If
            End While

            If DEBUG_MODE_LINE_DETAIL Then
                System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": WebLink is running " & Environment.NewLine)
            End If

            'check day of the week
            Dim today As New Date(Now.Year, Now.Month, Now.Day, 0, 0, 1)
            Dim stimefilter As String
            ' The default cutoff is today at 00:00:01, so rows last sent on an earlier day
            ' qualify.
            stimefilter = Format(today, "dd.MM.yyyy, HH:mm:ss")

            'check to see if this system is allowed to process reports.
            Dim skipIfTooEarly As Boolean = False
            ' A Date never assigned has year 1, which skips this check and keeps the midnight
            ' cutoff. With a delivery time of 07:30, a tick at 08:10 moves the cutoff to today
            ' 07:30:00, while a tick at 07:15 sets skipIfTooEarly.
            If sendDeliveryTime.Year > 1990 Then
                If (Now.Hour > sendDeliveryTime.Hour) Or
                (Now.Hour = sendDeliveryTime.Hour And
                  Now.Minute >= sendDeliveryTime.Minute) Then
                    stimefilter = Format(today, "dd.MM.yyyy, ") & Format(sendDeliveryTime, "HH:mm:ss")
                Else
                    skipIfTooEarly = True
                End If
            End If

            freqFilter = Now.Day + 0.9

            If DEBUG_MODE_LINE_DETAIL Then
                System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": freqFilter = " & freqFilter _
                                             & ", stimefilter = " & stimefilter & System.Environment.NewLine)
            End If

            If skipIfTooEarly = False Then

                ' The database is only opened once the delivery time has passed; if openDB returns
                ' False the scan simply ends.
                If DataAccess.openDB(mainDBconnection) = True Then
                    '********************************************
                    'here, we select records based on SQL
                    Dim sSQL As String

                    sSQL = "SELECT " & _
                     " LOCATION, FILENAME, FREQUENCY, SUBINDEX, " & _
                     "USERS.USER_ID, " & _
                     " USERS.USER_EMAIL, " & _
                     "FREQINDEX, LASTSEND, USE_DEFAULT_TIMESPAN, FORCE_SEND " & _
                     " FROM CSV_SUBSCRIPTIONS INNER JOIN USERS ON " & _
                     "CSV_SUBSCRIPTIONS.USER_ID = USERS.USER_ID " & _
                     " WHERE ( " & _
                        "(1=1) "
                    ' The WHERE clause reads ((1=1) AND (LASTSEND IS NULL OR LASTSEND < cutoff))
                    ' OR (FORCE_SEND = 1), so forced rows come back whatever their last send; the
                    ' cutoff goes in as a dd.MM.yyyy, HH:mm:ss string literal.
                    sSQL = sSQL & " AND (LASTSEND IS NULL OR LASTSEND < '" & stimefilter & "'))  OR (FORCE_SEND = 1) "

                    Dim firebirdCommand As New FbCommand(sSQL, mainDBconnection)
                    If DEBUG_MODE_LINE_DETAIL Then
                        System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": sSQL = " & sSQL & vbCrLf)
                    End If
                    Dim myReader As FbDataReader
                    myReader = firebirdCommand.ExecuteReader()

                    Dim SelectingFlaggedReports As Integer
                    'cycle thru reports
                    While myReader.Read()
                        '0=FilePath, 
                        '1=FileName, 
                        '2=sFrequency ("Weekly"), 
                        '3=iSavedSubIndex, 
                        '4=Users.USER_ID, 
                        '5=Users.USER_EMAIL, 
                        '6=Report Frequency (i.e. W=1.9), 
                        '7=lastSend (timestamp), 
                        '8=useDefaultTimespan

                        SelectingFlaggedReports = 0
                        ' A FORCE_SEND that is null or not numeric counts as 0, so the row follows
                        ' its normal schedule.
                        If IsDBNull(myReader.Item("FORCE_SEND")) = False AndAlso
                         IsNumeric(myReader.Item("FORCE_SEND")) = True Then
                            SelectingFlaggedReports = myReader.Item("FORCE_SEND")
                        End If

                        Dim lastSend As Date
                        ' A row never sent gets a date in 2011, older than any cutoff, so the
                        ' lastSend tests below all see it as overdue.
                        If IsDBNull(myReader.GetValue(7)) Then
                            'no report has been run; so get it on now
                            lastSend = New Date(2011, 1, 1)
                        Else
                            lastSend = myReader.GetValue(7)
                        End If

                        ' Rows already sent today are skipped unless forced; the empty Then branch
                        ' is that skip.
                        If SelectingFlaggedReports = 0 AndAlso lastSend.Date = today.Date Then 'already sent today
                        Else
                            ' Starts as True only for forced rows; the frequency cases below then
                            ' reset it, and a frequency that matches no case keeps this starting
                            ' value with one day.
                            Dim bIsTimerTestToSend As Boolean = SelectingFlaggedReports <> 0
                            Dim iNumberOfDaysToGet As Integer = 1
                            Dim frequencyIndex As Object = myReader.GetValue(6)

                            'USE_DEFAULT_TIMESPAN 0 asks WebLink for the frequency's number of days.
                            Dim default_timespan As Boolean = True
                            If myReader.GetValue(8) = 0 Then
                                default_timespan = False
                            End If

                            '*********************************************************************
                            Select Case myReader.GetValue(6)  'report frequency
                                ' A daily row that gets this far is always due and covers one day.
                                Case Constants.DAILY
                                    bIsTimerTestToSend = True
                                    iNumberOfDaysToGet = 1

                                    'test weekly

                                Case Constants.WEEKLY_MONDAY        'if monday

                                    ' A weekly row sends on its weekday, or on any day when
                                    ' forced, and covers seven days; lastSend is not checked here,
                                    ' only by the sent-today skip above.
                                    bIsTimerTestToSend = SelectingFlaggedReports <> 0 _
                                        Or Now.DayOfWeek = DayOfWeek.Monday
                                    iNumberOfDaysToGet = 7

                                Case Constants.WEEKLY_SATURDAY      'if saturday

                                    bIsTimerTestToSend = SelectingFlaggedReports <> 0 _
                                        Or Now.DayOfWeek = DayOfWeek.Saturday
                                    iNumberOfDaysToGet = 7

                                Case Constants.TWICE_MONTHLY         'is the 16th of the month
                                    'check if currently in midsection of the month
                                    'must select this if: 
                                    'i. this month has > 30 days
                                    '......and,
                                    'it is the 16th day of a month with > 30 days
                                    'ii. this month has 30 days
                                    '......and,
                                    'it is the right day for a month with 30 days
                                    'iii. this month has < 30 days
                                    '......and,
                                    'it is the right day for <30 days month (*maybe)
                                    Dim daysInMonth As Integer = 31
                                    ' CInt rounds 16.5 to the even 16, so the midpoint is 16
                                    ' whatever the month.
                                    Dim middayofMonth As Integer = CInt((daysInMonth / 2.0) + 1) 'will always be = 16

                                    ' On the 16th the row covers 15 days, and on the 1st it covers
                                    ' 31 - 16 = 15 days.
                                    If Now.Day = middayofMonth Then
                                        bIsTimerTestToSend = True
                                        iNumberOfDaysToGet = middayofMonth - 1
                                    ElseIf Now.Day = 1 Then
                                        bIsTimerTestToSend = True
                                        iNumberOfDaysToGet = daysInMonth - middayofMonth
                                    Else
                                        'inbetween dates that are not day=1 or day=16
                                        'make sure we don't send twice per month??
                                        Dim lastMidMonth As New Date(Now.Year, Now.Month, 1)
                                        ' On days 2 to 15 the cutoff is the 1st of this month;
                                        ' from the 17th it is the 16th. A last send before the
                                        ' cutoff makes the row due with 16 days.
                                        If middayofMonth < Now.Day Then
                                            lastMidMonth = New Date(Now.Year, Now.Month, middayofMonth)
                                        End If

                                        ' For example, on the 20th a row last sent on the 10th is
                                        ' due with 16 days because the 10th is before the 16th,
                                        ' while a row last sent on the 17th stays unsent.
                                        If SelectingFlaggedReports <> 0 Or
                                         lastSend.Date < lastMidMonth.Date Then
                                            bIsTimerTestToSend = True
                                            iNumberOfDaysToGet = 16
                                        End If
                                    End If

                                ' VB's And binds tighter than Or, so a monthly row is due when
                                ' forced, or when it was last sent before today and in an earlier
                                ' month or year.
                                Case Constants.MONTHLY                'is end-of-month
                                    'and end of this month 7 days prior to the 1st day of the next month
                                    ' get a start of month, fast forward 7 days,  get days per month of 7-back far, and that is the number of days to process
                                    bIsTimerTestToSend = SelectingFlaggedReports <> 0 _
                                    Or (lastSend.Date < Now.Date) And (lastSend.Month < Now.Month Or lastSend.Year < Now.Year)

                                    ' Going back seven days from the 1st lands in the previous
                                    ' month, whose length becomes the span; in March that is
                                    ' February's 28 or 29 days.
                                    Dim dayInPreviousMonth As New Date(Now.Year, Now.Month, 1)
                                    dayInPreviousMonth = DateAdd(DateInterval.Day, -7, dayInPreviousMonth)
                                    iNumberOfDaysToGet = DateTime.DaysInMonth(dayInPreviousMonth.Year, dayInPreviousMonth.Month)

                                ' Or is applied last, so a quarterly row is due when forced, or in
                                ' January, April, July or October if it was last sent before that
                                ' month's 1st; the span is the current month's length, e.g. 30 in
                                ' April.
                                Case Constants.QUARTERLY               'is end-of-quarter
                                    'and end of the quarter are the 15th of July, Oct, Jan, and April
                                    ' Once in each of these months: the last send must be before its 1st.
                                    bIsTimerTestToSend = SelectingFlaggedReports <> 0 Or (Now.Month = 1 Or Now.Month = 4 _
                                        Or Now.Month = 7 Or Now.Month = 10) _
                                        And lastSend.Date < New Date(Now.Year, Now.Month, 1)
                                    iNumberOfDaysToGet = DateTime.DaysInMonth(Now.Year, Now.Month)

                            End Select
                            'get the attachment in an email

                            Dim bOnlyReportsToRun As Boolean = Not My.Forms.Main.chkSendEmails.Checked

                            ' Only a DBNull address counts as missing here; a blank string still
                            ' passes this test.
                            Dim email_address_is_DBNULL As Boolean = IsDBNull(myReader.GetValue(5))
                            ' A row that is not due keeps its timestamp unchanged and comes back
                            ' in the next scan's SELECT.
                            If (bIsTimerTestToSend = True) Then
                                ' With emailing off the report is only run; else the user needs an
                                ' address and every mail setting must be filled in.
                                If (bOnlyReportsToRun = True) Or
                         (email_address_is_DBNULL = False And Not (
                         senderPassword = "" Or
                         senderEmail = "" Or
                         smtpServer = "" Or
                         portNumber < 0 Or portNumber > 65532 Or
                         returnemail = "")) Then

                                    If DEBUG_MODE_LINE_DETAIL = True Then
                                        System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": Sending on port #" & portNumber & " on " & smtpServer & vbCrLf)
                                    End If
                                    If DEBUG_MODE_LINE_DETAIL = True Then
                                        System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": senderEmail  = " & senderEmail & vbCrLf)
                                    End If

                                    ' Not bOnlyReportsToRun passes whether emailing is switched
                                    ' on; column 4 is the user id.
                                    Dim errmessage As String = Reports.sendReport(myReader.GetValue(0), myReader.GetValue(1),
                                                             myReader.GetValue(5),
                                                             iNumberOfDaysToGet, doSSL, returnemail, smtpServer, portNumber,
                                                             senderEmail, senderPassword, frequencyIndex, default_timespan,
                                                             Not bOnlyReportsToRun, myReader.GetValue(4))
                                    ' This log line appears only when emailing is on and
                                    ' line-detail logging is enabled.
                                    If DEBUG_MODE_LINE_DETAIL = True And bOnlyReportsToRun = False Then
                                        System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": """ & myReader.GetValue(1) & """ emailed to " & myReader.GetValue(5) & ", for " & myReader.GetValue(4) & " (" & myReader.GetValue(2) & ")" & vbCrLf)
                                    End If
                                    ' An empty return is treated as success, and the subscription
                                    ' keyed by column 3 is passed to
                                    ' DataAccess.UpdateSubscriptionTimestamp.
                                    If errmessage = "" Then
                                        'update subscription timestamp
                                        DataAccess.UpdateSubscriptionTimestamp(myReader.GetValue(3))
                                    ElseIf errmessage.ToLower.IndexOf("does not exist") > 0 Then
                                        'define subscription to be missing file?
                                        DataAccess.setMissing(myReader.GetValue(3))
                                    Else
                                        ' Any other message is only logged and the row stays as it
                                        ' was, so it is tried again next tick; a message that
                                        ' contains "does not exist" after its first character goes
                                        ' to DataAccess.setMissing instead.
                                        System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": " & errmessage & System.Environment.NewLine)
                                    End If
                                Else 'pEmail= Adress is nothing; perhaps it should not be?
                                    Dim blankpassword As String = ""
                                    If senderPassword = "" Then blankpassword = ", blank password "

                                    If IsDBNull(myReader.GetValue(5)) = False Then
                                        If Trim(myReader.GetValue(5).ToString) = "" Then
                                        End If
                                    End If
                                End If 'whether to consider this one for processing... modifed on 11-29-2010
                            End If
                        End If 'need to consider sending

                    End While 'end while loop
                    ' Reader, command and connection are released in this order only on the normal
                    ' path; an exception skips these lines and the Catch closes just the
                    ' connection.
                    myReader.Close()
                    firebirdCommand.Dispose()
                    mainDBconnection.Close()
                End If 'DB is open

            Else
                ' Written on every tick before the delivery time, without opening the database.
                System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": too early" & System.Environment.NewLine)
            End If


            'end of timer loop
            System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ":" & System.Environment.NewLine)

        Catch ex As Exception
            ' Any error ends this tick's scan: the connection is closed here, and the Finally still
            ' restarts the timer.
            If mainDBconnection IsNot Nothing Then mainDBconnection.Close()
            System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": Error in TimerFireEvent" & System.Environment.NewLine)
            System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": " & ex.ToString & System.Environment.NewLine)
        Finally
            ' This runs on every exit path, early returns included; the interval is read again, so
            ' a value saved in the meantime takes effect from this restart.
            skipProcessing = False
            localTimer.Interval = Constants.TIMER_INTERVAL
            localTimer.Start()
            If DEBUG_MODE_TIMER_FIRE Then
                System.IO.File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": EXIT " & Environment.NewLine)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fires on user clicks and also when Main_Load changes Checked, so the fields follow the
    ''' loaded setting; with emailing off, the mail fields and the delivery time are disabled.
    ''' </summary>
    Private Sub chkSendEmails_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSendEmails.CheckedChanged

        txtPassword.Enabled = chkSendEmails.Checked
        txtSenderEmail.Enabled = chkSendEmails.Checked
        txtPortNumber.Enabled = chkSendEmails.Checked
        txtWeblinkPortNumber.Enabled = chkSendEmails.Checked
        txtReturnAddress.Enabled = chkSendEmails.Checked
        txtSMTPserver.Enabled = chkSendEmails.Checked
        useSSL.Enabled = chkSendEmails.Checked
        DeliveryTime.Enabled = chkSendEmails.Checked

        If chkSendEmails.Checked = True Then
            chkSendEmails.ForeColor = Color.Green
        Else
            chkSendEmails.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Turns the four checkboxes into 1/0 flags and stores them through DataAccess.UpdateSettings;
    ''' the in-memory switches change only after that call succeeds, so a failed save leaves logging
    ''' as it was.
    ''' </summary>
    Private Sub SaveDebug_Click(sender As System.Object, e As System.EventArgs) Handles SaveDebug.Click

        Dim dataAccessFlag As Integer = 0
        Dim LineDetailsFlag As Integer
        Dim timerFlag As Integer = 0
        Dim milestonestFlag As Integer
        milestonestFlag = 0
        LineDetailsFlag = 0

        If chkDataAccess.Checked = True Then
            dataAccessFlag = 1
        End If
        If chkLineDetails.Checked = True Then
            LineDetailsFlag = 1
        End If
        If chkTimer.Checked = True Then
            timerFlag = 1
        End If
        If chkMilestones.Checked = True Then
            milestonestFlag = 1
        End If

        Try
            DataAccess.UpdateSettings(dataAccessFlag, LineDetailsFlag, timerFlag, milestonestFlag)
            DEBUG_MODE_DB = (dataAccessFlag = 1)
            DEBUG_MODE_KEY_MILESTONES = (milestonestFlag = 1)
            DEBUG_MODE_LINE_DETAIL = (LineDetailsFlag = 1)
            DEBUG_MODE_TIMER_FIRE = (timerFlag = 1)
        Catch ex As Exception
            MsgBox("Error updating settings: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the settings as key=value lines in the form Main_Load parses, updates the shared
    ''' fields the next scan reads, and then replaces config.zip with a new archive.
    ''' </summary>
    Private Sub saveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveButton.Click
        Try
            ' The old text file is removed first because the writer opens in append mode.
            If File.Exists(ConfigFileTXT) Then File.Delete(ConfigFileTXT)
            Dim myWriter As New StreamWriter(ConfigFileTXT, True)

            If chkSendEmails.Checked = True Then
                myWriter.WriteLine("sendemails" & "=1")
            Else
                myWriter.WriteLine("sendemails" & "=0")
            End If

            myWriter.WriteLine("senderemail" & "=" & txtSenderEmail.Text)
            myWriter.WriteLine("password" & "=" & txtPassword.Text)
            myWriter.WriteLine("smtpserver" & "=" & txtSMTPserver.Text)
            myWriter.WriteLine("portnumber" & "=" & txtPortNumber.Text)
            myWriter.WriteLine("weblinkport" & "=" & txtWeblinkPortNumber.Text)
            myWriter.WriteLine("returnemail" & "=" & txtReturnAddress.Text)
            ' HH:mm keeps only hours and minutes, which TimeSpan.Parse reads back at load.
            myWriter.WriteLine("deliverytime" & "=" & Format(DeliveryTime.Value, "HH:mm"))
            If useSSL.Checked = True Then
                myWriter.WriteLine("usessl" & "=1")
            Else
                myWriter.WriteLine("usessl" & "=0")
            End If
            ' The new interval reaches localTimer only when a tick's Finally restarts it.
            Constants.TIMER_INTERVAL = CLng(scanInterval.Value * Constants.ONE_MINUTE_IN_MILLISECONDS)
            myWriter.WriteLine("interval" & "=" & scanInterval.Value)
            myWriter.Close()
            File.AppendAllText(LogFileName, Format(Now, "hh:mm:sst").ToLower & ": " & "Updated Credentials File" & System.Environment.NewLine)

            'set global variables
            senderEmail = txtSenderEmail.Text
            senderPassword = txtPassword.Text
            smtpServer = txtSMTPserver.Text
            ' The text converts implicitly; a port that is not a number throws here, jumping to
            ' the Catch before config.zip is replaced, and Finally then removes the text file just
            ' written.
            portNumber = txtPortNumber.Text
            returnemail = txtReturnAddress.Text
            weblinkPortNumber = txtWeblinkPortNumber.Text
            doSSL = useSSL.Checked
            sendDeliveryTime = DeliveryTime.Value

            'NOTE: archieve BACKUPS as weblink may read it in at the same time we try to delete it here.
            If File.Exists(ConfigFile) = True Then
                ' Renaming rather than deleting keeps each earlier archive, named config.zip.bak
                ' followed by the tick count.
                File.Move(ConfigFile, ConfigFileBAK & Now.Ticks)
            End If

            Dim BasicProcessInfo As ProcessStartInfo
            BasicProcessInfo = New ProcessStartInfo

            'this block of code to deal with compression of file
            BasicProcessInfo.FileName = zipExeFileName
            BasicProcessInfo.WorkingDirectory = Constants.ROOT_FOLDER & "DorroTo\EmailCSV Service"
            ' The a command adds config.txt to a new config.zip in the working folder, where the
            ' old archive was just moved away.
            BasicProcessInfo.Arguments = " a config.zip -y -p config.txt"
            BasicProcessInfo.WindowStyle = ProcessWindowStyle.Hidden
            ' -p with no value makes 7-Zip read the password from its input, where no process list
            ' shows it.
            BasicProcessInfo.UseShellExecute = False
            BasicProcessInfo.CreateNoWindow = True
            BasicProcessInfo.RedirectStandardInput = True
            Dim Proc As Process = Process.Start(BasicProcessInfo)
            Proc.StandardInput.WriteLine("ZIP_PASSWORD_PLACEHOLDER")
            Proc.StandardInput.Close()
            ' Waiting here stops Finally from deleting config.txt before 7-Zip has read it.
            Proc.WaitForExit()
        Catch ex As Exception
            MsgBox("Unable to save results")
        Finally
            'remove the plain text settings file
            If File.Exists(ConfigFileTXT) = True Then File.Delete(ConfigFileTXT)
        End Try

    End Sub

    Private Sub settingsTab_Click(sender As Object, e As EventArgs) Handles settingsTab.Click
    End Sub
End Class
