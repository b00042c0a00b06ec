Imports System.Runtime.InteropServices
''' <summary>
''' The COM interface IOleMessageFilter that MessageFilter implements.
''' </summary>
<ComImport(), Guid("00000016-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Interface IOleMessageFilter
    ''' <summary>
    ''' Declaration order is the vtable order COM calls through, so keep these three in sequence;
    ''' PreserveSig returns each Integer to COM as the result code instead of raising exceptions.
    ''' </summary>
    <PreserveSig()> Function HandleInComingCall(ByVal dwCallType As Integer, ByVal hTaskCaller As IntPtr, ByVal dwTickCount As Integer, ByVal lpInterfaceInfo As IntPtr) As Integer
    ''' <summary>
    ''' Under OLE rules, returning -1 cancels the rejected call; 0 or more retries it after that
    ''' many milliseconds.
    ''' </summary>
    <PreserveSig()> Function RetryRejectedCall(ByVal hTaskCallee As IntPtr, ByVal dwTickCount As Integer, ByVal dwRejectType As Integer) As Integer
    ''' <summary>
    ''' The result tells COM how to handle messages that arrive while an outgoing call waits.
    ''' </summary>
    <PreserveSig()> Function MessagePending(ByVal hTaskCallee As IntPtr, ByVal dwTickCount As Integer, ByVal dwPendingType As Integer) As Integer
End Interface
