Imports System
Imports System.Runtime.InteropServices
''' <summary>
''' COM message filter for Office automation calls. It retries calls the server rejects as busy
''' instead of failing them at once.
''' </summary>
Class MessageFilter
    Implements IOleMessageFilter
    <DllImport("Ole32.dll", EntryPoint:="CoRegisterMessageFilter")> _
    Private Shared Function CoRegisterMessageFilter(ByVal newFilter As IOleMessageFilter, ByRef oldFilter As IOleMessageFilter) As Integer
    End Function
    'Class initilization to set the message filter.
    Public Shared Sub Register()
        ' Ole32.dll exists only on Windows; elsewhere there is no COM and no filter to set.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return
        ' Registration is per thread, so it only affects calls made from the thread that calls
        ' Register.
        Dim filter As IOleMessageFilter = New MessageFilter()
        Dim oldFilter As IOleMessageFilter = Nothing
        ' The previously registered filter is returned in oldFilter and not kept.
        CoRegisterMessageFilter(filter, oldFilter)
    End Sub
    'Class release to unset the message filter.
    Public Shared Sub Revoke()
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return
        Dim oldFilter As IOleMessageFilter = Nothing
        ' Passing Nothing removes any filter from this thread.
        CoRegisterMessageFilter(Nothing, oldFilter)
    End Sub
    'IOleMessageFilter::HandleInComingCall
    Private Function HandleInComingCall(ByVal dwCallType As Integer, ByVal hTaskCaller As IntPtr, ByVal dwTickCount As Integer, ByVal lpInterfaceInfo As IntPtr) As Integer Implements IOleMessageFilter.HandleInComingCall
        'Return the flag SERVERCALL_ISHANDLED.
        Return 0
    End Function
    'IOleMessageFilter::RetryRejectedCall
    Private Function RetryRejectedCall(ByVal hTaskCallee As IntPtr, ByVal dwTickCount As Integer, ByVal dwRejectType As Integer) As Integer Implements IOleMessageFilter.RetryRejectedCall
        ' A return from 0 to 99 retries at once, so a server that keeps answering RETRYLATER is
        ' retried without limit. Any other reject type cancels.
        If dwRejectType = 2 Then
            ' Retry the thread call immediately if return >=0 &
            ' dwRejectType = SERVERCALL_RETRYLATER.
            Return 99
        End If
        'Too busy; cancel call.
        Return -1
    End Function
    'IOleMessageFilter::MessagePending
    Private Function MessagePending(ByVal hTaskCallee As IntPtr, ByVal dwTickCount As Integer, ByVal dwPendingType As Integer) As Integer Implements IOleMessageFilter.MessagePending
        'Return the flag PENDINGMSG_WAITDEFPROCESS.
        Return 2
    End Function
End Class
