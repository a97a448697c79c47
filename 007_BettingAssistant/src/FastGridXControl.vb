''' <summary>
''' Grid of FastGridXRow rows over FastGridXColumn columns. Every row is rowHeight high unless
''' set otherwise, and new cells take defaultBackCol as their back colour.
''' </summary>
Public Class FastGridX
    Inherits UserControl

    ''' <summary>
    ''' What a cell of the column holds: text lines, an image, or a number with up and down
    ''' buttons (incBounds and decBounds of the cell).
    ''' </summary>
    Public Enum columnType
        text
        image
        numericUpDown
    End Enum

    ''' <summary>
    ''' Text alignment in the column, matching the left, centre and right fonts of FastGridXPanel.
    ''' </summary>
    Public Enum columnAlignment
        left
        centre
        right
    End Enum

    Public rowHeight As Integer
    Public defaultBackCol As Color

    ''' <summary>
    ''' Redraws the whole grid.
    ''' </summary>
    Public Sub refreshGrid()
        Invalidate()
    End Sub
End Class
