' Declares the state shared by the main form's other parts: an in-memory bets table, several
' WinForms timers, exchange and web client objects, lock objects, a keyboard-event component,
' automatic-login strings, the UI synchronization context and a timeline control. The constructor
' builds the designer controls, and Dispose releases the component container.
Imports System.Drawing.Text
Imports System.Web.Script.Serialization
Imports System.Threading
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports TimeLineLib

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Public BetsData As New DataTable

    ''' <summary>
    ''' WithEvents lets Tick handlers bind with Handles; a WinForms Timer stays stopped until
    ''' enabled and raises Tick on the UI thread.
    ''' </summary>
    Private WithEvents autoRefreshBalanceTimer As New System.Windows.Forms.Timer
    Private WithEvents checkNewHourTimer As New System.Windows.Forms.Timer
    Private WithEvents staggerRequestTimer As New System.Windows.Forms.Timer
    Dim bfExch As New exchAPI
    Private WithEvents updateTransCountTimer As New System.Windows.Forms.Timer
    Public transLogForm As New TransactionLog
    Public bfWeb As New BetfairWeb
    Private WithEvents testTimer As New System.Windows.Forms.Timer

    Private bf As New BetfairAPI(True)
    ''' <summary>
    ''' These plain Object instances carry no data, so they serve only as SyncLock targets.
    ''' </summary>
    Private bfSessionTokenSync As New Object
    Private updateBalanceSync As New Object

    Private WithEvents globalKeyEvents As New ApplicationLevelKeyboardEvents

    Private raldador As New Global.BA_Launcher.raldador.Service1
    Private autoUserId As String = ""
    Private autoPassword As String = ""
    Private autoProfile As String = ""

    Private WithEvents raldadorRecordTimer As New System.Windows.Forms.Timer

    ''' <summary>
    ''' This is read once, during construction, on the thread that creates the form.
    ''' </summary>
    Public uiContext As SynchronizationContext = SynchronizationContext.Current

    Public WithEvents HistoricTimeLine As New TimeLineLib.TimeLineControl

    Private historicTimeLineTickSync As New Object

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Field initializers run after MyBase.New and before InitializeComponent.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Any exception raised while disposing is caught and discarded.
        Try

            ' When disposing is False, the component container is left alone.
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        Catch ex As Exception

        End Try

    End Sub

    'Required by the Windows Form Designer


#End Region

#Region "properties"


    ''' <summary>
    ''' WithEvents allows Handles clauses on this item; it holds Nothing until it is assigned.
    ''' </summary>
    Public WithEvents MenuItem48 As System.Windows.Forms.ToolStripMenuItem
#End Region

End Class
