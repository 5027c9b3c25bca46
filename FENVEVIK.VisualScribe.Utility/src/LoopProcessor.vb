' Reports progress during a long loop. The caller calls Start, then MoveToNextItem once per item,
' then StopIt. A Windows Forms timer only sets a flag on each tick. The next MoveToNextItem pumps
' messages, sees the flag, clears it and sends one progress line to the ScriptOutput. The result
' is at most one message per interval, however fast items arrive.
Imports FENVEVIK.VisualScribe.Engine
Imports System.Windows.Forms
Public Class LoopProcessor
    Dim WithEvents moTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' -1 means the total is unknown, which selects the count-only message without a percentage.
    ''' </summary>
    Dim mlMaxCount As Long = -1
    Dim moCurrentItem As Object
    Dim mlCount As Long = 0
    Dim mdStartTime As Date
    Dim moScript As ScriptOutput
    Dim mfIntervalSec As Single = 5
    Dim mbTimeLapsed As Boolean = False
    Dim msItemPluralName As String
    Public Sub New(ByVal voScript As ScriptOutput, Optional ByVal vsItemPluralName As String = "Items")
        moScript = voScript
        msItemPluralName = vsItemPluralName
    End Sub
    Public Property ItemPluralName() As String
        Get
            Return msItemPluralName
        End Get
        Set(ByVal Value As String)
            msItemPluralName = Value
        End Set
    End Property
    Public Property MaxCount() As Long
        Get
            Return mlMaxCount
        End Get
        Set(ByVal Value As Long)
            mlMaxCount = Value
        End Set
    End Property
    Public Property IntervalSec() As Single
        Get
            Return mfIntervalSec
        End Get
        Set(ByVal Value As Single)
            mfIntervalSec = Value
        End Set
    End Property
    Public ReadOnly Property CurrentItem() As Object
        Get
            Return moCurrentItem
        End Get
    End Property
    Public Sub Start()
        ' Any earlier timer is stopped and disposed first, so repeated Start calls leave only one
        ' timer running.
        Call StopIt()
        mlCount = 0
        moCurrentItem = Nothing
        mdStartTime = Now
        moTimer = New System.Windows.Forms.Timer
        ' The interval is converted to milliseconds. For example, the default 5 seconds gives
        ' 5000.
        moTimer.Interval = CInt(mfIntervalSec * 1000)
        moTimer.Enabled = True
    End Sub
    Public Sub StopIt()
        If moTimer IsNot Nothing Then
            moTimer.Enabled = False
            moTimer.Dispose()
        End If
        moTimer = Nothing
        moCurrentItem = Nothing
    End Sub
    Public Sub MoveToNextItem(ByVal voItem As Object)
        mlCount = mlCount + 1
        moCurrentItem = voItem
        Call pCheckForEvent()
    End Sub
    Public ReadOnly Property Position() As Long
        Get
            Return mlCount
        End Get
    End Property
    Private Sub pCheckForEvent()
        ' Tick is only raised when the message loop runs. Without DoEvents, a tight loop on the UI
        ' thread would never see the flag set.
        Application.DoEvents()
        If mbTimeLapsed Then
            mbTimeLapsed = False
            If mlMaxCount = -1 Then
                moScript.Notify(CStr(mlCount) & " " & msItemPluralName & " processed.")
            Else
                ' For example, 50 of 200 Items gives "50 / 200 Items processed (25 %)", because
                ' 50*100/200 is 25.
                moScript.Notify(CStr(mlCount) & " / " & CStr(mlMaxCount) & " " & msItemPluralName & " processed (" & CStr(CInt(mlCount * 100.0F / mlMaxCount)) & " %)")
            End If
        End If
    End Sub

    Private Sub moTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles moTimer.Tick
        mbTimeLapsed = True
    End Sub
End Class
