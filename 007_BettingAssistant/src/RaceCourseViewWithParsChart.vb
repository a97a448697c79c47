''' <summary>
''' Docks the map and pars chart as embedded child forms. tpdParsChartLocation 1 to 4 puts the pars
''' chart right of, left of, above or below the map. Any other value adds neither child.
''' </summary>
Public Class RaceCourseViewWithParsChart
    Public tb As betfairTabPage
    Private WithEvents satMap As RaceCourseView2
    Private WithEvents parsChart As CoursePars
    ''' <summary>
    ''' Each child's share of the form, in percent. Only the share of the non-Fill child for the
    ''' current layout is used.
    ''' </summary>
    Dim satMapWidthPerc As Double = 50
    Dim parsChartWidthPerc As Double = 50
    Dim satMapHeightPerc As Double = 50
    Dim parsChartHeightPerc As Double = 50

    ''' <summary>
    ''' True while the user drags the frame, so rescaling the children does not rewrite their
    ''' shares.
    ''' </summary>
    Private ignoreResize As Boolean
    ''' <summary>
    ''' Starts True so that no position is saved until restoreWindowPosition has finished.
    ''' </summary>
    Private ignoreResize1 As Boolean = True

    Private Sub saveWindowPosition()
        Try
            If ignoreResize1 OrElse Me.WindowState = FormWindowState.Minimized Then Exit Sub
            If Not IsNothing(Me) Then
                My.Settings.tpdBothWindowX = Me.Location.X
                My.Settings.tpdBothWindowY = Me.Location.Y
                My.Settings.tpdBothWindowW = Me.Width
                My.Settings.tpdBothWindowH = Me.Height
                My.Settings.Save()
            End If
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    Private Sub restoreWindowPosition()
        Try
            If My.Settings.tpdBothWindowW > 0 Then
                ignoreResize1 = True
                Me.StartPosition = FormStartPosition.Manual
                Me.Location = New System.Drawing.Point(My.Settings.tpdBothWindowX, My.Settings.tpdBothWindowY)
                Me.Size = New System.Drawing.Size(My.Settings.tpdBothWindowW, My.Settings.tpdBothWindowH)
                If Not checkFormIsOnScreen(Me) Then Me.Location = New System.Drawing.Point(0, 0)
                If Me.Width > MainForm.Width Then Me.Width = MainForm.Width - 50
                If Me.Height > MainForm.Height Then Me.Height = MainForm.Height - 50
            End If
            ignoreResize1 = False
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Position is restored before the children are created, so their first sizes are computed from
    ''' the restored form size.
    ''' </summary>
    Private Sub RaceCourseViewWithParsChart_Load(sender As Object, e As EventArgs) Handles Me.Load

        TopMost = My.Settings.tpdMapTopMost

        restoreWindowPosition()

        satMap = New RaceCourseView2
        satMap.Owner = Me
        ' TopLevel False lets each child form be added to Controls as an ordinary docked control.
        ' tb and bfEventNode are set before it is shown, because its Load handler reads them.
        satMap.TopLevel = False
        satMap.tb = tb
        satMap.bfEventNode = tb.currentMarketNode
        Me.Text = tb.currentMarketNode.ToString

        parsChart = New CoursePars
        parsChart.marketId = tb.currentMarketId
        parsChart.Owner = Me
        parsChart.TopLevel = False
        ' The pars chart is filled from the TPD market for the tab's market at its historic tick
        ' time.
        parsChart.setData(exchAPI.tpdStream.getTpdMarket(tb.tpdMarketId, tb.currentMarketId, tb.historicTickTime), Nothing)

        Select Case My.Settings.tpdParsChartLocation

            Case 1 ' PC Right

                satMap.Dock = DockStyle.Left
                parsChart.Dock = DockStyle.Fill
                ' Width divided by 100/percent gives the child's size, e.g. form width 1000 and 40
                ' percent gives 1000 / 2.5 = 400.
                satMap.Width = CInt(Me.Width / (100 / satMapWidthPerc))
                ' The Fill control is added first and the edge-docked one last, so the edge
                ' control docks first and the Fill control takes the remaining space.
                Me.Controls.Add(parsChart)
                Me.Controls.Add(satMap)

            Case 2 ' PC Left

                parsChart.Dock = DockStyle.Left
                satMap.Dock = DockStyle.Fill
                parsChart.Width = CInt(Me.Width / (100 / parsChartWidthPerc))
                Me.Controls.Add(satMap)
                Me.Controls.Add(parsChart)

            Case 3 ' PC Top

                parsChart.Dock = DockStyle.Top
                satMap.Dock = DockStyle.Fill
                parsChart.Height = CInt(Me.Height / (100 / parsChartHeightPerc))
                Me.Controls.Add(satMap)
                Me.Controls.Add(parsChart)

            Case 4 ' PC bottom

                satMap.Dock = DockStyle.Top
                parsChart.Dock = DockStyle.Fill
                satMap.Height = CInt(Me.Height / (100 / satMapHeightPerc))
                Me.Controls.Add(parsChart)
                Me.Controls.Add(satMap)

        End Select

        satMap.Show()
        parsChart.Show()

    End Sub

    Private Sub parsChart_SizeChanged(sender As Object, e As EventArgs) Handles parsChart.SizeChanged
        calcWidthHeightPerc()
    End Sub

    Private Sub satMap_SizeChanged(sender As Object, e As EventArgs) Handles satMap.SizeChanged
        calcWidthHeightPerc()
    End Sub

    ''' <summary>
    ''' Records the edge-docked child's size as a share of the form, e.g. a map 300 wide in a
    ''' 1000-wide form gives 30. The recorded share is then reused by setWidthHeight.
    ''' </summary>
    Private Sub calcWidthHeightPerc()
        If IsNothing(satMap) Or IsNothing(parsChart) Or ignoreResize Then Exit Sub
        Select Case My.Settings.tpdParsChartLocation
            Case 1 ' PC Right
                satMapWidthPerc = satMap.Width / Width * 100

            Case 2 ' PC Left
                parsChartWidthPerc = parsChart.Width / Width * 100
                
            Case 3 ' PC Top
                parsChartHeightPerc = parsChart.Height / Height * 100

            Case 4 ' PC bottom
                satMapHeightPerc = satMap.Height / Height * 100

        End Select

    End Sub

    ''' <summary>
    ''' Rescales the edge-docked child to its stored share, then saves the frame position.
    ''' </summary>
    Private Sub RaceCourseViewWithParsChart_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        setWidthHeight()
        saveWindowPosition()
    End Sub

    Private Sub setWidthHeight()
        If IsNothing(satMap) Or IsNothing(parsChart) Then Exit Sub
        Select Case My.Settings.tpdParsChartLocation
            Case 1 ' PC Right
                satMap.Width = CInt(Me.Width / (100 / satMapWidthPerc))

            Case 2 ' PC Left
                parsChart.Width = CInt(Me.Width / (100 / parsChartWidthPerc))
                
            Case 3 ' PC Top
                parsChart.Height = CInt(Me.Height / (100 / parsChartHeightPerc))

            Case 4 ' PC bottom
                satMap.Height = CInt(Me.Height / (100 / satMapHeightPerc))

        End Select
    End Sub

    ''' <summary>
    ''' ResizeBegin and ResizeEnd bracket a user drag of the frame.
    ''' </summary>
    Private Sub RaceCourseViewWithParsChart_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        ignoreResize = True
    End Sub

    Private Sub RaceCourseViewWithParsChart_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ignoreResize = False
    End Sub


    Private Sub RaceCourseViewWithParsChart_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        saveWindowPosition()
    End Sub
End Class
