' Holds the state the main window keeps: two session strings, references to three remoting server
' objects and an IPC channel, tree-selection flags, the designer-created menu and status bar
' controls, icons, a stopwatch, and the events other code can subscribe to. Native user32 and
' gdi32 functions are imported to find the window under a point, show and focus windows, load
' cursors from files and copy pixels between device contexts. WindowFromPoint is the one member
' with a body. It tries the native lookup first and walks the managed control tree only when the
' native binding cannot be loaded. Because Main is Partial, every field declared here can be used
' by every part of the class.
Imports Sports_Bet_Server.Betfair_API_V57.Betting
Imports System.Web
Imports System.Web.Services
Imports Sports_Bet_Server.Betfair_API_V57.Global

Imports Betting_Assistant.MyCollections
Imports System.Threading
Imports System.Net.Http.Headers
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Communication.ComPort
Imports System.ComponentModel
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Ipc
Imports IRemoteLib

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Dim calcMatchedThread As Thread

    Public bfSessionToken__ As String
    Dim loginSuccessURL As String

    Public bfSessionToken_ As String

    Public selectMarketTreeFrm As SelectMarketTreeForm

    Public newTabNode As eventTreeNode

    Public ignoreMarketSelect As Boolean

    Public server As RemoteLibRemoting
    Public newServer As RemoteLibNew
    Public serverRemoting As IRemoteLib.IRemoteLib
    Dim autoRefreshBalance As Boolean
    Dim tokenSource As Byte
    Dim closeSilently As Boolean
    Dim formImage As Image
    Dim shouldClose As Boolean


    ''' <summary>
    ''' Alias binds the managed name WindowFromPointNative to the user32 export WindowFromPoint,
    ''' which leaves the name WindowFromPoint free for the wrapper below. The POINTSTRUC is passed
    ''' ByVal because the native function takes its point by value, not through a pointer.
    ''' </summary>
    Private Declare Function WindowFromPointNative Lib "user32.dll" Alias "WindowFromPoint" (ByVal pt As betfairTabPage.POINTSTRUC) As IntPtr

    ''' <summary>
    ''' Where user32 lacks the entry point (Mono), the control under the point is found among the
    ''' program's own open windows, the one opened last first: the innermost visible control of
    ''' the first window that holds the point, or IntPtr.Zero where none does.
    ''' </summary>
    Private Shared Function WindowFromPoint(ByVal pt As betfairTabPage.POINTSTRUC) As IntPtr
        ' Catching TypeLoadException covers both DllNotFoundException and
        ' EntryPointNotFoundException, since both derive from it. A missing library or a missing
        ' export therefore lands in the fallback, while any other exception propagates to the
        ' caller.
        Try
            Return WindowFromPointNative(pt)
        Catch ex As TypeLoadException
            ' The struct's x and y are screen coordinates, and every later test converts from this
            ' screen point.
            Dim p As New Point(pt.x, pt.y)
            ' Application.OpenForms lists forms in the order they were opened, so counting down
            ' visits the most recently opened form first. With two overlapping forms, this order,
            ' not the on-screen Z order, decides which one is searched.
            For i = Application.OpenForms.Count - 1 To 0 Step -1
                Dim c As Control = Application.OpenForms(i)
                ' ClientRectangle excludes borders and the title bar, so a point on a form's
                ' caption fails this test and that form is skipped. Forms that are not visible are
                ' skipped as well.
                If Not c.Visible OrElse Not c.RectangleToScreen(c.ClientRectangle).Contains(p) Then Continue For
                ' GetChildAtPoint returns only a direct child, so the point must be converted into
                ' each control's own client coordinates before it is asked. Invisible children are
                ' passed over.
                Dim child As Control = c.GetChildAtPoint(c.PointToClient(p), GetChildAtPointSkip.Invisible)
                Do Until IsNothing(child)
                    c = child
                    child = c.GetChildAtPoint(c.PointToClient(p), GetChildAtPointSkip.Invisible)
                Loop
                ' Reading Handle creates the window handle if the control does not have one yet,
                ' so the found control yields a handle rather than zero.
                Return c.Handle
            Next
            ' Reached when no form is open or no visible form's client area contains the point.
            Return IntPtr.Zero
        End Try
    End Function

    ''' <summary>
    ''' Auto lets the runtime choose ANSI or Unicode marshaling for the platform, which governs how
    ''' LoadCursorFromFile's file name string is passed.
    ''' </summary>
    Private Declare Auto Function ShowWindow Lib "user32.dll" (ByVal handle As IntPtr, ByVal hideType As ShowWindowType) As Int32
    Private Declare Auto Function SetForegroundWindow Lib "user32.dll" (ByVal handle As IntPtr) As Boolean
    Private Declare Auto Function LoadCursorFromFile Lib "user32.dll" (ByVal lpFileName As String) As IntPtr
    ''' <summary>
    ''' BitBlt copies a pixel rectangle from the source device context to the destination one. Its
    ''' dwRop argument takes a raster operation such as the SRCCOPY constant declared below.
    ''' </summary>
    Private Declare Auto Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean

    Public ignoreMarketTreeExpand As Boolean
    Dim newHour As Boolean
    Public lastSelectedNode As TreeNode
    Dim appMutex As Threading.Mutex
    Public ignoreTreeMouseUp As Boolean
    ''' <summary>
    ''' A Microsoft.VisualBasic Collection is 1-based, and its string keys compare
    ''' case-insensitively, unlike most .NET collections.
    ''' </summary>
    Dim raceTimes As Collection

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' WithEvents lets methods bind to these controls' events through Handles clauses. Assigning a
    ''' different object to such a field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As MarketsTabControl
    Friend WithEvents LastAction As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel8 As System.Windows.Forms.StatusBarPanel
    Dim marketsAutoLoaded As Boolean


    Dim layBot1 As LayInRunningBot1

    Public crossHairCursor As System.Windows.Forms.Cursor
    ''' <summary>
    ''' In VB, RaiseEvent on an event with no subscribers does nothing, so raising these events
    ''' needs no null check.
    ''' </summary>
    Public Event preferencesChanged As preferencesChangedEventHandler
    Public couponMarkets As BetfairWeb.BetfairEvent()

    Dim tempParent As Object
    Dim tempTopNode As TreeNode
    Public Event transCountUpdated As transCountUpdatedEventHandler
    Public transCount As Integer
    Public autoLinkExcel As Boolean
    ''' <summary>
    ''' Shared, so one icon is held for the whole application rather than one per Main instance, and
    ''' it can be reached without a Main reference.
    ''' </summary>
    Friend Shared appIcon As Icon
    Dim soundNotificationsOnIcon As Icon
    Dim soundNotificationsOffIcon As Icon
    Dim screenRecordingActive As Boolean
    ''' <summary>
    ''' A Process object stays valid after the process it refers to has exited, and HasExited tells
    ''' a running process from one that has finished.
    ''' </summary>
    Dim raldadorRecordProcess As Process
    Friend WithEvents MenuPanel As System.Windows.Forms.Panel
    Friend WithEvents statBar As MyStatusBar
    ''' <summary>
    ''' These are StatusBar panels rather than StatusStrip items, so their text shows only while the
    ''' owning bar's ShowPanels is True.
    ''' </summary>
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel7 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ReqCounterPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents TransCounterPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PriceStreamingStatusBarPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents OrderStreamingStatusBarPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SoundNotificationsStatusBarPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MainMenu2 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem61 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem114 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem62 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents displayBettingOptionsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents displayBetsManagerMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem40 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem41 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem42 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem58 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem60 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem66 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThrottleRequestsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem67 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem71 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem80 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem83 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem106 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem84 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem89 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem123 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem139 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents showPlaceMarketMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem152 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem130 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem46 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem45 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem115 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem116 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem117 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem64 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem65 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem131 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem82 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem118 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem119 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem120 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem121 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem122 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem132 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem133 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem92 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem93 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem134 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem107 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem108 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem135 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem112 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem113 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem162 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem163 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem164 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem158 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem159 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoBetMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem63 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SWFRecordMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem43 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem31 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem34 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem36 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem37 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem38 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem39 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem54 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem55 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem70 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayFieldWhenLayMatchedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LaySelectionWhenBackBetMatchedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayInRunningBot1MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem44 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem74 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MessageMenuItem As Betting_Assistant.RaldadorMessage
    Friend WithEvents LogoutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HistoricalChartsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents MenuItem90 As ToolStripMenuItem
    ''' <summary>
    ''' Keeping the channel in a field keeps it referenced by the form after the method that created
    ''' it returns.
    ''' </summary>
    Dim ipcCh As IpcChannel
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolTip1 As ToolTip

    Public MyScale As SizeF
    Public apiServer As APIRemoteLib
    Public comServer As ComRemoteLib


#End Region

    Dim autoStartUpOperationsRan As Boolean

    ''' <summary>
    ''' The field starts as Nothing, and a Stopwatch must be created and started before its elapsed
    ''' values mean anything.
    ''' </summary>
    Dim lastAPIRequestUpdateSW As Stopwatch

    ''' <summary>
    ''' SRCCOPY is the Win32 raster operation that copies the source rectangle directly onto the
    ''' destination. It is meant for BitBlt's dwRop argument.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020

    ''' <summary>
    ''' Hashtable stores keys and values as Object, so each lookup needs a cast. A missing key
    ''' returns Nothing rather than throwing.
    ''' </summary>
    Private gridKeyCodes As Hashtable

    Public Event historicTimeLineStopped As historicTimeLineStoppedEventHandler
    Dim historicTimeLineTickBusy As Boolean
    Public Event historicUnmatchedBetsProcessed As historicUnmatchedBetsProcessedEventHandler

End Class
