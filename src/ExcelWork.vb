' Writes a table of per-room area values into an Excel worksheet through COM interop, either into
' an existing workbook at sPath (ExcelOpen) or into a new workbook that the user saves through
' Form1.SaveFileDialog1 (ExcelNew). Both methods turn sStartCellName into a row and column and
' look for a sheet named sSheetName. They then write an optional name column, an area column from
' stSitsu, and an optional effective-area column whose values come from stYukou entries matched to
' rooms by focus point. The worksheets, sheet collection, workbook, workbook collection and
' application are handed to Marshal.ReleaseComObject in turn, with Quit called before the
' application is released.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices

Public Class ExcelWork
    ''' <summary>
    ''' Workbook path opened by ExcelOpen; ExcelNew does not read it.
    ''' </summary>
    Public Property sPath As String

    ''' <summary>
    ''' Opens the workbook at sPath and fills the sheet named sSheetName in place, saving it only
    ''' when that sheet exists and a start cell is given; otherwise the book is closed unsaved.
    ''' </summary>
    Sub ExcelOpen()

        Dim oExcel As Excel.Application = Nothing
        Dim oBooks As Excel.Workbooks = Nothing
        Dim oBook As Excel.Workbook = Nothing
        Dim oSheets As Excel.Sheets = Nothing
        Dim xlDst As Excel.Range = Nothing

        'エクセルの起動
        oExcel = New Excel.Application
        oExcel.DisplayAlerts = True

        'ブックを開く
        oBooks = oExcel.Workbooks
        oBook = oBooks.Open(sPath)

        'ブックの選択
        oSheets = oBook.Sheets


        ' 1-based column (X) and row (Y) numbers passed to Cells(row, column).
        Dim iStartX, iStartY As Integer

        '文字判定、ポイントの求めるため
        Dim py_sstring As String = "abcdefghijklmnopqrstuvwxyz"

        Dim py_col, py_row, sStart As String


        '開始位置判定
        sStart = sStartCellName
        ' Parsing and writing only run when a start cell name is given.
        If sStart <> "" Then

            ' Only the first two characters decide the column format, so the column name may have
            ' one or two letters; the rest of sStart must be digits, because the implicit
            ' string-to-Integer conversion of iStartY throws on anything else.
            py_row = Microsoft.VisualBasic.Left(sStart, 2)
            py_col = Microsoft.VisualBasic.Right(py_row, 1)

            ' Second character is not a letter, so the column is one letter: e.g. "B3" gives
            ' iStartX = 2 (position of "b" in the alphabet, case-insensitive through
            ' CompareMethod.Text) and iStartY = 3.
            If Char.IsLetter(py_col) = False Then
                Dim py_len As Integer
                py_len = Microsoft.VisualBasic.Len(sStart)

                py_col = Microsoft.VisualBasic.Left(py_row, 1)
                iStartX = InStr(1, py_sstring, py_col, CompareMethod.Text)
                iStartY = Microsoft.VisualBasic.Right(sStart, py_len - 1)


            ElseIf Char.IsLetter(py_col) = True Then
                Dim py_len As Integer
                py_len = Microsoft.VisualBasic.Len(sStart)

                py_col = Microsoft.VisualBasic.Left(py_row, 1)
                py_row = Microsoft.VisualBasic.Right(py_row, 1)

                Dim py_colX, py_colY As Integer
                py_colX = InStr(1, py_sstring, py_col, CompareMethod.Text)
                py_colY = InStr(1, py_sstring, py_row, CompareMethod.Text)

                ' Two-letter column in base 26: "AB12" gives py_colX = 1 and py_colY = 2, so
                ' iStartX = 1 * 26 + 2 = 28 and iStartY = Right("AB12", 2) = 12.
                iStartX = py_colX * 26 + py_colY
                iStartY = Microsoft.VisualBasic.Right(sStart, py_len - 2)

            End If

            '確認ビット初期化
            Dim iChk As Integer = 0

            '最後に一つ選択として保留
            For Each ws As Excel.Worksheet In oSheets
                Dim wsName As String = ws.Name

                If wsName = sSheetName Then

                    '同じシート名があった

                    'ここでは常にセルを指定します。
                    xlDst = ws.Cells
                    ' Records that the target sheet was found, so that the not-found message after
                    ' the loop is skipped and xlDst is released.
                    iChk = 1

                    With ws

                        Dim iSitsu, iRowNo, iW As Integer
                        Dim iKaisu As Integer

                        iW = 0
                        ' When stSitsu is Nothing, no cells are written, but the completion
                        ' message and the save still follow.
                        If stSitsu IsNot Nothing Then
                            '室名,面積データを書き込む

                            iSitsu = UBound(stSitsu) + 1

                            ' A name column shifts the following columns one place right through
                            ' iW, so stSitsuName needs at least as many entries as stSitsu.
                            If stSitsuName IsNot Nothing Then
                                .Cells(iStartY, iStartX) = "室名"
                                .Cells(iStartY, iStartX).IndentLevel = 1
                                For iRowNo = 0 To iSitsu - 1
                                    .Cells(iStartY + iRowNo + 1, iStartX) = stSitsuName(iRowNo).Name
                                Next
                                iW = 1
                            End If

                            '表作成
                            .Cells(iStartY, iStartX + iW) = "壁芯面積"
                            .Cells(iStartY, iStartX + iW).IndentLevel = 1
                            ' Each area is divided by 1,000,000, e.g. a Square of 12,500,000 is
                            ' written as 12.5, one row per room below the header.
                            For iRowNo = 0 To iSitsu - 1
                                .Cells(iStartY + iRowNo + 1, iStartX + iW) = stSitsu(iRowNo).Square / 1000000
                            Next


                            ' Effective-area column sits just right of the area column; a room
                            ' with no match leaves its cell empty.
                            If stYukou IsNot Nothing Then '有効面積別書込み
                                .Cells(iStartY, iStartX + iW + 1) = "有効面積"
                                .Cells(iStartY, iStartX + iW + 1).IndentLevel = 1

                                For iRowNo = 0 To iSitsu - 1 '室毎にループ
                                    iKaisu = 0
                                    For j = 0 To UBound(stYukou)    '有効面積データを取り出す為のループ
                                        ' A stYukou entry matches when both its X and Y focus
                                        ' coordinates differ from the room's by strictly less than
                                        ' 500: (1000, 2000) against (1400, 1600) matches, but
                                        ' against (1500, 2000) it does not. Only the first match
                                        ' is used.
                                        If Math.Abs(stSitsu(iRowNo).FocusPnt.ptX - stYukou(j).FocusPnt.ptX) < 500 And Math.Abs(stSitsu(iRowNo).FocusPnt.ptY - stYukou(j).FocusPnt.ptY) < 500 Then
                                            .Cells(iStartY + iRowNo + 1, iStartX + iW + 1) = stYukou(j).Square / 1000000
                                            iKaisu = 1
                                            Exit For
                                        End If
                                    Next
                                    ' The warning appears once for every unmatched room, so
                                    ' several unmatched rooms produce several dialogs.
                                    If iKaisu = 0 Then
                                        MessageBox.Show("一部の不整形な室は有効面積をExcelに書き出せません。" & vbCrLf & "（図面への書き出しは完了しています。）", "注意")
                                    End If
                                    'ここに、master室とマッチしない時の、アラートを出す
                                Next
                            End If

                        End If

                    End With

                    ' The completion message comes before the Save call, so the workbook is saved
                    ' to sPath only after the user dismisses it.
                    MessageBox.Show("書き出しが完了しました。", "確認")
                    'ブックを保存
                    oBook.Save()

                End If
                ' Each worksheet enumerated is released inside the loop, whether or not it
                ' matched.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(ws)
            Next

            If iChk = 0 Then
                '指定シートが見つからないときの処理
                MessageBox.Show("指定のシートが見つかりません。" & vbCrLf & "書き出しを中止します。", "注意")
            Else
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlDst)
            End If

        End If

        'Excelを閉じる
        System.Runtime.InteropServices.Marshal.ReleaseComObject(oSheets)
        ' Close(False) discards unsaved changes; any write was already saved inside the loop, and
        ' with no start cell or no matching sheet nothing is kept.
        oBook.Close(False)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(oBook)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(oBooks)
        ' Quit runs before the application object is released, after the workbook and collections
        ' have been let go.
        oExcel.Quit()
        System.Runtime.InteropServices.Marshal.ReleaseComObject(oExcel)

    End Sub

    ''' <summary>
    ''' Creates a new workbook and fills either an existing sheet named sSheetName or, if the new
    ''' book has none, a sheet added with that name; the user then picks a file to save it to.
    ''' </summary>
    Sub ExcelNew()

        Dim oExcel As Excel.Application = Nothing
        Dim oBooks As Excel.Workbooks = Nothing
        Dim oBook As Excel.Workbook = Nothing
        Dim oSheets As Excel.Sheets = Nothing
        Dim xlDst As Excel.Range = Nothing


        'エクセルの起動
        oExcel = New Excel.Application
        oExcel.DisplayAlerts = True

        '新規ブックの追加
        oBooks = oExcel.Workbooks
        ' A new book holds only Excel's default sheets, so the loop below matches only if
        ' sSheetName equals one of their names.
        oBook = oBooks.Add()

        'ブックの選択
        oSheets = oBook.Sheets
        Dim newSh As Excel.Worksheet

        Dim iStartX, iStartY As Integer
        '文字判定、ポイントの求めるため
        Dim py_sstring As String = "abcdefghijklmnopqrstuvwxyz"

        Dim py_col, py_row, sStart As String

        '開始位置判定
        sStart = sStartCellName
        ' With no start cell, nothing is written, no save dialog appears and the new book is
        ' discarded at Close(False).
        If sStart <> "" Then

            py_row = Microsoft.VisualBasic.Left(sStart, 2)
            py_col = Microsoft.VisualBasic.Right(py_row, 1)

            ' Same column parsing as ExcelOpen: "B3" gives column 2 and row 3, "AB12" gives column
            ' 28 and row 12.
            If Char.IsLetter(py_col) = False Then
                Dim py_len As Integer
                py_len = Microsoft.VisualBasic.Len(sStart)

                py_col = Microsoft.VisualBasic.Left(py_row, 1)
                iStartX = InStr(1, py_sstring, py_col, CompareMethod.Text)
                iStartY = Microsoft.VisualBasic.Right(sStart, py_len - 1)


            ElseIf Char.IsLetter(py_col) = True Then
                Dim py_len As Integer
                py_len = Microsoft.VisualBasic.Len(sStart)

                py_col = Microsoft.VisualBasic.Left(py_row, 1)
                py_row = Microsoft.VisualBasic.Right(py_row, 1)

                Dim py_colX, py_colY As Integer
                py_colX = InStr(1, py_sstring, py_col, CompareMethod.Text)
                py_colY = InStr(1, py_sstring, py_row, CompareMethod.Text)

                iStartX = py_colX * 26 + py_colY
                iStartY = Microsoft.VisualBasic.Right(sStart, py_len - 2)

            End If


            '確認ビット初期化
            Dim iChk As Integer = 0
            '最後に一つ選択として保留
            For Each ws As Excel.Worksheet In oSheets
                Dim wsName As String = ws.Name

                If wsName = sSheetName Then

                    'ここでは常にセルを指定します。
                    xlDst = ws.Cells
                    iChk = 1


                    With ws

                        Dim iSitsu, iRowNo, iW As Integer
                        Dim iKaisu As Integer
                        iW = 0

                        ' Same layout as ExcelOpen: name column, area column shifted by iW, then
                        ' the effective-area column.
                        If stSitsu IsNot Nothing Then
                            '室名,面積データを書き込む

                            iSitsu = UBound(stSitsu) + 1

                            If stSitsuName IsNot Nothing Then
                                .Cells(iStartY, iStartX) = "室名"
                                .Cells(iStartY, iStartX).IndentLevel = 1
                                For iRowNo = 0 To iSitsu - 1
                                    .Cells(iStartY + iRowNo + 1, iStartX) = stSitsuName(iRowNo).Name
                                Next
                                iW = 1
                            End If

                            '表作成
                            .Cells(iStartY, iStartX + iW) = "壁芯面積"
                            .Cells(iStartY, iStartX + iW).IndentLevel = 1
                            For iRowNo = 0 To iSitsu - 1
                                .Cells(iStartY + iRowNo + 1, iStartX + iW) = stSitsu(iRowNo).Square / 1000000
                            Next


                            If stYukou IsNot Nothing Then
                                .Cells(iStartY, iStartX + iW + 1) = "有効面積"
                                .Cells(iStartY, iStartX + iW + 1).IndentLevel = 1

                                For iRowNo = 0 To iSitsu - 1 '室毎にループ
                                    iKaisu = 0
                                    For j = 0 To UBound(stYukou)    '有効面積データを取り出す為のループ
                                        ' Uses the same matching rule of an X and Y difference
                                        ' below 500, keeping the first stYukou entry that fits.
                                        If Math.Abs(stSitsu(iRowNo).FocusPnt.ptX - stYukou(j).FocusPnt.ptX) < 500 And Math.Abs(stSitsu(iRowNo).FocusPnt.ptY - stYukou(j).FocusPnt.ptY) < 500 Then
                                            .Cells(iStartY + iRowNo + 1, iStartX + iW + 1) = stYukou(j).Square / 1000000
                                            iKaisu = 1
                                            Exit For
                                        End If
                                    Next
                                    If iKaisu = 0 Then
                                        MessageBox.Show("不整形な室は有効面積をExcelに書き出せません。", "注意")
                                    End If
                                    'ここに、master室とマッチしない時の、アラートを出す
                                Next
                            End If

                        End If

                    End With

                    MessageBox.Show("書き出しが完了しました。", "確認")
                    ' xlDst is released here, inside the loop, because this method has no release
                    ' for it after the loop.
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(xlDst)

                End If
                ' Every default sheet enumerated is released, matched or not.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(ws)
            Next

            ' Not found, so a sheet is added to the collection, named sSheetName and filled with
            ' the same table.
            If iChk = 0 Then
                '指定シートが見つからないときの処理
                '新しいシートを作成する処理
                newSh = oSheets.Add()

                'name設定
                '保存先のSheetNameに挿入
                newSh.Name = sSheetName
                ' Receives the new sheet's Cells range so it can be released alongside newSh once
                ' writing is done.
                xlDst = newSh.Cells

                With newSh

                    Dim iSitsu, iRowNo, iW As Integer
                    Dim iKaisu As Integer
                    iW = 0

                    If stSitsu IsNot Nothing Then
                        '室名,面積データを書き込む
                        iSitsu = UBound(stSitsu) + 1

                        If stSitsuName IsNot Nothing Then
                            .Cells(iStartY, iStartX) = "室名"
                            .Cells(iStartY, iStartX).IndentLevel = 1
                            For iRowNo = 0 To iSitsu - 1
                                .Cells(iStartY + iRowNo + 1, iStartX) = stSitsuName(iRowNo).Name
                            Next
                            iW = 1
                        End If

                        '表作成
                        .Cells(iStartY, iStartX + iW) = "壁芯面積"
                        .Cells(iStartY, iStartX + iW).IndentLevel = 1
                        For iRowNo = 0 To iSitsu - 1
                            .Cells(iStartY + iRowNo + 1, iStartX + iW) = stSitsu(iRowNo).Square / 1000000
                        Next


                        If stYukou IsNot Nothing Then
                            .Cells(iStartY, iStartX + iW + 1) = "有効面積"
                            .Cells(iStartY, iStartX + iW + 1).IndentLevel = 1

                            For iRowNo = 0 To iSitsu - 1 '室毎にループ
                                iKaisu = 0
                                For j = 0 To UBound(stYukou)    '有効面積データを取り出す為のループ
                                    If Math.Abs(stSitsu(iRowNo).FocusPnt.ptX - stYukou(j).FocusPnt.ptX) < 500 And Math.Abs(stSitsu(iRowNo).FocusPnt.ptY - stYukou(j).FocusPnt.ptY) < 500 Then
                                        .Cells(iStartY + iRowNo + 1, iStartX + iW + 1) = stYukou(j).Square / 1000000
                                        iKaisu = 1
                                        Exit For
                                    End If

                                Next
                                If iKaisu = 0 Then
                                    MessageBox.Show("一部の不整形な室は有効面積をExcelに書き出せません。" & vbCrLf & "（図面への書き出しは完了しています。）", "注意")
                                End If
                                'ここに、master室とマッチしない時の、アラートを出す
                            Next
                        End If

                    End If

                End With

                MessageBox.Show("書き出しが完了しました。", "確認")
                ' Releases the range and the added sheet before the save dialog is shown.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlDst)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(newSh)

            End If

            ' SaveFileDialog1 is reached through Form1's default instance, so this method depends
            ' on that form; cancelling skips SaveAs and the book is lost at Close(False).
            If Form1.SaveFileDialog1.ShowDialog() = DialogResult.OK Then

                oBook.SaveAs(Form1.SaveFileDialog1.FileName)

            End If

        End If

        System.Runtime.InteropServices.Marshal.ReleaseComObject(oSheets)
        ' Closes without saving, since any kept copy was written by SaveAs above.
        oBook.Close(False)

        System.Runtime.InteropServices.Marshal.ReleaseComObject(oBook)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(oBooks)
        oExcel.Quit()

        System.Runtime.InteropServices.Marshal.ReleaseComObject(oExcel)

    End Sub

End Class
