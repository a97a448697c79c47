''' <summary>
''' Owner-draws a WinForms status bar with colours loaded from `My.Settings`. `OnPaint` clears the
''' clip area and walks `Panels` left to right, building each panel's bounds and passing them to
''' `myDrawItem`. `myDrawItem` chooses the layout by matching the panel's text, adding a green or
''' red mark for toggle and stream panels. `scaleStatusBar` resizes panel widths and the bar height
''' by `MainForm.MyScale` and grows `MainForm.MenuPanel` to match.
''' </summary>
Public Class MyStatusBar
    Inherits StatusBar
    Public myBackColor As Color
    Public myForeColor As Color

    Public Sub New()

        ' `UserPaint` together with `AllPaintingInWmPaint` makes the `OnPaint` override do all of
        ' the drawing, and double buffering avoids flicker.
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        UpdateStyles()

        ' Colours are read once here; to change them later, assign these public fields and
        ' invalidate the control.
        myBackColor = My.Settings.statusBarBackColor
        myForeColor = My.Settings.statusBarForeColor

    End Sub

    Private Function lightenColor(col As Color) As Color

        Return ControlPaint.Light(col, 0.8F)

    End Function

    Protected Overrides Sub OnPaint(pe As PaintEventArgs)
        Dim sbdievent As StatusBarDrawItemEventArgs = Nothing
        Using clipBrush As New SolidBrush(myBackColor)
            pe.Graphics.FillRectangle(clipBrush, pe.ClipRectangle)
        End Using
        ' `i` starts at -1 so the first panel gets index 0. `left` accumulates widths, so panels
        ' 100 and 50 wide start at x=0 and x=100. The height of `Height - 1` keeps the outline's
        ' bottom edge visible.
        Dim i As Integer = -1
        Dim left As Integer = 0
        For Each panel As StatusBarPanel In Panels
            i += 1
            Dim panelRect = New Rectangle(left, 0, panel.Width, Height - 1)
            sbdievent = New StatusBarDrawItemEventArgs(pe.Graphics, Font, panelRect, i, DrawItemState.None, panel)
            myDrawItem(sbdievent)
            left += panel.Width
        Next
    End Sub

    Public Sub scaleStatusBar()

        Dim x As Integer = 0

        For Each item As StatusBarPanel In Panels

            ' Zero-width panels stay zero. Others are scaled and rounded back to Integer; for
            ' example, 120 at scale 1.25 becomes 150.
            If item.Width > 0 Then
                item.Width = item.Width * MainForm.MyScale.Width
            End If
            x += 1

        Next

        Dim statusHeight As Integer = Height * MainForm.MyScale.Height

        Me.Height = statusHeight

        ' `Me.Height` already holds the scaled height, so `MenuPanel` grows only by the amount the
        ' menu font height exceeds 21. For example, font height 25 adds 4, and heights of 21 or
        ' less add nothing.
        Dim increase As Integer = MainForm.MainMenu2.Font.Height - 21

        If increase > 0 Then

            statusHeight += increase

        End If

        MainForm.MenuPanel.Height += statusHeight - Me.Height

        Me.Invalidate()

    End Sub


    Private Sub myDrawItem(sbdievent As StatusBarDrawItemEventArgs)

        Dim backBrush As New System.Drawing.SolidBrush(myBackColor)
        Dim foreBrush As New System.Drawing.SolidBrush(myForeColor)
        Dim foreBrushLine As New System.Drawing.Pen(myForeColor)
        Dim blackPen As New System.Drawing.Pen(lightenColor(myBackColor))
        Dim labelFont As System.Drawing.Font = Nothing, BoxFont As System.Drawing.Font = Nothing

        Try

            ' Status marks are drawn 20 pixels in from the panel's right edge.
            Dim right As Integer = sbdievent.Bounds.X + sbdievent.Bounds.Width - 20

            Dim myText As String = sbdievent.Panel.Text

            ' Until `MainForm` and its scale exist, nothing is drawn for the panel; the `Finally`
            ' block still disposes the brushes and pens.
            If IsNothing(MainForm) Then Exit Sub
            If IsNothing(MainForm.MyScale) Then Exit Sub

            Dim widthScale As Single = MainForm.MyScale.Width
            ' Fonts follow the width scale; for example, scale 1.2 gives a 9.9-point label font.
            labelFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25 * widthScale)
            BoxFont = New System.Drawing.Font("Courier", 10 * widthScale, FontStyle.Bold)

            ' paint the background as needed

            sbdievent.Graphics.FillRectangle(backBrush, sbdievent.Bounds)

            sbdievent.Graphics.DrawRectangle(blackPen, sbdievent.Bounds)

            If Not IsNothing(sbdievent.Panel.Icon) Then

                Dim iconWidth As Integer = sbdievent.Panel.Icon.Width
                Dim iconHeight As Integer = sbdievent.Panel.Icon.Height

                ' Centres the icon within the panel bounds; the halves are rounded to Integer.
                Dim left As Integer = (sbdievent.Bounds.Width - iconWidth) / 2
                Dim top As Integer = (sbdievent.Bounds.Height - iconHeight) / 2

                sbdievent.Graphics.DrawIcon(sbdievent.Panel.Icon, sbdievent.Bounds.X + left, sbdievent.Bounds.Y + top)

            End If

            ' Panels whose text contains one of these labels, and empty panels, get plain text
            ' with no mark.
            If InStr(myText, "Account balance:") <> 0 Or
                InStr(myText, "Exposure:") <> 0 Or
                InStr(myText, "Commission:") <> 0 Or
                InStr(myText, "Trans:") <> 0 Or
                InStr(myText, "Req:") <> 0 Or
                InStr(myText, "AR:") <> 0 Or
                myText = "" Then

                sbdievent.Graphics.DrawString(myText, labelFont,
                                              foreBrush, sbdievent.Bounds.X, sbdievent.Bounds.Y + 6)
            Else

                If myText = "PS" Then

                    sbdievent.Graphics.DrawString(myText, labelFont,
                                                      foreBrush, sbdievent.Bounds.X, sbdievent.Bounds.Y + 6)

                    ' streaming checkbox text
                    If My.Settings.streamPrices = True Then


                        ' Green means price streaming is enabled and connected, a red mark means
                        ' enabled but not connected, and a red X means disabled.
                        If pricesStreamConnected = True Then
                            sbdievent.Graphics.DrawString("√", BoxFont, Brushes.LimeGreen, right, sbdievent.Bounds.Y + 6)
                        Else
                            sbdievent.Graphics.DrawString("√", BoxFont, Brushes.Red, right, sbdievent.Bounds.Y + 6)
                        End If

                    Else

                        ' streaming checkbox text

                        sbdievent.Graphics.DrawString("X", BoxFont, Brushes.Red, right, sbdievent.Bounds.Y + 6)
                    End If

                ElseIf myText = "OS" Then

                    sbdievent.Graphics.DrawString(myText, labelFont,
                                                      foreBrush, sbdievent.Bounds.X, sbdievent.Bounds.Y + 6)

                    ' streaming checkbox text
                    If My.Settings.streamOrders = True Then


                        ' Same three states as the prices panel, driven by the order-stream
                        ' setting and `orderStreamConnected`.
                        If orderStreamConnected = True Then
                            sbdievent.Graphics.DrawString("√", BoxFont, Brushes.LimeGreen, right, sbdievent.Bounds.Y + 6)
                        Else
                            sbdievent.Graphics.DrawString("√", BoxFont, Brushes.Red, right, sbdievent.Bounds.Y + 6)
                        End If

                    Else

                        ' streaming checkbox text

                        sbdievent.Graphics.DrawString("X", BoxFont, Brushes.Red, right, sbdievent.Bounds.Y + 6)
                    End If

                ElseIf InStr(myText, "SM:") <> 0 Then

                    ' Panels containing "SM:" are coloured by whether their text also contains
                    ' "Stake": blue-violet when it does, deep pink otherwise.
                    If InStr(myText, "Stake") <> 0 Then
                        Using stakeBrush As New SolidBrush(Color.FromArgb(100, 100, 255))
                            sbdievent.Graphics.DrawString(myText, labelFont, stakeBrush,
                                                          sbdievent.Bounds.X, sbdievent.Bounds.Y + 6)
                        End Using
                    Else
                        sbdievent.Graphics.DrawString(myText, labelFont, Brushes.DeepPink,
                                                      sbdievent.Bounds.X, sbdievent.Bounds.Y + 6)
                    End If

                ElseIf InStr(myText, "Trans:") <> 0 Then

                    Dim brushColor As Color

                    If MainForm.transCount < 4500 Then

                        brushColor = Color.Black

                    End If

                    If MainForm.transCount >= 4500 And MainForm.transCount < 5000 Then

                        brushColor = Color.Orange

                    End If

                    If MainForm.transCount >= 5000 Then

                        brushColor = Color.Red

                    End If

                    Using transBrush As New SolidBrush(brushColor)
                        sbdievent.Graphics.DrawString(myText, labelFont, transBrush,
                                                              sbdievent.Bounds.X, sbdievent.Bounds.Y + 6)
                    End Using

                ElseIf myText = "Connection quality" Then

                    sbdievent.Graphics.DrawString(myText, labelFont, foreBrush,
                                                          sbdievent.Bounds.X, sbdievent.Bounds.Y + 6)

                Else

                    ' Remaining panels are toggles, and a text containing ": off" means the toggle
                    ' is off. For example, "Stop loss: off" shows "SL" with a red X, while "Tick
                    ' offset 2" is upper-cased to "TICK OFFSET 2" and becomes "TO 2" with a green
                    ' mark.
                    Dim outText As String = myText

                    outText = Replace(outText, ": off", "")

                    If UCase(Mid(outText, 1, 9)) = "STOP LOSS" Then

                        outText = "SL"

                    End If

                    If UCase(Mid(outText, 1, 11)) = "TICK OFFSET" Then
                        outText = Replace(UCase(outText), "TICK OFFSET", "TO")

                    End If
                    sbdievent.Graphics.DrawString(outText, labelFont, foreBrush,
                                                          sbdievent.Bounds.X, sbdievent.Bounds.Y + 6)

                    ' The original panel text is tested because `outText` already has ": off"
                    ' removed.
                    If InStr(sbdievent.Panel.Text, ": off") = 0 Then

                        sbdievent.Graphics.DrawString((ChrW(&H221A)), BoxFont, Brushes.LimeGreen, right, sbdievent.Bounds.Y + 6)

                    Else

                        sbdievent.Graphics.DrawString("X", BoxFont, Brushes.Red, right, sbdievent.Bounds.Y + 6)

                    End If

                End If

            End If

        Catch ex As Exception

        Finally
            ' The empty `Catch` swallows drawing errors, so a failing panel is left partly drawn
            ' while `OnPaint` goes on to the remaining panels. The fonts are disposed only if they
            ' were created.
            backBrush.Dispose()
            foreBrush.Dispose()
            foreBrushLine.Dispose()
            blackPen.Dispose()
            If labelFont IsNot Nothing Then labelFont.Dispose()
            If BoxFont IsNot Nothing Then BoxFont.Dispose()
        End Try

    End Sub

End Class
