Imports System.Windows.Forms

''' <summary>
''' Application-wide keyboard filter that sees key messages before any control, so grids get hotkeys
''' whatever has focus. Returning True from PreFilterMessage swallows the message.
''' </summary>
Public Class ApplicationLevelKeyboardEvents
    Implements IDisposable, IMessageFilter
    ''' <summary>
    '''  Descriptor for the Key Up Event
    ''' </summary>
    Public Event keyUp(ByVal keyCode As Integer)

    ''' <summary>
    '''  Descriptor for the Key Down Event
    ''' </summary>
    Public Event keyDown(ByVal keyCode As Integer, ByVal keyChar As String,
        ByVal shiftDown As Boolean, ByVal ctrlDown As Boolean, ByVal altDown As Boolean)

#Region "Constants"

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    Private Const WM_CHAR As Integer = &H102
    Private Const WM_DEADCHAR As Integer = &H103
    Private Const WM_SYSKEYDOWN As Integer = &H104
    Private Const WM_SYSKEYUP As Integer = &H105
    Private Const VK_PACKET As Integer = &HE7

    ''' <summary>
    ''' Get or Set the filter for the Message Loop
    ''' </summary>
    ''' <remarks>
    '''  Defaults to FALSE
    ''' </remarks>
    Public Shared ignore As Boolean = False

    ''' <summary>
    ''' Only read while ignore is True; when False, every message passes through untouched.
    ''' </summary>
    Public Shared acceptCancelBetHotKeysWhenIgnore As Boolean

    Public Shared ignoreSpaceBar As Boolean = False

#End Region

    ''' <summary>
    ''' List of keys to filter when ignoreSpaceBar is True.
    ''' </summary>
    Private functionKeyCodes As New Hashtable From {
        {Val(Keys.F1).ToString, Nothing},
        {Val(Keys.F2).ToString, Nothing},
        {Val(Keys.F3).ToString, Nothing},
        {Val(Keys.F4).ToString, Nothing},
        {Val(Keys.F5).ToString, Nothing},
        {Val(Keys.F6).ToString, Nothing},
        {Val(Keys.F7).ToString, Nothing},
        {Val(Keys.F8).ToString, Nothing},
        {Val(Keys.F9).ToString, Nothing},
        {Val(Keys.F10).ToString, Nothing},
        {Val(Keys.F11).ToString, Nothing},
        {Val(Keys.F12).ToString, Nothing},
        {Val(Keys.Up).ToString, Nothing},
        {Val(Keys.Down).ToString, Nothing},
        {Val(Keys.PageUp).ToString, Nothing},
        {Val(Keys.PageDown).ToString, Nothing},
        {Val(Keys.Delete).ToString, Nothing}
    }

    ''' <summary>
    ''' Registers on the calling thread's message loop, so create it on the UI thread.
    ''' </summary>
    Public Sub New()
        ''Add this form as a message filter
        Application.AddMessageFilter(Me)
    End Sub


    ''' <summary>
    '''  The Message Filter routine.  Checks for KeyDown/Up events and fires events respectively
    ''' </summary>
    ''' <param name="m">Message.  See Win32 Message for details</param>
    ''' <returns>True or False.  True filters the message as the event is handled (or suppressed); 
    '''          False allows the message to continue along the message pump</returns>
    ''' <remarks>A good message filter will allow the message on to the pump unless it's actually handled here</remarks>
    Public Function PreFilterMessage(ByRef m As Message) _
        As Boolean _
        Implements IMessageFilter.PreFilterMessage

        ' With ignore set, only WM_KEYDOWN and WM_KEYUP are narrowed to Z and X; other message
        ' types still reach the Select below.
        If ignore Then
            'if ignore is set don't ignore cancel shortcut keys
            If Not acceptCancelBetHotKeysWhenIgnore Then Return False
            'if ignore is set only x or z key messages are handled
            If m.Msg = WM_KEYDOWN Or m.Msg = WM_KEYUP Then
                Dim tmpKeyCode As Integer
                tmpKeyCode = m.WParam
                If tmpKeyCode <> 90 And tmpKeyCode <> 88 Then Return False
            End If
        End If


        Select Case m.Msg
            Case WM_KEYUP
                'react to key up event on this form
                Dim keyCode As Integer = CType(m.WParam, Integer)
                ' Alt release is raised and swallowed only with gridAltReverseOdds on; otherwise
                ' it continues normally.
                If keyCode = Keys.Menu And My.Settings.gridAltReverseOdds Then
                    RaiseEvent keyUp(keyCode)
                    Return True
                End If

                ' Keys are stored as strings, so lookups must use keyCode.ToString to match.
                If functionKeyCodes.ContainsKey(keyCode.ToString) And ignoreSpaceBar Then
                    Return True
                End If
            Case WM_SYSKEYUP
                'react to key up event on this form
                If My.Settings.gridAltReverseOdds Then
                    ' With the setting on, every system key up is raised and swallowed, not only
                    ' Alt.
                    RaiseEvent keyUp(CType(m.WParam, Integer))
                    Return True
                End If
            Case WM_KEYDOWN, WM_SYSKEYDOWN
                'react to key down event on this form
                Dim ctrlDown As Boolean = (Control.ModifierKeys And Keys.Control) = Keys.Control
                Dim altDown As Boolean = (Control.ModifierKeys And Keys.Alt) = Keys.Alt
                Dim shiftDown As Boolean = (Control.ModifierKeys And Keys.Shift) = Keys.Shift
                Dim keyCode As Integer = CType(m.WParam, Integer)

                'check for packet KeyCode so that copy paste works when ignore set
                If keyCode = VK_PACKET Then Return False
                ' Modifiers alone are not reported; their state travels as the shiftDown, ctrlDown
                ' and altDown flags.
                If keyCode = Keys.ShiftKey Then Return False
                If keyCode = Keys.ControlKey Then Return False

                If functionKeyCodes.ContainsKey(keyCode.ToString) Then
                    ' Function and navigation keys are raised with an empty keyChar and are
                    ' swallowed only when ignoreSpaceBar is set.
                    RaiseEvent keyDown(keyCode, "", shiftDown, ctrlDown, altDown)
                    If ignoreSpaceBar Then
                        Return True
                    End If
                ElseIf keyCode >= Keys.A And keyCode <= Keys.Z _
                    Or keyCode = Keys.Space Then
                    ' Keys.A to Keys.Z equal the uppercase character codes, so Chr gives the
                    ' letter. keyCode is sent as 0, and Space arrives as " ".
                    RaiseEvent keyDown(0, Chr(keyCode).ToString.ToUpper, shiftDown, ctrlDown, altDown)
                ElseIf My.Settings.gridAltReverseOdds And keyCode = Keys.Menu Then
                    RaiseEvent keyDown(keyCode, "", shiftDown, ctrlDown, altDown)
                End If

                ' Space still raises keyDown above before being swallowed here.
                If ignoreSpaceBar And keyCode = Keys.Space Then
                    Return True
                End If
            Case WM_DEADCHAR
                Dim deadCharKeyCode As Integer = CType(m.WParam, Integer)
                ' Dead keys are reported through keyUp with the message's wParam.
                RaiseEvent keyUp(deadCharKeyCode)
                If ignoreSpaceBar And deadCharKeyCode = Keys.Space Then
                    Return True
                End If

        End Select

        Return False

    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Without Dispose the filter stays registered and keeps raising events.
                Windows.Forms.Application.RemoveMessageFilter(Me)
            End If
        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
