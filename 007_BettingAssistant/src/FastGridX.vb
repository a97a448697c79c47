' Holds the data model and drawing surface for a custom grid. Each column sets a cell type, width,
' sub-row count, header colours and numeric up/down limits. Each row builds one cell per column,
' stored under the column's name, and sizes that cell's per-sub-row text and colour arrays from
' the column's sub-row count. Rows keep a reference to their owning grid, so changing a row's
' height makes the grid refresh. The panel wraps a native drawing library through Declare entry
' points, and every entry point is keyed by the panel's window handle.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Public Class FastGridXCell

    ''' <summary>
    ''' Text for each sub-row; the constructor sizes this array but leaves every entry Nothing.
    ''' </summary>
    Public stringValue() As String
    ''' <summary>
    ''' incBounds and decBounds sit beside the overall cell rectangle, presumably the hit areas of a
    ''' numeric up/down cell.
    ''' </summary>
    Public bounds As Rectangle
    Public incBounds As Rectangle
    Public decBounds As Rectangle
    Public backColor() As Color
    Public foreColor() As Color
    Public cellImage As Image
    Public cellImageDesc As String
    Public cellType As FastGridX.columnType
    Public relatedObject As Object
    Public row As FastGridXRow
    Public column As FastGridXColumn
    Public numericUpDownValue As Decimal
    Public subRowCount As Integer
    Public spanRows As Boolean
    Public spanned As Boolean

    Public Sub New(cellType_ As FastGridX.columnType, column_ As FastGridXColumn, row_ As FastGridXRow, img As Image, subRowCount_ As Integer, defaultBackColor As Color)
        cellImage = img
        cellType = cellType_
        column = column_
        row = row_
        subRowCount = subRowCount_
        ' The upper bound is subRowCount - 1, so a column with 3 sub-rows gives indices 0 to 2.
        ' With 0 the bound is -1, which gives empty arrays and skips the loop.
        ReDim stringValue(subRowCount - 1), backColor(subRowCount - 1), foreColor(subRowCount - 1)
        ' Every sub-row starts with the grid's default background and black text.
        For a = 0 To subRowCount - 1
            backColor(a) = defaultBackColor
            foreColor(a) = Color.Black
        Next
    End Sub
End Class
Public Class FastGridXColumn
    Public colIndex As Integer
    Public colName As String
    Public headerText As String
    Public colWidth As Integer
    ''' <summary>
    ''' Each cell created for this column gets this sub-row count, which sets the length of the
    ''' cell's arrays.
    ''' </summary>
    Public subRowCount As Integer
    Public colType As FastGridX.columnType
    Public colAlignment As FastGridX.columnAlignment
    Public headerBackColor As Color
    Public headerForeColor As Color
    Public defaultImage As Image
    Public numericUpDownMin As Decimal
    Public numericUpDownMax As Decimal
    Public numericUpDownDecimals As Byte
    Public numericUpDownIncrement As Decimal

    Public Sub New(colName_ As String, headerText_ As String, colIndex_ As Integer, colWidth_ As Integer, subRowCount_ As Integer, colType_ As FastGridX.columnType, colAlignment_ As FastGridX.columnAlignment, headerBackColor_ As Color, headerForeColor_ As Color, defaultImage_ As Image, numericUpDownMin_ As Decimal, numericUpDownMax_ As Decimal, numericUpDownIncrement_ As Decimal, numericUpDownDecimals_ As Byte)
        colName = colName_
        headerText = headerText_
        colIndex = colIndex_
        colWidth = colWidth_
        subRowCount = subRowCount_
        colType = colType_
        colAlignment = colAlignment_


        If IsNothing(headerBackColor_) Then
            headerBackColor = Color.LightGray
        Else
            headerBackColor = headerBackColor_
        End If

        If IsNothing(headerForeColor_) Then
            headerForeColor = Color.Black
        Else
            headerForeColor = headerForeColor_
        End If
        defaultImage = defaultImage_

        numericUpDownMin = numericUpDownMin_
        numericUpDownMax = numericUpDownMax_
        numericUpDownIncrement = numericUpDownIncrement_
        numericUpDownDecimals = numericUpDownDecimals_
    End Sub
End Class
Public Class FastGridXRow
    ''' <summary>
    ''' Cells are keyed by column name, so cells(colName) returns the cell for that column in this
    ''' row.
    ''' </summary>
    Public cells As New Collection

    Private fGrid As FastGridX
    Private rowHeight_ As Integer
    Public Property rowHeight As Integer
        Get
            Return rowHeight_
        End Get
        Set(value As Integer)
            ' Only a real change triggers a full grid refresh, so setting the same height
            ' repeatedly costs no redraw.
            If rowHeight_ <> value Then
                rowHeight_ = value
                fGrid.refreshGrid()
            Else
                rowHeight_ = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every new row starts at the grid's current default height and gets one cell per column, in
    ''' collection order.
    ''' </summary>
    Public Sub New(columns As Collection, fGrid_ As FastGridX)
        fGrid = fGrid_
        rowHeight_ = fGrid.rowHeight
        Dim col As FastGridXColumn

        For Each col In columns
            ' A Collection rejects a duplicate key, so two columns with the same colName make this
            ' Add throw.
            cells.Add(New FastGridXCell(col.colType, col, Me, col.defaultImage, col.subRowCount, fGrid.defaultBackCol), col.colName)
        Next
    End Sub
End Class
Public Class FastGridXPanel
    Inherits Panel
    ''' <summary>
    ''' Handles are passed as Int64, so one native context is tracked per panel window.
    ''' </summary>
    Public Declare Function initGraphics Lib "RaldadorDirectX.dll" (ByVal windowHandle As Int64) As Boolean
    Public Declare Sub releaseGraphics Lib "RaldadorDirectX.dll" (ByVal windowHandle As Int64)
    Public Declare Sub bindDC Lib "RaldadorDirectX.dll" (ByVal windowHandle As Int64, ByVal dc As Int64, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
    Public Declare Sub beginDraw Lib "RaldadorDirectX.dll" (ByVal windowHandle As Int64)
    Public Declare Sub endDraw Lib "RaldadorDirectX.dll" (ByVal windowHandle As Int64)
    Public Declare Sub clearScreen Lib "RaldadorDirectX.dll" (ByVal windowHandle As Int64, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
    Public Declare Sub drawString Lib "RaldadorDirectX.dll" (ByVal windowHandle As Int64, ByVal id As Integer, ByVal s As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer)
    Public Declare Sub drawRect Lib "RaldadorDirectX.dll" (ByVal windowHandle As Int64, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer, ByVal strokeWidth As Integer)
    Public Declare Sub drawLine Lib "RaldadorDirectX.dll" (ByVal windowHandle As Int64, ByVal x As Integer, ByVal y As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer, ByVal strokeWidth As Integer)
    Public Declare Sub fillRect Lib "RaldadorDirectX.dll" (ByVal windowHandle As Int64, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal a As Integer)
    Public Declare Function initFont Lib "RaldadorDirectX.dll" (ByVal windowHandle As Int64, ByVal name As String, ByVal size As Single, ByVal align As Integer, ByVal paragraphAlign As Integer) As Integer

    Public fontLeft As Integer
    Public fontCentre As Integer
    Public fontRight As Integer

    Public Sub New()
        ' Buffered painting cuts flicker for any drawing done through the normal paint path.
        DoubleBuffered = True
    End Sub

    ''' <summary>
    ''' Reading Handle creates the window if it does not exist yet, so graphics and fonts always
    ''' bind to a live handle.
    ''' </summary>
    Public Sub initDirectX()
        initGraphics(Handle)
        ' Alignment codes 0, 1 and 2 go to the left, centre and right handles. The left font uses
        ' the panel's font size, while centre and right are fixed at size 12. The returned
        ' integers are the ids that drawString expects.
        fontLeft = initFont(Handle, Font.Name, Font.Size, 0, 1)
        fontCentre = initFont(Handle, Font.Name, 12, 1, 1)
        fontRight = initFont(Handle, Font.Name, 12, 2, 1)
    End Sub

End Class
