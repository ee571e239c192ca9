Module w32_wait

    Private Declare Function MsgWaitForMultipleObjects Lib "user32" (ByVal nCount As Integer, ByRef pHandles As Integer, ByVal fWaitAll As Integer, ByVal dwMilliseconds As Integer, ByVal dwWakeMask As Integer) As Integer
    Private Declare Function GetTickCount Lib "kernel32" () As Integer

    Const STATUS_TIMEOUT = &H102
    Const INFINITE As Short = -1

    Const QS_KEY = &H1
    Const QS_MOUSEMOVE = &H2
    Const QS_MOUSEBUTTON = &H4
    Const QS_POSTMESSAGE = &H8
    Const QS_TIMER = &H10
    Const QS_PAINT = &H20
    Const QS_SENDMESSAGE = &H40
    Const QS_HOTKEY = &H80
    Const QS_ALLINPUT = True

    Function MsgWaitObj(ByRef Interval As Integer, Optional ByRef hObj As Integer = 0, Optional ByRef nObj As Integer = 0) As Integer
        Dim ret, TickCount As Integer
        Dim Remaining As Integer
        If Interval <> -1 Then TickCount = GetTickCount()

        On Error Resume Next

        TickCount = TickCount + Interval
        If Err.Number Then
            TickCount = TickCount + &H80000000 + Interval + &H80000000
            On Error GoTo 0
        Else
            Remaining = -1
        End If

        Do
            If Interval <> -1 Then Remaining = GetTickCount()

            On Error Resume Next
            Remaining = TickCount - Remaining
            If Err.Number Then

                Remaining = TickCount - &H80000000 - (Remaining + &H80000000)
                On Error GoTo 0
                If Remaining < 0 Then
                    ret = STATUS_TIMEOUT
                    Exit Do
                End If
            End If

            ret = MsgWaitForMultipleObjects(nObj, hObj, False, Remaining, -1)

            System.Windows.Forms.Application.DoEvents()

        Loop Until ret <> nObj

        MsgWaitObj = ret

    End Function

End Module
