''' <summary>
''' Tab control that paints its own tab headers using colors from application settings. The
''' constructor enables user painting, so OnPaint fills the clipped area with the configured back
''' color and, for each tab page in order, builds a DrawItemEventArgs from its header rectangle and
''' hands it to myDrawItem. myDrawItem shows the selected tab in the plain back color and the others
''' lightened, with the page text in the fore color.
''' </summary>
Public Class BettingOptionsTabControl
    Inherits TabControl

    ' Constructor
    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        ' UserPaint routes all drawing through OnPaint; without it the system would draw standard
        ' tabs.
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        UpdateStyles() ' Apply the style changes
    End Sub

    ' Function to lighten a color
    Private Function lightenColor(col As Color) As Color
        Return ControlPaint.Light(col, 0.8)
    End Function
    Private Function lightenColor2(col As Color) As Color
        Return ControlPaint.Light(col, 0.5)
    End Function

    ' Override OnPaint to draw the custom tab control
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        ' Create parameters to draw each tab item
        Dim tabRect As Rectangle = New Rectangle
        Dim args As DrawItemEventArgs = Nothing
        ' Starts at -1 and is incremented before use, so the first tab gets index 0.
        Dim ii As Integer = -1
        Dim ww As Integer = 0

        ' Fill background of tab area
        Using backBrush As New SolidBrush(My.Settings.bettingOptionsBackColor)
            e.Graphics.FillRectangle(backBrush, e.ClipRectangle)
        End Using



        ' Loop through each tab
        For Each tp As TabPage In TabPages
            ii = ii + 1

            ' Get the tab rect
            tabRect = GetTabRect(ii)

            ' Create the draw parameters
            args = New DrawItemEventArgs( _
                e.Graphics, Me.Font, tabRect, ii, DrawItemState.None)

            myDrawItem(args)

            ww = ww + Me.ItemSize.Width
        Next
    End Sub

    Private Sub myDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim pp As Pen = New Pen(My.Settings.bettingOptionsBackColor)
        Dim bb As SolidBrush
        If Me.SelectedIndex = e.Index Then
            bb = New SolidBrush(My.Settings.bettingOptionsBackColor)
        Else
            bb = New SolidBrush(lightenColor(My.Settings.bettingOptionsBackColor))
        End If

        e.Graphics.FillRectangle(bb, e.Bounds)
        Using foreBrush As New SolidBrush(My.Settings.bettingOptionsForeColor)
            e.Graphics.DrawString(Me.TabPages(e.Index).Text, Me.Font, foreBrush, e.Bounds)
        End Using
        ' Unselected tabs get an outline in the back color, setting them apart from the lightened
        ' fill.
        If Me.SelectedIndex <> e.Index Then
            e.Graphics.DrawRectangle(pp, e.Bounds)
        End If
        pp.Dispose()
        bb.Dispose()
    End Sub
End Class
