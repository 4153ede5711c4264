Option Explicit On
Option Strict On

''' <summary>The delivery scan, run by the form's timer, and the rules it rests on.</summary>
Public Class ScanTests
    Implements IDisposable

    Public Sub New()
        ' Each test starts with no saved settings, no archive folder, empty subscription and user
        ' tables, and all logging switches off.
        TestRoot.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the form stops its timer, so no scan from this test can run on into the next
        ' one.
        MainForm().Close()
    End Sub

    Private Shared Function Archived(ByVal userId As Integer) As String
        ' This builds the same archive name that sendReport makes, in the folder AddSubscription
        ' gives each user.
        Return Root & "archive/user" & userId & "/sales" & Format(Now, "_MM_dd_yyyy") & ".csv"
    End Function

    <Fact>
    Public Sub ScanArchivesMailsAndStampsDueReports()
        ' Only mail logged after this offset counts, so mail from earlier tests cannot satisfy the
        ' checks.
        Dim mailBefore As Integer = TextOf(MailLog).Length
        ' Subscription 1 was never sent and is also forced, and subscription 2 asks for a report
        ' WebLink does not hold.
        AddSubscription(1, 1, "sales.csv", Constants.DAILY, Nothing, forceSend:=1)
        AddSubscription(2, 2, "missing.csv", Constants.DAILY, Nothing)
        Dim form As Main = StartScan()

        ' The missing report is flagged in REPORT_MISSING rather than stamped, which is what the
        ' "does not exist" result from sendReport leads to.
        Assert.True(WaitFor(Function() Stamped(1) AndAlso CInt(Column("REPORT_MISSING", 2)) = 1))
        ' Once a forced row has been sent, its FORCE_SEND flag is cleared.
        Assert.Equal(0, CInt(Column("FORCE_SEND", 1)))
        Assert.False(Stamped(2))
        Assert.Equal("region,total" & vbLf & "north,12" & vbLf, File.ReadAllText(Archived(1)))
        Dim mail As String = TextOf(MailLog).Substring(mailBefore)
        Assert.Contains("To: user1@example.test", mail)
        Assert.Contains("sales" & Format(Now, "_MM_dd_yyyy") & ".csv", mail)

        ' With the send-emails box off the report is only archived.
        form.chkSendEmails.Checked = False
        ' This row is added after the box is switched off, so the next scan archives it but sends
        ' no mail to user3.
        AddSubscription(3, 3, "sales.csv", Constants.DAILY, Nothing)
        Assert.True(WaitFor(Function() Stamped(3)))
        Assert.True(File.Exists(Archived(3)))
        Assert.DoesNotContain("user3@example.test", TextOf(MailLog).Substring(mailBefore))
    End Sub

    <Fact>
    Public Sub FrequencyRulesFollowTheDate()
        ' A last send 100 days back is old enough that every frequency's previous period is over,
        ' so only the weekday or month rule decides.
        Dim longAgo As Date = Today.AddDays(-100)
        AddSubscription(1, 1, "sales.csv", Constants.DAILY, longAgo)
        AddSubscription(2, 1, "sales.csv", Constants.WEEKLY_MONDAY, longAgo)
        AddSubscription(3, 1, "sales.csv", Constants.WEEKLY_SATURDAY, longAgo)
        AddSubscription(4, 1, "sales.csv", Constants.TWICE_MONTHLY, longAgo)
        AddSubscription(5, 1, "sales.csv", Constants.TWICE_MONTHLY, Today.AddDays(-1))
        AddSubscription(6, 1, "sales.csv", Constants.MONTHLY, Today.AddYears(-1))
        AddSubscription(7, 1, "sales.csv", Constants.MONTHLY, New Date(Now.Year, Now.Month, 1))
        AddSubscription(8, 1, "sales.csv", Constants.QUARTERLY, longAgo)
        AddSubscription(9, 1, "sales.csv", Constants.QUARTERLY, New Date(Now.Year, Now.Month, 1))
        StartScan().chkSendEmails.Checked = False

        Assert.True(WaitFor(Function() Stamped(1) AndAlso Stamped(4) AndAlso Stamped(6)))
        ' Weekly rows are due only on their own weekday, even when the last send is long past.
        Assert.Equal(Now.DayOfWeek = DayOfWeek.Monday, Stamped(2))
        Assert.Equal(Now.DayOfWeek = DayOfWeek.Saturday, Stamped(3))
        ' A twice-monthly row sent yesterday is due again only on the 1st or the 16th.
        Assert.Equal(Now.Day = 1 OrElse Now.Day = 16, Stamped(5))
        ' A monthly row already sent on the first of this month is not due again.
        Assert.False(Stamped(7))
        ' An old quarterly row is due only in January, April, July or October, the months where
        ' Month Mod 3 is 1.
        Assert.Equal(Now.Month Mod 3 = 1, Stamped(8))
        Assert.False(Stamped(9))
    End Sub

    <Fact>
    Public Sub ForcedRowsAreSentAndRowsSentTodayAreSkipped()
        ' The weekly day chosen is never today, so row 1 can only go out because it is forced.
        Dim notToday As Double = If(Now.DayOfWeek = DayOfWeek.Monday, Constants.WEEKLY_SATURDAY, Constants.WEEKLY_MONDAY)
        AddSubscription(1, 1, "sales.csv", notToday, Today.AddDays(-3), forceSend:=1)
        AddSubscription(2, 1, "sales.csv", Constants.DAILY, Today, forceSend:=1)
        ' Row 3 was sent at midnight today and is not forced, so its LASTSEND must stay at exactly
        ' Today; Stamped would need a later time.
        AddSubscription(3, 1, "sales.csv", Constants.DAILY, Today)
        StartScan().chkSendEmails.Checked = False

        Assert.True(WaitFor(Function() Stamped(1) AndAlso Stamped(2)))
        Assert.Equal(0, CInt(Column("FORCE_SEND", 1)) + CInt(Column("FORCE_SEND", 2)))
        Assert.Equal(Today, CDate(Column("LASTSEND", 3)))
    End Sub

    <Fact>
    Public Sub DeliveryTimeHoldsTheScanUntilItsTime()
        AddSubscription(1, 1, "sales.csv", Constants.DAILY, Nothing)
        StartScan().chkSendEmails.Checked = False
        Dim logBefore As Integer = TextOf(Main.LogFileName).Length
        ' At 23:59 the scan should only log "too early"; the If skips this check when the test
        ' itself runs after 23:59.
        Main.sendDeliveryTime = Today.AddHours(23).AddMinutes(59)
        If Now < Main.sendDeliveryTime Then
            Assert.True(WaitFor(Function() TextOf(Main.LogFileName).Substring(logBefore).Contains("too early")))
            Assert.False(Stamped(1))
        End If

        ' A delivery time of midnight has already passed, so the next tick sends.
        Main.sendDeliveryTime = Today
        Assert.True(WaitFor(Function() Stamped(1)))
    End Sub

End Class
