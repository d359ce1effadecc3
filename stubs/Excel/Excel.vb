' Stand-in for Microsoft Excel's automation server "Excel.Application", which NGTrace2 creates with
' CreateObject and drives late-bound to export buffers. It holds only the members NGTrace2 calls;
' SaveAs writes a real .xlsx workbook with the Open XML SDK, one sheet per worksheet in order.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml.Packaging
Imports X = DocumentFormat.OpenXml.Spreadsheet

<ProgId("Excel.Application")>
Public Class Application
    Public Property DisplayAlerts As Boolean = True
    Public ReadOnly Property Workbooks As New Workbooks

    ''' <summary>
    ''' The version of this stand-in, "major.minor".
    ''' </summary>
    Public ReadOnly Property Version As String
        Get
            Return GetType(Application).Assembly.GetName().Version.ToString(2)
        End Get
    End Property

    Public Sub Quit()
    End Sub
End Class

Public Class Workbooks
    Public Function Add(Optional Template As Object = Nothing) As Workbook
        Return New Workbook
    End Function
End Class

Public Class Workbook
    Public ReadOnly Property Sheets As New Sheets

    Public ReadOnly Property Worksheets As Sheets
        Get
            Return Sheets
        End Get
    End Property

    ''' <summary>
    ''' A new workbook has one empty sheet, as Excel gives it.
    ''' </summary>
    Public Sub New()
        Sheets.Add()
    End Sub

    ''' <summary>
    ''' Writes the workbook to Filename as .xlsx; the other arguments are accepted and not used.
    ''' A text cell is written as inline text, any other value as a number.
    ''' </summary>
    Public Sub SaveAs(Optional Filename As Object = Nothing, Optional FileFormat As Object = Nothing, Optional Password As Object = Nothing,
                      Optional WriteResPassword As Object = Nothing, Optional ReadOnlyRecommended As Object = Nothing,
                      Optional CreateBackup As Object = Nothing, Optional AccessMode As Object = Nothing,
                      Optional ConflictResolution As Object = Nothing, Optional AddToMru As Object = Nothing,
                      Optional TextCodepage As Object = Nothing, Optional TextVisualLayout As Object = Nothing, Optional Local As Object = Nothing)
        Using doc As SpreadsheetDocument = SpreadsheetDocument.Create(CStr(Filename), DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
            Dim bookPart As WorkbookPart = doc.AddWorkbookPart()
            bookPart.Workbook = New X.Workbook()
            Dim sheetList As X.Sheets = bookPart.Workbook.AppendChild(New X.Sheets())
            Dim sheetId As UInteger = 1
            For Each sheet As Worksheet In Sheets
                Dim data As New X.SheetData()
                Dim row As X.Row = Nothing
                For Each cell As KeyValuePair(Of Long, Object) In sheet.Values.OrderBy(Function(c) c.Key)
                    Dim iRow As Integer = CInt(cell.Key \ Worksheet.MaxColumns)
                    If row Is Nothing OrElse row.RowIndex.Value <> iRow Then
                        row = data.AppendChild(New X.Row With {.RowIndex = CUInt(iRow)})
                    End If
                    Dim newCell As New X.Cell With {.CellReference = Worksheet.ColumnName(CInt(cell.Key Mod Worksheet.MaxColumns)) & iRow}
                    If TypeOf cell.Value Is String Then
                        newCell.DataType = X.CellValues.InlineString
                        newCell.InlineString = New X.InlineString(New X.Text(CStr(cell.Value)))
                    Else
                        newCell.CellValue = New X.CellValue(Convert.ToDouble(cell.Value).ToString(CultureInfo.InvariantCulture))
                    End If
                    row.AppendChild(newCell)
                Next
                Dim sheetPart As WorksheetPart = bookPart.AddNewPart(Of WorksheetPart)()
                sheetPart.Worksheet = New X.Worksheet(data)
                sheetList.AppendChild(New X.Sheet With {.Id = bookPart.GetIdOfPart(sheetPart), .SheetId = sheetId, .Name = sheet.Name})
                sheetId += 1UI
            Next
        End Using
    End Sub

    Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing, Optional RouteWorkbook As Object = Nothing)
    End Sub
End Class

Public Class Sheets
    Implements IEnumerable

    Private ReadOnly _Sheets As New List(Of Worksheet)

    ''' <summary>
    ''' A sheet by its position from 1 or by its name.
    ''' </summary>
    Default Public ReadOnly Property Item(Index As Object) As Worksheet
        Get
            If TypeOf Index Is String Then Return _Sheets.First(Function(s) String.Compare(s.Name, CStr(Index), True) = 0)
            Return _Sheets(CInt(Index) - 1)
        End Get
    End Property

    ''' <summary>
    ''' A new empty sheet, placed after After, else before Before, else first.
    ''' </summary>
    Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing, Optional Count As Object = Nothing,
                        Optional Type As Object = Nothing) As Worksheet
        Dim sheet As New Worksheet(Me)
        Dim iNumber As Integer = 1
        While _Sheets.Exists(Function(s) s.Name = "Sheet" & iNumber)
            iNumber += 1
        End While
        sheet.Name = "Sheet" & iNumber
        If TypeOf After Is Worksheet Then
            _Sheets.Insert(_Sheets.IndexOf(CType(After, Worksheet)) + 1, sheet)
        ElseIf TypeOf Before Is Worksheet Then
            _Sheets.Insert(_Sheets.IndexOf(CType(Before, Worksheet)), sheet)
        Else
            _Sheets.Insert(0, sheet)
        End If
        Return sheet
    End Function

    Friend Sub Remove(sheet As Worksheet)
        _Sheets.Remove(sheet)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _Sheets.ToList.GetEnumerator()
    End Function
End Class

Public Class Worksheet
    Friend Const MaxColumns As Long = 16384
    Private ReadOnly _Owner As Sheets
    ' The cell values, keyed by row * MaxColumns + column.
    Friend ReadOnly Values As New Dictionary(Of Long, Object)

    Public Property Name As String

    Friend Sub New(owner As Sheets)
        _Owner = owner
    End Sub

    ''' <summary>
    ''' A text starting with an apostrophe is text, and the apostrophe is not stored. Nothing empties
    ''' the cell.
    ''' </summary>
    Public WriteOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As Object
        Set(value As Object)
            If TypeOf value Is String AndAlso CStr(value).StartsWith("'") Then value = CStr(value).Substring(1)
            If value Is Nothing Then
                Values.Remove(RowIndex * MaxColumns + ColumnIndex)
            Else
                Values(RowIndex * MaxColumns + ColumnIndex) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The cell named by Cell1, such as "A10"; Cell2 is not used.
    ''' </summary>
    Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
        Dim sRef As String = CStr(Cell1).ToUpperInvariant
        Dim iLetters As Integer = sRef.TakeWhile(Function(c) Char.IsLetter(c)).Count
        Dim iColumn As Integer = 0
        For Each c As Char In sRef.Substring(0, iLetters)
            iColumn = iColumn * 26 + (AscW(c) - AscW("A"c) + 1)
        Next
        Return New Range(Me, CInt(sRef.Substring(iLetters)), iColumn, 1, 1)
    End Function

    Public Sub Delete()
        _Owner.Remove(Me)
    End Sub

    Friend Shared Function ColumnName(iColumn As Integer) As String
        Dim sName As String = ""
        While iColumn > 0
            sName = ChrW(AscW("A"c) + (iColumn - 1) Mod 26) & sName
            iColumn = (iColumn - 1) \ 26
        End While
        Return sName
    End Function
End Class

Public Class Range
    Private ReadOnly _Sheet As Worksheet
    Private ReadOnly _Row, _Column, _Rows, _Columns As Integer

    Friend Sub New(sheet As Worksheet, iRow As Integer, iColumn As Integer, iRows As Integer, iColumns As Integer)
        _Sheet = sheet
        _Row = iRow
        _Column = iColumn
        _Rows = iRows
        _Columns = iColumns
    End Sub

    Public Function Resize(Optional RowSize As Object = Nothing, Optional ColumnSize As Object = Nothing) As Range
        Return New Range(_Sheet, _Row, _Column, CInt(RowSize), CInt(ColumnSize))
    End Function

    ''' <summary>
    ''' Setting a two-dimensional array fills the range from its first cell; any other value goes
    ''' into every cell of the range.
    ''' </summary>
    Public WriteOnly Property Value As Object
        Set(value As Object)
            For r As Integer = 0 To _Rows - 1
                For c As Integer = 0 To _Columns - 1
                    If TypeOf value Is Array AndAlso CType(value, Array).Rank = 2 Then
                        _Sheet.Cells(_Row + r, _Column + c) = CType(value, Array).GetValue(r, c)
                    Else
                        _Sheet.Cells(_Row + r, _Column + c) = value
                    End If
                Next
            Next
        End Set
    End Property
End Class
