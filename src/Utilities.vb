Option Explicit On
Option Strict On

Module Utilities

    ''' <summary>
    ''' Returns the id of the first running process with this name, or 0 when none runs.
    ''' </summary>
    Public Function findOtherInstanceByName(ByVal processName As String) As Integer
        Dim found() As Process = Process.GetProcessesByName(processName)
        If found.Length = 0 Then
            Return 0
        End If
        Return found(0).Id
    End Function

End Module
