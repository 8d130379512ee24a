''' <summary>
''' Holds a counter that JobTimer steps by one per call, wrapping after 60000; InitTimer starts
''' FrmMain.TimWait ticking every second.
''' </summary>
Module modTimer

    Private timWait As Integer

    Public Sub InitTimer()

        With FrmMain.TimWait
            .Interval = 1000
            .Enabled = True
        End With

    End Sub

    Public Sub JobTimer()
        ' Values run 0 to 60000; the call after reaching 60000 resets it to 0.
        If timWait = 60000 Then
            timWait = 0
        Else
            timWait += 1
        End If
    End Sub

    Public Sub ClrTimWait()
        timWait = 0
    End Sub

    Public Function GetTimWait() As Integer
        Return timWait
    End Function

End Module
