' A stand-in of the spreadsheet application for the program's Excel link, where no spreadsheet
' application can be reached: the class whose ProgId is "Excel.Application", with its workbooks,
' worksheets and ranges, and only the members that the link calls. A workbook is a plain text file
' that lists its sheets' names, one a line (a new workbook gets "Sheet1"). Each sheet is a text file
' beside it, "<workbook path>.<sheet name>.txt", one line a row and its cells apart by tabs. A sheet
' is written there each time the program writes to it, and read again when the file has changed
' since, so that what a user types into it reaches the program. Cells keep the values and formulas
' written to them as Excel keeps them: numbers as Double, numeric text as a number, a leading
' apostrophe marks text; a formula is kept as its text and not worked out.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("Excel.Application")>
Public Class Application
    Public ReadOnly Property Workbooks As Workbooks

    Public Sub New()
        Workbooks = New Workbooks(Me)
    End Sub
End Class

''' <summary>The open workbooks of the application, 1-based.</summary>
Public Class Workbooks
    Private ReadOnly app As Application
    Private ReadOnly books As New List(Of Workbook)

    Friend Sub New(ByVal app_ As Application)
        app = app_
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            SyncLock books
                Return books.Count
            End SyncLock
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Workbook
        Get
            SyncLock books
                Return books(index - 1)
            End SyncLock
        End Get
    End Property

    ''' <summary>Opens the workbook of the file (creating the file when there is none); a workbook
    ''' already open is handed back as it is.</summary>
    Public Function Open(ByVal Filename As String) As Workbook
        Dim full As String = Path.GetFullPath(Filename)
        SyncLock books
            For Each b As Workbook In books
                If b.FullName = full Then Return b
            Next
            Dim book As New Workbook(app, full)
            books.Add(book)
            Return book
        End SyncLock
    End Function
End Class

Public Class Workbook
    Public ReadOnly Property Application As Application
    Public ReadOnly Property FullName As String
    Private ReadOnly sheets As New Dictionary(Of String, Worksheet)

    Friend Sub New(ByVal app As Application, ByVal fullName_ As String)
        Application = app
        FullName = fullName_
        If Not File.Exists(FullName) Then File.WriteAllText(FullName, "Sheet1" & Environment.NewLine)
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Path.GetFileName(FullName)
        End Get
    End Property

    ''' <summary>The sheets that the workbook's file names, in its order.</summary>
    Public ReadOnly Property Worksheets As Worksheets
        Get
            Dim list As New List(Of Worksheet)
            SyncLock sheets
                For Each line As String In File.ReadAllLines(FullName)
                    Dim sheetName As String = line.Trim
                    If sheetName = "" Then Continue For
                    If Not sheets.ContainsKey(sheetName) Then sheets.Add(sheetName, New Worksheet(Me, sheetName))
                    list.Add(sheets(sheetName))
                Next
            End SyncLock
            Return New Worksheets(list)
        End Get
    End Property
End Class

''' <summary>The sheets of a workbook, 1-based.</summary>
Public Class Worksheets
    Private ReadOnly list As List(Of Worksheet)

    Friend Sub New(ByVal list_ As List(Of Worksheet))
        list = list_
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return list.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Worksheet
        Get
            Return list(index - 1)
        End Get
    End Property
End Class

Public Class Worksheet
    Public ReadOnly Property Name As String
    Public ReadOnly Property Parent As Workbook
    ''' <summary>The sheet's file beside the workbook's.</summary>
    Public ReadOnly Property FileName As String
    Private ReadOnly values As New Dictionary(Of Long, Object)
    Private fileStamp As String = ""

    Friend Sub New(ByVal book As Workbook, ByVal sheetName As String)
        Parent = book
        Name = sheetName
        FileName = book.FullName & "." & sheetName & ".txt"
    End Sub

    ''' <summary>The range between two cells given in the A1 style, or one cell.</summary>
    Public Function Range(ByVal Cell1 As String, Optional ByVal Cell2 As String = Nothing) As Range
        Dim r1, c1, r2, c2 As Integer
        parseRef(Cell1, r1, c1)
        If String.IsNullOrEmpty(Cell2) Then
            r2 = r1
            c2 = c1
        Else
            parseRef(Cell2, r2, c2)
        End If
        Return New Range(Me, Math.Min(r1, r2), Math.Min(c1, c2), Math.Abs(r2 - r1) + 1, Math.Abs(c2 - c1) + 1)
    End Function

    ''' <summary>The cell at the 1-based row and column.</summary>
    Public Function Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
        Return New Range(Me, RowIndex, ColumnIndex, 1, 1)
    End Function

    Private Shared Sub parseRef(ByVal ref As String, ByRef row As Integer, ByRef col As Integer)
        row = 0
        col = 0
        For Each c As Char In ref.Replace("$", "").ToUpperInvariant
            If c >= "A"c And c <= "Z"c Then
                col = col * 26 + (AscW(c) - AscW("A"c) + 1)
            ElseIf Char.IsDigit(c) Then
                row = row * 10 + (AscW(c) - AscW("0"c))
            Else
                Throw New ArgumentException("Not a cell reference: " & ref)
            End If
        Next
        If row < 1 Or col < 1 Then Throw New ArgumentException("Not a cell reference: " & ref)
    End Sub

    Private Shared Function key(ByVal row As Integer, ByVal col As Integer) As Long
        Return CLng(row) * 100000L + col
    End Function

    Friend Function getCell(ByVal row As Integer, ByVal col As Integer) As Object
        SyncLock values
            readIfChanged()
            Dim v As Object = Nothing
            values.TryGetValue(key(row, col), v)
            Return v
        End SyncLock
    End Function

    ''' <summary>Sets a block of cells, values(i, j) going to the cell i rows and j columns from the
    ''' top left one, and writes the sheet's file.</summary>
    Friend Sub setCells(ByVal row As Integer, ByVal col As Integer, ByVal block As Object(,))
        SyncLock values
            readIfChanged()
            For i As Integer = 0 To block.GetLength(0) - 1
                For j As Integer = 0 To block.GetLength(1) - 1
                    Dim v As Object = cellValue(block(i, j))
                    If IsNothing(v) Then
                        values.Remove(key(row + i, col + j))
                    Else
                        values(key(row + i, col + j)) = v
                    End If
                Next
            Next
            write()
        End SyncLock
    End Sub

    ''' <summary>A value as a cell keeps it: Nothing for an empty cell, Double for a number,
    ''' numeric text and TRUE/FALSE as a number and a Boolean, text after an apostrophe as it is.
    ''' </summary>
    Private Shared Function cellValue(ByVal v As Object) As Object
        If IsNothing(v) OrElse TypeOf v Is DBNull Then Return Nothing
        If TypeOf v Is Boolean Or TypeOf v Is Date Then Return v
        If TypeOf v Is String Then
            Dim s As String = CStr(v)
            If s = "" Then Return Nothing
            If s.StartsWith("'") Then Return s.Substring(1)
            Dim d As Double
            If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            If s.ToUpperInvariant = "TRUE" Then Return True
            If s.ToUpperInvariant = "FALSE" Then Return False
            Return s
        End If
        If TypeOf v Is IConvertible Then
            Try
                Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
            Catch ex As FormatException
            Catch ex As InvalidCastException
            End Try
        End If
        Return v.ToString
    End Function

    ''' <summary>A cell as its file shows it; text that would read back as another value gets the
    ''' apostrophe.</summary>
    Private Shared Function cellText(ByVal v As Object) As String
        Dim s As String
        If TypeOf v Is Double Then
            s = CDbl(v).ToString("R", CultureInfo.InvariantCulture)
        ElseIf TypeOf v Is Boolean Then
            s = If(CBool(v), "TRUE", "FALSE")
        ElseIf TypeOf v Is Date Then
            s = CDate(v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        Else
            s = v.ToString
            If s.StartsWith("'") OrElse Not TypeOf cellValue(s) Is String Then s = "'" & s
        End If
        Return s.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ")
    End Function

    Private Function stampOf() As String
        Dim fi As New FileInfo(FileName)
        If Not fi.Exists Then Return ""
        Return fi.LastWriteTimeUtc.Ticks.ToString & "/" & fi.Length.ToString
    End Function

    ''' <summary>Reads the sheet's file again when it has changed since it was last read or
    ''' written.</summary>
    Private Sub readIfChanged()
        Dim stamp As String = stampOf()
        If stamp = fileStamp Then Exit Sub
        values.Clear()
        If stamp <> "" Then
            Dim lines() As String = File.ReadAllLines(FileName)
            For r As Integer = 0 To lines.Length - 1
                Dim fields() As String = lines(r).Split(CChar(vbTab))
                For c As Integer = 0 To fields.Length - 1
                    Dim v As Object = cellValue(fields(c))
                    If Not IsNothing(v) Then values(key(r + 1, c + 1)) = v
                Next
            Next
        End If
        fileStamp = stamp
    End Sub

    Private Sub write()
        Dim maxRow, maxCol As Integer
        For Each k As Long In values.Keys
            maxRow = Math.Max(maxRow, CInt(k \ 100000L))
            maxCol = Math.Max(maxCol, CInt(k Mod 100000L))
        Next
        Dim lines(maxRow - 1) As String
        For r As Integer = 1 To maxRow
            Dim fields As New List(Of String)
            For c As Integer = 1 To maxCol
                Dim v As Object = Nothing
                fields.Add(If(values.TryGetValue(key(r, c), v), cellText(v), ""))
            Next
            lines(r - 1) = String.Join(vbTab, fields).TrimEnd(CChar(vbTab))
        Next
        File.WriteAllLines(FileName, lines)
        fileStamp = stampOf()
    End Sub
End Class

''' <summary>A block of cells of a sheet.</summary>
Public Class Range
    Private ReadOnly sheet As Worksheet
    Public ReadOnly Property Row As Integer
    Public ReadOnly Property Column As Integer
    Private ReadOnly nRows, nCols, countOf As Integer

    Friend Sub New(ByVal sheet_ As Worksheet, ByVal row_ As Integer, ByVal col_ As Integer, ByVal rows_ As Integer, ByVal cols_ As Integer, Optional ByVal count_ As Integer = -1)
        sheet = sheet_
        Row = row_
        Column = col_
        nRows = rows_
        nCols = cols_
        countOf = If(count_ < 0, rows_ * cols_, count_)
    End Sub

    ''' <summary>The rows of the range; their Count is the number of rows.</summary>
    Public ReadOnly Property Rows As Range
        Get
            Return New Range(sheet, Row, Column, nRows, nCols, nRows)
        End Get
    End Property

    ''' <summary>The columns of the range; their Count is the number of columns.</summary>
    Public ReadOnly Property Columns As Range
        Get
            Return New Range(sheet, Row, Column, nRows, nCols, nCols)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return countOf
        End Get
    End Property

    ''' <summary>The cell at the 1-based row and column counted from the range's top left cell.
    ''' </summary>
    Public Function Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
        Return New Range(sheet, Row + RowIndex - 1, Column + ColumnIndex - 1, 1, 1)
    End Function

    ''' <summary>One cell's value, or the block's values as an array with lower bounds 1. Setting
    ''' a single value fills every cell; setting an array fills the cells from its first element,
    ''' and a cell past the array's end gets #N/A.</summary>
    Public Property Value As Object
        Get
            If nRows = 1 And nCols = 1 Then Return sheet.getCell(Row, Column)
            Dim values As Object(,) = CType(Array.CreateInstance(GetType(Object), {nRows, nCols}, {1, 1}), Object(,))
            For i As Integer = 1 To nRows
                For j As Integer = 1 To nCols
                    values(i, j) = sheet.getCell(Row + i - 1, Column + j - 1)
                Next
            Next
            Return values
        End Get
        Set(ByVal v As Object)
            Dim block(nRows - 1, nCols - 1) As Object
            Dim arr As Array = TryCast(v, Array)
            For i As Integer = 0 To nRows - 1
                For j As Integer = 0 To nCols - 1
                    If IsNothing(arr) Then
                        block(i, j) = v
                    ElseIf arr.Rank = 2 Then
                        If i < arr.GetLength(0) And j < arr.GetLength(1) Then block(i, j) = arr.GetValue(arr.GetLowerBound(0) + i, arr.GetLowerBound(1) + j) Else block(i, j) = "#N/A"
                    ElseIf arr.Rank = 1 Then
                        If j < arr.Length Then block(i, j) = arr.GetValue(arr.GetLowerBound(0) + j) Else block(i, j) = "#N/A"
                    End If
                Next
            Next
            sheet.setCells(Row, Column, block)
        End Set
    End Property
End Class
