' スタブ: Microsoft Excel の相互運用アセンブリ（Microsoft.Office.Interop.Excel）の代わり。
' Excel も COM もない環境で、ExcelWork が呼ぶメンバーだけを持ち、ClosedXML で .xlsx を読み書きする。
Imports ClosedXML.Excel

Public Class Application
    ''' <summary>
    ''' Only stored and never read in this stub, whereas Excel uses it to suppress its prompts.
    ''' </summary>
    Public Property DisplayAlerts As Boolean
    Public ReadOnly Property Workbooks As New Workbooks

    '終了するプロセスはない
    Public Sub Quit()
    End Sub
End Class

Public Class Workbooks
    Public Function Open(Filename As String) As Workbook
        Return New Workbook(New XLWorkbook(Filename), Filename)
    End Function

    '新規ブックは Excel と同じく Sheet1 を一枚持つ
    Public Function Add() As Workbook
        Dim xlBook As New XLWorkbook
        xlBook.AddWorksheet("Sheet1")
        Return New Workbook(xlBook, Nothing)
    End Function
End Class

Public Class Workbook
    Private ReadOnly xlBook As XLWorkbook
    Private sFileName As String

    Friend Sub New(book As XLWorkbook, fileName As String)
        xlBook = book
        sFileName = fileName
    End Sub

    Public ReadOnly Property Sheets As Sheets
        Get
            Return New Sheets(xlBook)
        End Get
    End Property

    Public Sub Save()
        xlBook.SaveAs(sFileName)
    End Sub

    Public Sub SaveAs(Filename As Object)
        sFileName = Filename
        Save()
    End Sub

    Public Sub Close(SaveChanges As Object)
        If SaveChanges Then Save()
        xlBook.Dispose()
    End Sub
End Class

Public Class Sheets
    Implements IEnumerable

    Private ReadOnly xlBook As XLWorkbook

    Friend Sub New(book As XLWorkbook)
        xlBook = book
    End Sub

    Public Function Add() As Object
        ' Appends after every existing sheet, whereas Excel's Sheets.Add with no arguments inserts
        ' before the active sheet.
        Return New Worksheet(xlBook.AddWorksheet("Sheet" & (xlBook.Worksheets.Count + 1)))
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return xlBook.Worksheets.Select(Function(xlSheet) New Worksheet(xlSheet)).GetEnumerator()
    End Function
End Class

Public Class Worksheet
    Private ReadOnly xlSheet As IXLWorksheet

    Friend Sub New(sheet As IXLWorksheet)
        xlSheet = sheet
    End Sub

    Public Property Name As String
        Get
            Return xlSheet.Name
        End Get
        Set(value As String)
            xlSheet.Name = value
        End Set
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(xlSheet, Nothing)
        End Get
    End Property
End Class

'シート全体（Cells）または一つのセル
Public Class Range
    Private ReadOnly xlSheet As IXLWorksheet
    Private ReadOnly xlCell As IXLCell

    Friend Sub New(sheet As IXLWorksheet, cell As IXLCell)
        xlSheet = sheet
        xlCell = cell
    End Sub

    Default Public Property Item(RowIndex As Object, ColumnIndex As Object) As Object
        Get
            Return New Range(xlSheet, xlSheet.Cell(CInt(RowIndex), CInt(ColumnIndex)))
        End Get
        Set(value As Object)
            xlSheet.Cell(CInt(RowIndex), CInt(ColumnIndex)).Value = XLCellValue.FromObject(value)
        End Set
    End Property

    Public WriteOnly Property IndentLevel As Object
        Set(value As Object)
            xlCell.Style.Alignment.Indent = value
        End Set
    End Property
End Class
