' Holds the Firebird data access: each public routine opens its own connection through openDB,
' runs one parameterised statement and closes the connection in its Finally block. UpdateSettings
' and getSettings both work on the single settings row with ROWINDEX = 1. setMissing and
' UpdateSubscriptionTimestamp change one CSV_SUBSCRIPTIONS row chosen by SUBINDEX. Failures come
' back as False, or as unchanged outputs, rather than as exceptions.
Option Explicit On
Option Strict On

Imports FirebirdSql.Data.FirebirdClient

Module DataAccess

    ''' <summary>
    ''' Line_Detail is the second argument but is bound to DEBUG_LINE_DETAIL, so callers must match
    ''' the arguments by name rather than by column order. It returns True only after
    ''' ExecuteNonQuery runs. On an exception it shows a message box, then falls through to return
    ''' bSuccess, which is still False.
    ''' </summary>
    Public Function UpdateSettings(ByVal Database_Events As Integer, ByVal Line_Detail As Integer, ByVal Timer_Events As Integer, ByVal Milestones As Integer) As Boolean

		Dim strSQL As String
		Dim bSuccess As Boolean = False
		' openDB takes this ByRef and replaces it with its own connection, so the object created
		' here is never opened.
		Dim dbConnect As FbConnection = New FbConnection

        Try
			If (openDB(dbConnect)) Then
				strSQL = "UPDATE CSV_SUBSCRIPTIONS_SETTINGS SET  DEBUG_DATA_ACCESS = @DEBUG_DATA_ACCESS, DEBUG_TIMER = @DEBUG_TIMER, DEBUG_LINE_DETAIL = @DEBUG_LINE_DETAIL" &
						   ", DEBUG_MILESTONES = @DEBUG_MILESTONES WHERE (ROWINDEX = 1)"
				Dim dbCommand As FbCommand = New FbCommand(strSQL, dbConnect)
				dbCommand.Parameters.AddWithValue("@DEBUG_DATA_ACCESS", Database_Events)
				dbCommand.Parameters.AddWithValue("@DEBUG_TIMER", Timer_Events)
				dbCommand.Parameters.AddWithValue("@DEBUG_LINE_DETAIL", Line_Detail)
				dbCommand.Parameters.AddWithValue("@DEBUG_MILESTONES", Milestones)

				dbCommand.ExecuteNonQuery()
			Else
				Return False
			End If

			Return True

		Catch ex As Exception
            MsgBox("Error updating program settings: " & ex.Message)
        Finally
            ' Finally runs even after Return True or Return False, so the connection is closed on
            ' every path.
            If (dbConnect IsNot Nothing) Then
                dbConnect.Close()
            End If
        End Try
        Return bSuccess
    End Function
    ''' <summary>
    ''' Sets REPORT_MISSING to 1 on the row matching subindex. Exceptions are swallowed and the
    ''' function value keeps its initial False. A subindex that matches no row still returns True.
    ''' </summary>
    Public Function setMissing(ByVal subindex As Integer) As Boolean
        Dim strSQL As String
        setMissing = False
        Dim dbConnect As FbConnection = New FbConnection
        Try
            If (openDB(dbConnect)) Then

                strSQL = "UPDATE CSV_SUBSCRIPTIONS SET REPORT_MISSING = 1 WHERE (SUBINDEX = @SUBINDEX)"

                Dim dbCommand As FbCommand = New FbCommand(strSQL, dbConnect)
                dbCommand.Parameters.AddWithValue("@SUBINDEX", subindex)
                dbCommand.ExecuteNonQuery()
            Else
                Return False
            End If

            Return True

        Catch ex As Exception

        Finally

            If (dbConnect IsNot Nothing) Then
                dbConnect.Close()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Sets LASTSEND to the database server's CURRENT_TIMESTAMP and resets FORCE_SEND to 0 for one
    ''' subscription. Errors are silent and give False, just as in setMissing.
    ''' </summary>
    Public Function UpdateSubscriptionTimestamp(ByVal subindex As Integer) As Boolean
        Dim strSQL As String
        UpdateSubscriptionTimestamp = False
        Dim dbConnect As FbConnection = New FbConnection
        Try
            If (openDB(dbConnect)) Then

                strSQL = "UPDATE CSV_SUBSCRIPTIONS SET LASTSEND = CURRENT_TIMESTAMP, FORCE_SEND = 0 WHERE (SUBINDEX = @SUBINDEX)"

                Dim dbCommand As FbCommand = New FbCommand(strSQL, dbConnect)
                dbCommand.Parameters.AddWithValue("@SUBINDEX", subindex)
                dbCommand.ExecuteNonQuery()
            Else
                Return False
            End If

            Return True

        Catch ex As Exception

        Finally

            If (dbConnect IsNot Nothing) Then
                dbConnect.Close()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Builds the connection string from ROOT_FOLDER plus a fixed file path, replaces the caller's
    ''' connection and opens it. The caller owns the result and must close it. Any exception shows
    ''' its full text and leaves the return value False.
    ''' </summary>
    Public Function openDB(ByRef thisConnection As FbConnection) As Boolean

        Try
            openDB = False

            Dim strConnectionString As String
            Dim connectionBuilder As New FbConnectionStringBuilder
            With connectionBuilder
                .DataSource = "localhost"
                .Database = ROOT_FOLDER + "DorroTo\WebLink\System.3\_WEBLINK.FDB"
                .UserID = "SYSDBA"
                .Password = "YOUR_DB_PASSWORD"
                .Dialect = 3
            End With

            strConnectionString = connectionBuilder.ToString()

            'This connection should be closed by the calling module
            thisConnection = New FbConnection(strConnectionString)
            thisConnection.Open()

            ' Returns True only when the connection actually reports Open, not merely when no
            ' exception was thrown.
            openDB = (thisConnection.State = ConnectionState.Open)

            Exit Function
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Copies the four debug flags into the ByRef arguments. If the database won't open, the row is
    ''' missing or a read fails, the arguments keep whatever values the caller passed in.
    ''' </summary>
    Public Sub getSettings(ByRef dbgDB As Integer, ByRef dbgLine As Integer, ByRef dbgTimer As Integer, ByRef dbgMiles As Integer)

        Dim conn As FbConnection = Nothing
        Dim cmd As FbCommand = Nothing
        Dim dataReader As FbDataReader = Nothing

        Try
            If Not openDB(conn) Then
                MsgBox("Could not open Database")
                Exit Sub
            End If

            Dim sql As String = "SELECT DEBUG_DATA_ACCESS , DEBUG_TIMER , DEBUG_MILESTONES , DEBUG_LINE_DETAIL  FROM CSV_SUBSCRIPTIONS_SETTINGS WHERE ROWINDEX = 1"
            cmd = New FbCommand(sql, conn)

            dataReader = cmd.ExecuteReader

			' Only the first matching row is read; when ROWINDEX 1 is absent no output is
			' assigned.
			If dataReader.Read Then
                dbgDB = CInt(dataReader.Item("DEBUG_DATA_ACCESS"))
                dbgLine = CInt(dataReader.Item("DEBUG_LINE_DETAIL"))
                dbgMiles = CInt(dataReader.Item("DEBUG_MILESTONES"))
                dbgTimer = CInt(dataReader.Item("DEBUG_TIMER"))
            End If


        Catch ex As Exception

        Finally
            If (conn IsNot Nothing) Then
                conn.Close()
            End If
            If (dataReader IsNot Nothing) Then
                dataReader.Close()
            End If
        End Try
    End Sub

End Module
