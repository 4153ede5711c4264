Option Explicit On
Option Strict On

Imports FirebirdSql.Data.FirebirdClient

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The root folder that scripts/setup.sh lays out for the tests, with its database, and the
''' helpers that the tests share.
''' </summary>
Module TestRoot

    Public Const Root As String = "/tmp/srs-tests/"
    Public Const ServiceFolder As String = Root & "DorroTo/EmailCSV Service/"
    Public Const MailLog As String = "/tmp/aiosmtpd.log"
    Public Const ZipPassword As String = "ZIP_PASSWORD_PLACEHOLDER"

    ''' <summary>
    ''' Points the program at the test root, with no saved settings, no subscriptions and all
    ''' logging switches off.
    ''' </summary>
    Public Sub Reset()
        Constants.PROGRAM_FILES_PATH_x86 = Root
        Constants.ROOT_FOLDER = Root
        Constants.TIMER_INTERVAL = 600000
        For Each saved As String In Directory.GetFiles(ServiceFolder, "config.*")
            File.Delete(saved)
        Next
        If Directory.Exists(Root & "archive") Then Directory.Delete(Root & "archive", True)
        Execute("DELETE FROM CSV_SUBSCRIPTIONS")
        Execute("DELETE FROM USERS")
        Execute("UPDATE CSV_SUBSCRIPTIONS_SETTINGS SET DEBUG_DATA_ACCESS = 0, DEBUG_TIMER = 0, DEBUG_LINE_DETAIL = 0, DEBUG_MILESTONES = 0")
    End Sub

    ''' <summary>The program's own form, as My.Forms hands it out.</summary>
    Public Function MainForm() As Main
        Return Global.ScheduledReportsSettings.My.MyProject.Forms.Main
    End Function

    Public Sub Execute(ByVal sql As String, ParamArray values() As Object)
        Dim connection As FbConnection = Nothing
        Assert.True(DataAccess.openDB(connection))
        Try
            Using command As New FbCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@P" & i, If(values(i), DBNull.Value))
                Next
                command.ExecuteNonQuery()
            End Using
        Finally
            connection.Close()
        End Try
    End Sub

    Public Function Column(ByVal name As String, ByVal subIndex As Integer) As Object
        Dim connection As FbConnection = Nothing
        Assert.True(DataAccess.openDB(connection))
        Try
            Using command As New FbCommand("SELECT " & name & " FROM CSV_SUBSCRIPTIONS WHERE SUBINDEX = @P0", connection)
                command.Parameters.AddWithValue("@P0", subIndex)
                Return command.ExecuteScalar()
            End Using
        Finally
            connection.Close()
        End Try
    End Function

    ''' <summary>True once the scan has stamped LASTSEND with a time after today's midnight.</summary>
    Public Function Stamped(ByVal subIndex As Integer) As Boolean
        Dim lastSend As Object = Column("LASTSEND", subIndex)
        Return Not IsDBNull(lastSend) AndAlso CDate(lastSend) > Today
    End Function

    ''' <summary>Adds a subscription of user userId (user1@example.test, ...) to a report.</summary>
    Public Sub AddSubscription(ByVal subIndex As Integer, ByVal userId As Integer, ByVal fileName As String,
                               ByVal freqIndex As Double, ByVal lastSend As Object, Optional ByVal forceSend As Integer = 0)
        Execute("UPDATE OR INSERT INTO USERS (USER_ID, USER_EMAIL) VALUES (@P0, @P1)", userId, "user" & userId & "@example.test")
        Execute("INSERT INTO CSV_SUBSCRIPTIONS (SUBINDEX, USER_ID, LOCATION, FILENAME, FREQUENCY, FREQINDEX, LASTSEND, FORCE_SEND) " &
                "VALUES (@P0, @P1, @P2, @P3, @P4, @P5, @P6, @P7)",
                subIndex, userId, Root & "archive/user" & userId, fileName, "", freqIndex, lastSend, forceSend)
    End Sub

    ''' <summary>
    ''' Opens the form and saves settings that mail through the local mail server and fetch from
    ''' the WebLink stand-in, with sales.csv the one report it holds; the scan runs every half second.
    ''' </summary>
    Public Function StartScan() As Main
        File.WriteAllText(Root & "DorroTo/WebLink/sales.csv", "region,total" & vbLf & "north,12" & vbLf)
        Constants.TIMER_INTERVAL = 500
        Dim form As Main = MainForm()
        form.Show()
        form.txtSenderEmail.Text = "reports@example.test"
        form.txtPassword.Text = "secret"
        form.txtSMTPserver.Text = "127.0.0.1"
        form.txtPortNumber.Text = "2525"
        form.txtReturnAddress.Text = "replies@example.test"
        form.DeliveryTime.Value = Today
        form.saveButton.PerformClick()
        Constants.TIMER_INTERVAL = 500
        Return form
    End Function

    ''' <summary>Lets the form's timer tick until the condition holds, for at most a minute.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Now.AddSeconds(60)
        Do Until condition()
            If Now > deadline Then Return False
            For i As Integer = 1 To 5
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            Next
        Loop
        Return True
    End Function

    Public Function TextOf(ByVal fileName As String) As String
        If Not File.Exists(fileName) Then Return ""
        Return File.ReadAllText(fileName)
    End Function

End Module
