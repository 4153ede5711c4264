' Holds the install folder paths, the timer period and the day counts between report re-sends that
' the rest of the program reads.
Option Explicit On
Option Strict On

Module Constants

	''' <summary>
	''' openDB appends the database file's relative path to this value, so changing it moves the
	''' database it opens.
	''' </summary>
	Public ROOT_FOLDER As String = "C:\Program Files\"
	Public PROGRAM_FILES_PATH_x86 As String = "C:\Program Files (x86)\"
	Public PROGRAM_FILES_PATH_NOx86 As String = "C:\Program Files\"

	Public Const ONE_MINUTE_IN_MILLISECONDS As Integer = 60000

	Public TIMER_INTERVAL As Long = 600000	'= timer events every 10 minutes

	'number of days between re-sends of reports
	Public Const DAILY As Double = 1.0
	Public Const WEEKLY_MONDAY As Double = 7.1
	Public Const WEEKLY_SATURDAY As Double = 7.6
	Public Const TWICE_MONTHLY As Double = 15.0
	Public Const MONTHLY As Double = 30.0
	Public Const QUARTERLY As Double = 90.0

End Module
