''' <summary>
''' Tracks one pending bet callback. The constructor gives it a sequential id, registers it in a
''' shared table and arms a one-shot timer that removes it after ten minutes. Three
''' betCallBackResetEvent gates let other threads wait for processing stages. invokeCallBack runs
''' the delegate and opens the processed gate, while replaceCallBack hands the waiting role to a
''' freshly registered callback and releases everything blocked on the old one.
''' betCallBackResetEvent pairs a ManualResetEvent with a flag so its state can be read without
''' blocking.
''' </summary>
Public Class BetCallBack
    Public processed As New betCallBackResetEvent()
    Public preProcess As New betCallBackResetEvent()
    Public minBetProcessed As New betCallBackResetEvent()
    Public callBackId As Long
    Public betDelay As Integer
    Public ignoreWaitMinBet As Boolean
    Public disposeTimer As Threading.Timer

    Private Shared nextCallBackId As Long
    Private Shared nextCallBackIdSync As New Object

    Public Delegate Sub callBackDeleg(ByVal ref As Long, ByVal selecId As Integer, ByVal avgPriceMatched As Decimal, ByVal sizeMatched As Decimal, ByVal resultCode As String, ByVal token As String, ByVal tabIndex As Integer)

    Public Shared pendingCallBacks As New Hashtable
    Private callBack_ As callBackDeleg

    Public Sub New(ByVal callBack As callBackDeleg, ByVal inPlayDelay As Integer, ByVal setProcessed As Boolean)
        callBack_ = callBack
        betDelay = inPlayDelay

        If setProcessed Then processed.setEvent()

        ' The same lock guards id allocation and table writes, because Hashtable allows only one
        ' writer at a time; ids run 0, 1, 2 and so on.
        SyncLock nextCallBackIdSync
            callBackId = nextCallBackId
            nextCallBackId = nextCallBackId + 1
            pendingCallBacks.Add(callBackId.ToString(), Me)
        End SyncLock

        ' A due time of 600000 ms with period -1 fires disposeCallBack once, so the entry leaves
        ' pendingCallBacks then even if it was never invoked.
        disposeTimer = New Threading.Timer(AddressOf disposeCallBack, Nothing, 10 * 60 * 1000, -1) 'cleans up in ten minutes
    End Sub

    Public Function replaceCallBack(ignoreMinBet As Boolean, setProcessed As Boolean, setPreProcessed As Boolean, setMinBetProcessed As Boolean) As BetCallBack
        Dim newCallBack As New BetCallBack(callBack_, betDelay, False)
        newCallBack.ignoreWaitMinBet = ignoreMinBet
        If setProcessed Then newCallBack.processed.setEvent()
        If setPreProcessed Then newCallBack.preProcess.setEvent()
        If setMinBetProcessed Then newCallBack.minBetProcessed.setEvent()
        ' The old gates are set only after the new callback is built, so threads waiting on them
        ' wake up once their replacement exists.
        processed.setEvent()
        preProcess.setEvent()
        minBetProcessed.setEvent()
        Return newCallBack
    End Function

    Private Sub disposeCallBack(state As Object)
        disposeTimer.Dispose()
        dispose()
    End Sub

    Public Sub invokeCallBack(ref As Long, selecId As Integer, avgPriceMatched As Decimal, sizeMatched As Decimal, resultCode As String, token As String, tabIndex As Integer)
        If Not IsNothing(callBack_) Then
            callBack_.Invoke(ref, selecId, avgPriceMatched, sizeMatched, resultCode, token, tabIndex)
        End If
        processed.setEvent()
    End Sub

    Private Sub dispose()
        SyncLock nextCallBackIdSync
            pendingCallBacks.Remove(callBackId.ToString())
        End SyncLock
    End Sub
End Class

Public Class betCallBackResetEvent
    Dim cbResetEvent As New Threading.ManualResetEvent(False) 'Initially not set

    Private isSet_ As Boolean

    Public Sub setEvent()
        cbResetEvent.Set()
        isSet_ = True
    End Sub

    Public Sub resetEvent()
        cbResetEvent.Reset()
        isSet_ = False
    End Sub

    Public Sub waitEvent()
        cbResetEvent.WaitOne()
    End Sub

    Public ReadOnly Property isSet() As Boolean
        Get
            Return isSet_
        End Get
    End Property
End Class
