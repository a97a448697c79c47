' Handles hotkeys from the globalKeyEvents keyDown event and sends each one to the selected tab
' page, a coupon sub-tab, a ladder panel or a ladder popup. The target depends on user settings
' and on what lies under the mouse pointer. Letter keys and space are matched as characters and
' other keys by key code. Each setting-gated check runs in turn, so one key can trigger more than
' one action. The R hotkey calls processRecordScreenHotKey, which uses the shared
' screenRecordingActive flag to start or stop screen recording, building output file names and
' window coordinates for the main form and an optional ladder popup.
Imports System.Data.SqlTypes
Imports System.Security.Cryptography
Imports System.ServiceProcess
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Betting_Assistant.JSON
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports Newtonsoft.Json
Imports TimeZoneConverter

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For the listed characters the handler ignores the keyChar argument and rebuilds it from
    ''' keyCode. Decisions below use keyChar for letters and space, and keyCode for Alt, function,
    ''' arrow, page and Delete keys. Targets are chosen by reading the pointer position when the key
    ''' arrives, not from the focused control.
    ''' </summary>
    Private Sub globalKeyEvents_keyDown(keyCode As Integer, keyChar As String, shiftDown As Boolean, ctrlDown As Boolean, altIsDown As Boolean) Handles globalKeyEvents.keyDown
        'get the mouse location
        Dim mouseX As Integer = MousePosition.X
        Dim mouseY As Integer = MousePosition.Y
        Dim thisTab As betfairTabPage

        ' Chr turns the key code into a character, so the Q key's code gives "Q".
        Dim thisCharCode As Char = Chr(keyCode)
        Select Case thisCharCode
            ' For these keys keyChar becomes the character and keyCode is set to Nothing, which is
            ' zero. None of the keyCode comparisons below, such as Keys.F3 or Keys.Down, can then
            ' match a letter or space key, so each of those is handled only through its keyChar
            ' branch.
            Case "A", "C", "D", "E", "F", "H", "M", "Q", "R", "S", "W", "X", "Z", " "
                keyChar = Chr(keyCode)
                keyCode = Nothing
        End Select

        ' If a visible owned form named Forum lies under the pointer, the key is left to that form
        ' and nothing else runs. The loop stops at the first visible Forum form whether or not the
        ' pointer is inside it.
        For Each thisForm In OwnedForms
            If thisForm.Visible And thisForm.Name = "Forum" Then
                Dim rect As New Drawing.Rectangle(thisForm.Location.X, thisForm.Location.Y, thisForm.Width, thisForm.Height)
                If rect.Contains(mouseX, mouseY) Then
                    Return
                Else
                    Exit For
                End If
            End If
        Next

        ' Built once, on first use. Only the keys matter: every value is Nothing and only
        ' ContainsKey is read. The letters listed act on a ladder or grid, so M, F, R and space
        ' are not among them.
        If IsNothing(gridKeyCodes) Then
            gridKeyCodes = New Hashtable From {
            {"Q", Nothing},
            {"W", Nothing},
            {"E", Nothing},
            {"A", Nothing},
            {"S", Nothing},
            {"D", Nothing},
            {"C", Nothing},
            {"X", Nothing},
            {"Z", Nothing},
            {"H", Nothing}}
        End If

        ' Any exception ends processing of this key and is logged, so the checks after the
        ' failing one do not run for this key.
        Try
            ' With an empty session token no hotkey below runs, including screen recording.
            If exchAPI.exchSessionToken = "" Then Exit Sub

            ' Alt (Keys.Menu) does nothing here beyond refreshing the grid cells, and only when
            ' the alt-reverse setting is on.
            If keyCode = Keys.Menu And My.Settings.gridAltReverseOdds = True Then

                ' selectedLayoutRow 0 means the top-level tab itself, and a value n picks the
                ' coupon sub-tab TabPages(n - 1); for example, row 2 resolves to TabPages(1).
                ' Unlike the F4 and H branches, this one does not compare the row with TabCount.
                thisTab = TabControl1.SelectedTab
                If thisTab.TabControl2.TabCount <> 0 Then
                    If thisTab.selectedLayoutRow <> 0 Then
                        thisTab = thisTab.TabControl2.TabPages(thisTab.selectedLayoutRow - 1)
                    End If
                End If

                'process alt key to reverse grid interface price arrows
                If thisTab.betfairInterfaceType = 0 Then
                    thisTab.gridInterface.refreshCells()
                End If

            End If

            ' R is matched on keyChar, so it fires even though it is not in gridKeyCodes. The same
            ' key both starts and stops recording.
            If keyChar = "R" And My.Settings.recordHotKeyEnabled = True Then
                processRecordScreenHotKey()
            End If

            ' F3 cancels unmatched bets for the tab resolved from the selected row. If the pointer
            ' is over a LadderPopup, that popup's own tab page (tb) is used instead.
            If keyCode = Keys.F3 And My.Settings.F3CancelsUnmatched = True Then
                'Cancel unmatched bets hotkey
                thisTab = TabControl1.SelectedTab
                If thisTab.TabControl2.TabCount <> 0 Then
                    If thisTab.selectedLayoutRow <> 0 Then
                        thisTab = thisTab.TabControl2.TabPages(thisTab.selectedLayoutRow - 1)
                    End If
                End If
                Dim myPointStruc As New betfairTabPage.POINTSTRUC
                myPointStruc.x = System.Windows.Forms.Cursor.Position.X
                myPointStruc.y = System.Windows.Forms.Cursor.Position.Y
                ' WindowFromPoint returns the native window under the cursor. FromHandle gives
                ' Nothing when that window is not a WinForms control, and then the tab chosen from
                ' the selected row is kept.
                Dim windowPtr As IntPtr = WindowFromPoint(myPointStruc)
                Dim thisControl As Object = Control.FromHandle(windowPtr)
                If Not IsNothing(thisControl) Then
                    ' Walks up to the top-level ancestor, which is the popup form when the pointer
                    ' is anywhere inside a ladder popup.
                    Do Until IsNothing(thisControl.parent)
                        thisControl = thisControl.parent
                    Loop
                    If TypeOf (thisControl) Is LadderPopup Then
                        thisTab = thisControl.tb
                    End If
                End If
                ' Empty selection and side strings are passed here, whereas the ladder and grid
                ' hotkeys below pass a selection id or a side letter to narrow the cancel.
                thisTab.cancelUnmatched(False, "", "", True)
            End If

            ' M and F act only on the top-level selected tab, without resolving coupon sub-tabs. F
            ' is gated by the SSortsLadders setting.
            If keyChar = "M" And My.Settings.mCentresAllLadders = True Then
                thisTab = TabControl1.SelectedTab
                thisTab.raiseCentreAllLaddersEvent()
            End If
            If keyChar = "F" And My.Settings.SSortsLadders = True Then
                thisTab = TabControl1.SelectedTab
                thisTab.raiseSortLaddersEvent()
            End If

            ' The row is used only when it is positive and no larger than TabCount, so an
            ' out-of-range row falls back to the top-level tab.
            If keyCode = Keys.F4 And My.Settings.F4TogglesCrossMatching = True Then
                thisTab = TabControl1.SelectedTab
                If thisTab.selectedLayoutRow > 0 Then
                    If thisTab.TabControl2.TabCount >= thisTab.selectedLayoutRow Then
                        thisTab = thisTab.TabControl2.TabPages(thisTab.selectedLayoutRow - 1)
                    End If
                End If
                thisTab.toggleCrossMatching()
            End If

            ' F11 and F12 pass the top-level selected tab to their toggle helpers without
            ' resolving a coupon sub-tab.
            If keyCode = Keys.F11 And My.Settings.F11TogglesTickOffset Then
                thisTab = TabControl1.SelectedTab
                toggleTickOffset(thisTab)
            End If

            If keyCode = Keys.F12 And My.Settings.F12TogglesStopLoss Then
                thisTab = TabControl1.SelectedTab
                toggleStopLoss(thisTab)
            End If

            ' Only Q, W, E, A, S, D, C, X, Z and H reach this block. What they do depends on
            ' whether the pointer is over a ladder panel.
            If gridKeyCodes.ContainsKey(keyChar) Then
                'get the BetfairTabPage 
                thisTab = TabControl1.SelectedTab
                'process hot key
                'get the control under the mouse
                Dim myPointStruc As New betfairTabPage.POINTSTRUC
                myPointStruc.x = System.Windows.Forms.Cursor.Position.X
                myPointStruc.y = System.Windows.Forms.Cursor.Position.Y
                Dim windowPtr As IntPtr = WindowFromPoint(myPointStruc)
                Dim thisControl As Object = Control.FromHandle(windowPtr)
                Dim lp As LadderPanel = Nothing
                If Not IsNothing(thisControl) Then
                    ' If the control under the pointer is itself a LadderPanel it is used
                    ' directly. Otherwise the parent chain is searched for the nearest LadderPanel
                    ' ancestor, and lp stays Nothing when there is none.
                    If Not TypeOf (thisControl) Is LadderPanel Then GoTo keyCheck
                    lp = thisControl
                    GoTo processHotkey
keyCheck:
                    Do Until IsNothing(thisControl.parent)
                        thisControl = thisControl.parent
                        If TypeOf (thisControl) Is LadderPanel Then
                            lp = thisControl
                            Exit Do
                        End If
                    Loop
processHotkey:
                    ' When a ladder is found, the key acts on that ladder, its own tab page
                    ' (lp.tb) and its selection. Otherwise the key falls to the grid of the
                    ' selected tab.
                    If Not IsNothing(lp) Then
                        'this is the ladder processing the key
                        Select Case keyChar
                            Case "C"
                                If My.Settings.ladderTakeLevelProfitHotKeyEnabled Then lp.takeLevelProfit()  'C
                            Case "X"
                                ' On a ladder, X cancels unmatched back ("B") bets and Z cancels
                                ' lay ("L") bets, for the ladder's selection only.
                                If My.Settings.ladderCancelBackBetsHotKeyEnabled Then lp.tb.cancelUnmatched(False, lp.lGrid.selecId, "B", True) 'X
                            Case "Z"
                                If My.Settings.ladderCancelLayBetsHotKeyEnabled Then lp.tb.cancelUnmatched(False, lp.lGrid.selecId, "L", True) 'Z
                            Case "Q"
                                ' Q, W, E, A, S and D pick ladder preset stakes 0 to 5 in keyboard
                                ' order. H and C without its setting do nothing on a ladder.
                                If My.Settings.ladderStakeHotKeysEnabled Then lp.presetStakeSelected(0)  'Q
                            Case "W"
                                If My.Settings.ladderStakeHotKeysEnabled Then lp.presetStakeSelected(1) 'W
                            Case "E"
                                If My.Settings.ladderStakeHotKeysEnabled Then lp.presetStakeSelected(2)  'E
                            Case "A"
                                If My.Settings.ladderStakeHotKeysEnabled Then lp.presetStakeSelected(3)  'A
                            Case "S"
                                If My.Settings.ladderStakeHotKeysEnabled Then lp.presetStakeSelected(4)  'S
                            Case "D"
                                If My.Settings.ladderStakeHotKeysEnabled Then lp.presetStakeSelected(5)  'D

                        End Select
                    Else
                        'this is a grid prcessing the key

                        If thisTab.betfairInterfaceType = 0 Then

                            Select Case keyChar
                                Case "X"
                                    ' On the grid, X cancels lay ("L") and Z cancels back ("B")
                                    ' unmatched bets across all selections, passing an empty
                                    ' selection id. These are the opposite letters to the ladder
                                    ' mapping above.
                                    If My.Settings.gridCancelLayBetsHotKeyEnabled Then thisTab.cancelUnmatched(False, "", "L", True)
                                Case "Z"
                                    If My.Settings.gridCancelBackBetsHotKeyEnabled Then thisTab.cancelUnmatched(False, "", "B", True)
                                Case "Q"
                                    If My.Settings.gridStakeHotKeysEnabled Then
                                        ' Holding Ctrl picks the lay preset at the same index
                                        ' instead of the back preset; for example, Ctrl+W clicks
                                        ' stdPresetLayStake(1).
                                        If ctrlDown = False Then
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetBackStake(0), Nothing)
                                        Else
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetLayStake(0), Nothing)
                                        End If
                                    End If
                                Case "W"
                                    If My.Settings.gridStakeHotKeysEnabled Then
                                        If ctrlDown = False Then
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetBackStake(1), Nothing)
                                        Else
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetLayStake(1), Nothing)
                                        End If
                                    End If
                                Case "E"
                                    If My.Settings.gridStakeHotKeysEnabled Then
                                        If ctrlDown = False Then
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetBackStake(2), Nothing)
                                        Else
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetLayStake(2), Nothing)
                                        End If
                                    End If
                                Case "A"
                                    If My.Settings.gridStakeHotKeysEnabled Then
                                        If ctrlDown = False Then
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetBackStake(3), Nothing)
                                        Else
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetLayStake(3), Nothing)
                                        End If
                                    End If
                                Case "S"
                                    If My.Settings.gridStakeHotKeysEnabled Then
                                        If ctrlDown = False Then
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetBackStake(4), Nothing)
                                        Else
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetLayStake(4), Nothing)
                                        End If
                                    End If
                                Case "D"
                                    If My.Settings.gridStakeHotKeysEnabled Then
                                        If ctrlDown = False Then
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetBackStake(5), Nothing)
                                        Else
                                            thisTab.stdPresetStakesClick(thisTab.stdPresetLayStake(5), Nothing)
                                        End If
                                    End If
                                Case "H"
                                    'process hide selection hot key
                                    If My.Settings.hideSelectionHotKeyEnabled = True Then

                                        ' H resolves the tab through the selected row, so it
                                        ' toggles hideSelectionKeyDown on the sub-tab in view.
                                        ' Each press flips the flag rather than setting it.
                                        thisTab = TabControl1.SelectedTab
                                        If thisTab.selectedLayoutRow > 0 Then
                                            If thisTab.TabControl2.TabCount >= thisTab.selectedLayoutRow Then
                                                thisTab = thisTab.TabControl2.TabPages(thisTab.selectedLayoutRow - 1)
                                            End If
                                        End If
                                        logDiagnostic(Nothing, "Hide selection hot key pressed.", Nothing)
                                        thisTab.hideSelectionKeyDown = Not thisTab.hideSelectionKeyDown

                                    End If
                            End Select

                        End If
                    End If
                End If
            End If

            ' Space, arrow, page and Delete keys all also need
            ' ApplicationLevelKeyboardEvents.ignoreSpaceBar to be true. Space flips the two
            ' override checkboxes independently, so if they differ they stay different.
            If keyChar = " " And My.Settings.spaceBarTogglesOverrideOdds And ApplicationLevelKeyboardEvents.ignoreSpaceBar Then
                thisTab = TabControl1.SelectedTab
                thisTab.overrideOddsCheckBox.Checked = Not thisTab.overrideOddsCheckBox.Checked
                thisTab.overrideLayOddsCheckbox.Checked = Not thisTab.overrideLayOddsCheckbox.Checked
            End If

            'process page down hot key
            If keyCode = Keys.Down And My.Settings.pageUpDownCouponKey And ApplicationLevelKeyboardEvents.ignoreSpaceBar Then
                ' Down moves to the next row. TabPages(selectedLayoutRow) is row n + 1 because row
                ' n maps to index n - 1: row 0 (the top tab) gives TabPages(0), which is row 1. At
                ' the last row nothing happens.
                Dim tb As betfairTabPage = TabControl1.SelectedTab
                If tb.TabControl2.TabCount > 0 Then
                    If tb.selectedLayoutRow < tb.TabControl2.TabCount Then
                        thisTab = tb.TabControl2.TabPages(tb.selectedLayoutRow)
                        thisTab.gridInterface.selectCouponMarket(True)
                    End If
                End If
            End If

            'process page up hot key
            If keyCode = Keys.Up And My.Settings.pageUpDownCouponKey And ApplicationLevelKeyboardEvents.ignoreSpaceBar Then
                ' Up moves one row back. From row 1 it goes to the top-level tab, and from row k
                ' to TabPages(k - 2); for example, row 3 gives TabPages(1), which is row 2. At row
                ' 0 nothing happens.
                Dim tb As betfairTabPage = TabControl1.SelectedTab
                If tb.TabControl2.TabCount > 0 Then
                    If tb.selectedLayoutRow > 0 Then
                        If tb.selectedLayoutRow = 1 Then
                            thisTab = tb
                        Else
                            thisTab = tb.TabControl2.TabPages(tb.selectedLayoutRow - 2)
                        End If
                        thisTab.gridInterface.selectCouponMarket(True)
                    End If
                End If
            End If

            If keyCode = Keys.PageDown And My.Settings.pageUpDownCouponKey And ApplicationLevelKeyboardEvents.ignoreSpaceBar Then
                Dim tb As betfairTabPage = TabControl1.SelectedTab

                If tb.TabControl2.TabCount > 0 Then
                    If tb.selectedLayoutRow < tb.TabControl2.TabCount Then
                        ' getNextGridNotInView is treated as a 1-based row number, hence the - 1
                        ' when indexing TabPages.
                        Dim nextGrid As Integer = tb.pricesPanelTableLayoutPanel.getNextGridNotInView
                        thisTab = tb.TabControl2.TabPages(nextGrid - 1)
                        thisTab.gridInterface.selectCouponMarket(True)
                    End If
                End If
            End If

            'process pageup hot key
            If keyCode = Keys.PageUp And My.Settings.pageUpDownCouponKey And ApplicationLevelKeyboardEvents.ignoreSpaceBar Then
                Dim tb As betfairTabPage = TabControl1.SelectedTab

                If tb.TabControl2.TabCount > 0 Then
                    If tb.selectedLayoutRow > 0 Then
                        If tb.selectedLayoutRow = 1 Then
                            thisTab = tb
                        Else
                            ' A result of 0 or less from getPrevGridNotInView falls back to the
                            ' top-level tab, the same as starting from row 1.
                            Dim prevGrid As Integer = tb.pricesPanelTableLayoutPanel.getPrevGridNotInView
                            If prevGrid > 0 Then
                                thisTab = tb.TabControl2.TabPages(prevGrid - 1)
                            Else
                                thisTab = tb
                            End If
                        End If
                        thisTab.gridInterface.selectCouponMarket(True)
                    End If
                End If
            End If

            'process DELETE hot key to close coupon
            If keyCode = Keys.Delete And My.Settings.deleteKeyCloseCouponMarket And ApplicationLevelKeyboardEvents.ignoreSpaceBar Then
                Dim tb As betfairTabPage = TabControl1.SelectedTab
                ' Delete works only on the first top-level tab, and only when that tab has coupon
                ' sub-tabs. At row 0 it closes the market in the top tab's own grid.
                If tb.isFirstTab And tb.TabControl2.TabCount > 0 Then
                    If tb.selectedLayoutRow = 0 Then
                        thisTab = tb
                    Else
                        thisTab = tb.TabControl2.TabPages(tb.selectedLayoutRow - 1)
                    End If
                    thisTab.gridInterface.closeMarket()
                End If
            End If
        Catch ex As Exception
            logDiagnostic(Nothing, "Error processing hot key." & vbCrLf & ex.ToString, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Each press toggles recording: when screenRecordingActive is false it builds a request and
    ''' starts recording, otherwise it stops recording. The flag is set only when the start call
    ''' succeeds, but it is cleared before the stop call whatever that call returns.
    ''' </summary>
    Private Sub processRecordScreenHotKey()
        Try
            'get grussrecord command string based on whether selected control is full screen or not

            logDiagnostic(Nothing, "Screen record hot key pressed.", Nothing)
            Dim thisTab As betfairTabPage
            ' These paired two-element arrays use index 0 for the main capture and index 1 for the
            ' ladder capture.
            Dim recordScreenCommand(1) As String
            Dim controlIndex As Integer
            Dim posX(1), posY(1), sizeWidth(1), sizeHeight(1) As Integer
            Dim controlScreens(1) As Screen
            Dim controls(1) As Form
            Dim controlScreenNames(1) As String
            Dim mouseX As Integer = MousePosition.X
            Dim mouseY As Integer = MousePosition.Y

            If Not screenRecordingActive Then
                'start screen recording session

                thisTab = TabControl1.SelectedTab
                If thisTab.TabControl2.TabCount <> 0 Then
                    If thisTab.selectedLayoutRow <> 0 Then
                        thisTab = thisTab.TabControl2.TabPages(thisTab.selectedLayoutRow - 1)
                    End If
                End If

                recordScreenCommand(0) = ""

                ' findRaldadorRecordProcess is relied on to set raldadorRecordProcess. When that
                ' stays Nothing, no recording is attempted and the user is shown a message
                ' instead.
                findRaldadorRecordProcess()
                If Not IsNothing(raldadorRecordProcess) Then

                    'create video file name
                    recordScreenCommand(0) = thisTab.currentMarket
                    ' The file name comes from the current market name. Hyphens are removed,
                    ' double spaces are collapsed once, spaces become underscores, and colons and
                    ' invalid file name characters are stripped. For example, "Race 1 - 14:30"
                    ' becomes "Race 1  14:30", then "Race 1 14:30", then "Race_1_1430".
                    recordScreenCommand(0) = Replace(recordScreenCommand(0), "-", "")
                    recordScreenCommand(0) = Replace(recordScreenCommand(0), "  ", " ")
                    recordScreenCommand(0) = Replace(recordScreenCommand(0), " ", "_")
                    recordScreenCommand(0) = Replace(recordScreenCommand(0), ":", "")
                    For Each badChar As Char In System.IO.Path.GetInvalidFileNameChars()
                        recordScreenCommand(0) = Replace(recordScreenCommand(0), badChar, "")
                    Next
                    ' The base name is placed in the user's Videos folder.
                    recordScreenCommand(0) = Environment.GetFolderPath(Environment.SpecialFolder.MyVideos) & "\" & recordScreenCommand(0)
                    recordScreenCommand(1) = ""
                    ' Dual mode writes base_main.mp4 and base_ladder.mp4. Single mode writes
                    ' base.mp4 and leaves the ladder file name empty.
                    If My.Settings.screenRecordMainAndLadder Then
                        recordScreenCommand(1) = recordScreenCommand(0) & "_ladder.mp4"
                        recordScreenCommand(0) = recordScreenCommand(0) & "_main.mp4"
                    Else
                        recordScreenCommand(0) = recordScreenCommand(0) & ".mp4"
                    End If

                    'get control positions for main and ladder
                    controls(0) = Me
                    controls(1) = Nothing
                    ' The first visible owned LadderPopup, if any, becomes the second capture
                    ' target.
                    For Each thisForm In OwnedForms
                        If thisForm.Visible And thisForm.Name = "LadderPopup" Then
                            controls(1) = thisForm
                            Exit For
                        End If
                    Next
                    ' In single-window mode the ladder replaces the main form when the pointer is
                    ' inside its bounds, so the window under the pointer is the one recorded.
                    If Not My.Settings.screenRecordMainAndLadder And Not IsNothing(controls(1)) Then
                        'if only one window is recorded see if the mouse location is within the ladder
                        If (mouseX >= controls(1).Left And mouseX <= controls(1).Right) And (mouseY >= controls(1).Top And mouseY <= controls(1).Bottom) Then
                            controls(0) = controls(1)
                            controls(1) = Nothing
                        End If
                    End If

                    'create grussrecord command file
                    MsgBox("Recording will start when you click OK.", MsgBoxStyle.SystemModal)
                    ' The message box blocks until dismissed, so window positions are read after
                    ' the user clicks OK. Offsets are relative to the containing screen: a form at
                    ' X 2000 on a screen whose bounds start at X 1920 gives posX 80. A slot with
                    ' no form keeps zero coordinates and an empty screen name.
                    For controlIndex = 0 To 1
                        controlScreenNames(controlIndex) = ""
                        If Not IsNothing(controls(controlIndex)) Then
                            controlScreens(controlIndex) = Screen.FromControl(controls(controlIndex))
                            posX(controlIndex) = controls(controlIndex).Location.X - controlScreens(controlIndex).Bounds.X
                            posY(controlIndex) = controls(controlIndex).Location.Y - controlScreens(controlIndex).Bounds.Y
                            sizeWidth(controlIndex) = controls(controlIndex).Size.Width
                            sizeHeight(controlIndex) = controls(controlIndex).Size.Height
                            controlScreenNames(controlIndex) = controlScreens(controlIndex).DeviceName
                        End If
                    Next
                    ' Device names are compared, so two windows on the same monitor produce a
                    ' single file request even in dual mode.
                    If controlScreenNames(1) <> "" And controlScreenNames(0) = controlScreenNames(1) Then
                        'remove ladder coords - screen capture will be full screen of main
                        recordScreenCommand(1) = ""
                    End If
                    If controlScreenNames(1) = "" Then
                        'remove ladder screen capture as not required
                        recordScreenCommand(1) = ""
                    End If
                    ' startScreenRecording gets both file names, each window's offsets and size,
                    ' the recording limit setting and the device names. The ladder values are
                    ' still passed when its file name has been emptied.
                    If startScreenRecording(recordScreenCommand(0), recordScreenCommand(1), posX(0), posY(0), sizeWidth(0), sizeHeight(0), posX(1), posY(1), sizeWidth(1), sizeHeight(1), My.Settings.screenRecordingLimit, controlScreenNames(0), controlScreenNames(1)) Then
                        screenRecordingActive = True
                    End If
                Else
                    'grussrecord not installed give user message
                    MsgBox("RaldadorRecord application is not installed.", MsgBoxStyle.SystemModal)
                End If
            Else
                'end screen recording
                screenRecordingActive = False
                ' Stopping reuses startScreenRecording with empty names and zeros. Its result only
                ' decides which message is shown.
                If startScreenRecording("", "", 0, 0, 0, 0, 0, 0, 0, 0, 0, "", "") Then
                    MsgBox("Recording stopped.", MsgBoxStyle.SystemModal)
                Else
                    MsgBox("Could not stop recording. Please check RaldadorRecord is installed or update to latest version.", MsgBoxStyle.SystemModal)
                End If
            End If
        Catch ex As Exception
            ' Any failure, including in the message boxes or the start call, is logged here, and
            ' screenRecordingActive keeps the value it had reached at that point.
            logDiagnostic(Nothing, "Error processing screen recording hot key." & vbCrLf & ex.ToString, Nothing)
        End Try

    End Sub

End Class
