Option Explicit On
Option Strict On

''' <summary>The start, the send-emails box, and the two Save buttons.</summary>
Public Class SettingsTests
    Implements IDisposable

    Public Sub New()
        TestRoot.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MainForm().Close()
    End Sub

    Private Shared Function Unzipped() As String
        ' 7z "e -so" writes config.txt from the passworded config.zip to standard output.
        Dim info As New ProcessStartInfo("7z", "e -so -p" & ZipPassword & " config.zip config.txt")
        info.WorkingDirectory = ServiceFolder
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using archiver As Process = Process.Start(info)
            ' The output is read to the end before WaitForExit, so a full output pipe cannot stall
            ' the archiver.
            Dim text As String = archiver.StandardOutput.ReadToEnd()
            archiver.WaitForExit()
            ' A nonzero exit code means the archive is missing, the password does not match, or
            ' config.txt is not inside.
            Assert.Equal(0, archiver.ExitCode)
            Return text
        End Using
    End Function

    <Fact>
    Public Sub StartShowsSavedSettingsAndLoggingSwitches()
        Dim form As Main = MainForm()
        form.Show()
        form.chkSendEmails.Checked = False
        form.txtSMTPserver.Text = "mail.example.test"
        form.txtPortNumber.Text = "2525"
        form.txtWeblinkPortNumber.Text = "8080"
        ' Only the time of day is kept; at the next start it is loaded as today at 19:30.
        form.DeliveryTime.Value = New Date(2020, 1, 1, 19, 30, 0)
        form.useSSL.Checked = True
        form.scanInterval.Value = 5
        form.saveButton.PerformClick()
        form.Close()
        ' The logging switches are set straight in the database, so the next start shows them
        ' without any Save being clicked.
        Execute("UPDATE CSV_SUBSCRIPTIONS_SETTINGS SET DEBUG_TIMER = 1, DEBUG_LINE_DETAIL = 1 WHERE ROWINDEX = 1")
        ' These globals are cleared so the assertions below can only pass if the values are read
        ' back from the saved file.
        Main.smtpServer = ""
        Constants.TIMER_INTERVAL = 600000

        form = MainForm()
        form.Show()
        Assert.False(form.chkSendEmails.Checked)
        ' With the box saved as off, the mail fields come up disabled at start.
        Assert.False(form.txtSMTPserver.Enabled)
        Assert.Equal("mail.example.test", form.txtSMTPserver.Text)
        Assert.Equal("mail.example.test", Main.smtpServer)
        Assert.Equal(2525, Main.portNumber)
        Assert.Equal(8080, Main.weblinkPortNumber)
        Assert.Equal(Today.AddHours(19).AddMinutes(30), Main.sendDeliveryTime)
        Assert.True(form.useSSL.Checked)
        Assert.Equal(5D, form.scanInterval.Value)
        ' The interval is kept in minutes and turned into milliseconds: 5 × 60000 = 300000.
        Assert.Equal(5L * 60000, Constants.TIMER_INTERVAL)
        Assert.True(form.chkTimer.Checked)
        Assert.True(form.chkLineDetails.Checked)
        Assert.False(form.chkDataAccess.Checked)
        ' The plain-text settings file must not remain on disk after saving or loading.
        Assert.False(File.Exists(ServiceFolder & "config.txt"))
    End Sub

    <Fact>
    Public Sub SendEmailsBoxEnablesTheMailFields()
        Dim form As Main = MainForm()
        form.Show()
        ' All eight mail controls follow the send-emails box together.
        Dim mailFields() As Control = {form.txtPassword, form.txtSenderEmail, form.txtPortNumber, form.txtWeblinkPortNumber,
                                       form.txtReturnAddress, form.txtSMTPserver, form.useSSL, form.DeliveryTime}
        form.chkSendEmails.Checked = False
        Assert.All(mailFields, Sub(field) Assert.False(field.Enabled))
        form.chkSendEmails.Checked = True
        Assert.All(mailFields, Sub(field) Assert.True(field.Enabled))
    End Sub

    <Fact>
    Public Sub SaveCompressesTheSettingsAndMovesTheOldFileAside()
        Dim form As Main = MainForm()
        form.Show()
        ' The first Save creates config.zip, so the second Save has a file to move aside; exactly
        ' one backup is expected.
        form.saveButton.PerformClick()
        form.txtSenderEmail.Text = "reports@example.test"
        form.txtPassword.Text = "secret"
        form.txtSMTPserver.Text = "127.0.0.1"
        form.txtPortNumber.Text = "2525"
        form.txtReturnAddress.Text = "replies@example.test"
        form.scanInterval.Value = 2
        form.DeliveryTime.Value = Today.AddHours(6)
        form.saveButton.PerformClick()

        Assert.Single(Directory.GetFiles(ServiceFolder, "config.zip.bak*"))
        Assert.False(File.Exists(ServiceFolder & "config.txt"))
        Dim saved As String = Unzipped()
        Assert.Contains("senderemail=reports@example.test", saved)
        Assert.Contains("password=secret", saved)
        Assert.Contains("smtpserver=127.0.0.1", saved)
        ' The interval is saved in minutes, not in milliseconds.
        Assert.Contains("interval=2", saved)
        Assert.Equal("reports@example.test", Main.senderEmail)
        Assert.Equal("127.0.0.1", Main.smtpServer)
        Assert.Equal(2525, Main.portNumber)
        Assert.Equal(Today.AddHours(6), Main.sendDeliveryTime)
        ' A 2-minute interval becomes 2 × 60000 = 120000 ms.
        Assert.Equal(2L * 60000, Constants.TIMER_INTERVAL)
    End Sub

    <Fact>
    Public Sub LoggingSaveWritesTheSwitches()
        Dim form As Main = MainForm()
        form.Show()
        form.mainTabs.SelectedTab = form.debugTab
        form.chkDataAccess.Checked = True
        form.chkMilestones.Checked = True
        form.SaveDebug.PerformClick()

        Dim dbgDB, dbgLine, dbgTimer, dbgMiles As Integer
        ' These two start at -1, so they pass only if getSettings really writes the zeros it
        ' reads.
        dbgLine = -1
        dbgTimer = -1
        DataAccess.getSettings(dbgDB, dbgLine, dbgTimer, dbgMiles)
        ' The values are in getSettings' order: data access, line detail, timer, milestones.
        Assert.Equal({1, 0, 0, 1}, {dbgDB, dbgLine, dbgTimer, dbgMiles})
    End Sub

End Class
