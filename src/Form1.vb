''' <summary>
''' Copies the three text boxes and both grids into ModuleCommon's shared variables, then hands off
''' to ExcelWork, which writes either into the workbook whose path is in TextBox1 or into a new
''' workbook. Both handlers call SetData first, so the shared variables hold this click's input, not
''' the previous click's, by the time ExcelWork is called.
''' </summary>
Public Class Form1

    '既存のブックに書き出す
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        SetData()
        Dim oExcelWork As New ExcelWork
        oExcelWork.sPath = TextBox1.Text
        oExcelWork.ExcelOpen()
    End Sub

    '新規ブックに書き出す
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        SetData()
        Dim oExcelWork As New ExcelWork
        oExcelWork.ExcelNew()
    End Sub

    '画面の入力を共通の変数に入れる（空の表は Nothing のまま）
    Private Sub SetData()
        sSheetName = TextBox2.Text
        sStartCellName = TextBox3.Text
        ' Reset first, so an empty grid leaves its array Nothing rather than keeping old rows;
        ' ReDim Preserve below grows each array to row.Index + 1 elements.
        stSitsu = Nothing
        stSitsuName = Nothing
        stYukou = Nothing

        Dim bName As Boolean = False
        For Each row As DataGridViewRow In DataGridView1.Rows
            If Not row.IsNewRow Then
                ReDim Preserve stSitsu(row.Index)
                ReDim Preserve stSitsuName(row.Index)
                stSitsuName(row.Index).Name = row.Cells(0).Value
                ' The room grid has the name in column 0, so its numbers start at column 1; the
                ' effective-area grid below starts at column 0.
                stSitsu(row.Index) = GetMenseki(row, 1)
                ' An empty cell gives Nothing, and VB compares Nothing as equal to "", so only a
                ' typed name sets bName.
                If stSitsuName(row.Index).Name <> "" Then bName = True
            End If
        Next
        '室名が一つもなければ室名の列は書かない
        If Not bName Then stSitsuName = Nothing

        For Each row As DataGridViewRow In DataGridView2.Rows
            If Not row.IsNewRow Then
                ReDim Preserve stYukou(row.Index)
                stYukou(row.Index) = GetMenseki(row, 0)
            End If
        Next
    End Sub

    '面積、重心X、重心Y の順の列から読む
    Private Function GetMenseki(row As DataGridViewRow, iCol As Integer) As stMenseki
        ' Val gives 0 for blank or non-numeric text and stops at the first character it cannot
        ' read, so "12.5m" reads as 12.5.
        GetMenseki.Square = Val(row.Cells(iCol).Value)
        GetMenseki.FocusPnt.ptX = Val(row.Cells(iCol + 1).Value)
        GetMenseki.FocusPnt.ptY = Val(row.Cells(iCol + 2).Value)
    End Function

End Class
