Imports System.Reflection
Imports ClosedXML.Excel

''' <summary>
''' Form1 に入力してボタンを押し、書き出された .xlsx を読み返す。表示されたダイアログはタイマーで記録して閉じる。
''' </summary>
Public Class ExcelWorkTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own empty GUID folder,
    ''' which Dispose deletes along with every file saved in it.
    ''' </summary>
    Private ReadOnly sDir As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
    Private ReadOnly sSaveFile As String = IO.Path.Combine(sDir, "新規.xlsx")
    ''' <summary>
    ''' This is the default instance; after Dispose, the next access to My.Forms.Form1 creates a new
    ''' form, so grid rows do not carry over between tests.
    ''' </summary>
    Private ReadOnly oForm As Form1 = My.Forms.Form1
    '表示されたダイアログ（タイトル:本文、保存ダイアログは「保存」）
    Private ReadOnly lstDialog As New List(Of String)
    '保存ダイアログで保存を押すか、取り消すか
    Private bSave As Boolean = True

    Public Sub New()
        IO.Directory.CreateDirectory(sDir)
        oForm.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oForm.Dispose()
        IO.Directory.Delete(sDir, True)
    End Sub

    <Fact>
    Public Sub ExcelOpen_WritesRoomTableAtStartCell()
        NewBook()
        ' Areas are in mm²: the asserted 12.5 and 8 are 12500000 and 8000000 divided by 1,000,000.
        oForm.DataGridView1.Rows.Add("居室", "12500000", "1000", "1000")
        oForm.DataGridView1.Rows.Add("倉庫", "8000000", "5000", "5000")
        '居室とは X が 500 ずれ、倉庫とは Y だけが合わない
        oForm.DataGridView2.Rows.Add("9000000", "1500", "1000")
        oForm.DataGridView2.Rows.Add("7000000", "5000", "6000")
        ' This row gives 居室 its expected 10 (10000000 / 1,000,000); 倉庫 gets no effective area,
        ' which is what raises the warning dialog.
        oForm.DataGridView2.Rows.Add("10000000", "1400", "600")

        ' The start cell is typed in lower case and is still expected at B3.
        Click(oForm.Button1, "面積", "b3")

        Assert.Equal({"注意:一部の不整形な室は有効面積をExcelに書き出せません。" & vbCrLf & "（図面への書き出しは完了しています。）",
                      "確認:書き出しが完了しました。"}, lstDialog)
        Using oBook As New XLWorkbook(oForm.TextBox1.Text)
            Dim oRange = oBook.Worksheet("面積").Range("B3:D5")
            ' Texts reads row by row: the headers in B3:D3, then one row per room, with 倉庫's
            ' effective-area cell left blank.
            Assert.Equal({"室名", "壁芯面積", "有効面積", "居室", "12.5", "10", "倉庫", "8", ""}, Texts(oRange))
            Assert.Equal(12.5, oRange.Cell(2, 2).Value.GetNumber())
            Assert.All(oRange.FirstRow().Cells(), Sub(c) Assert.Equal(1, c.Style.Alignment.Indent))
        End Using
    End Sub

    <Fact>
    Public Sub ExcelOpen_WithoutNamesOrEffectiveAreas_WritesAreasOnly()
        NewBook()
        ' With the only name empty, Form1 drops the name column, and the untouched second grid
        ' leaves stYukou Nothing, so only the area column is expected.
        oForm.DataGridView1.Rows.Add("", "12500000", "1000", "1000")

        Click(oForm.Button1, "面積", "B3")

        Using oBook As New XLWorkbook(oForm.TextBox1.Text)
            Assert.Equal({"壁芯面積", "", "12.5", ""}, Texts(oBook.Worksheet("面積").Range("B3:C4")))
        End Using
    End Sub

    <Theory>
    <InlineData("無し", "B3", "注意:指定のシートが見つかりません。" & vbCrLf & "書き出しを中止します。")>
    <InlineData("面積", "", Nothing)>
    Public Sub ExcelOpen_LeavesBookUnchanged(sSheet As String, sStart As String, sDialog As String)
        ' The bytes are read before the click so the final comparison proves nothing was saved;
        ' the second case expects no dialog at all for an empty start cell.
        Dim bBook As Byte() = IO.File.ReadAllBytes(NewBook())
        oForm.DataGridView1.Rows.Add("居室", "12500000", "1000", "1000")

        Click(oForm.Button1, sSheet, sStart)

        Assert.Equal(If(sDialog Is Nothing, {}, {sDialog}), lstDialog)
        Assert.Equal(bBook, IO.File.ReadAllBytes(oForm.TextBox1.Text))
    End Sub

    <Theory>
    <InlineData("Sheet1", "Sheet1")>
    <InlineData("集計", "Sheet1,集計")>
    Public Sub ExcelNew_WritesNamedSheetAndSavesWhereChosen(sSheet As String, sSheets As String)
        oForm.DataGridView1.Rows.Add("居室", "12500000", "1000", "1000")
        oForm.DataGridView2.Rows.Add("10000000", "1000", "1000")

        ' For Sheet1, the new book's own sheet is expected to be written; any other name expects
        ' an added sheet after Sheet1.
        Click(oForm.Button2, sSheet, "AB12")

        Assert.Equal({"確認:書き出しが完了しました。", "保存"}, lstDialog)
        Using oBook As New XLWorkbook(sSaveFile)
            Assert.Equal(sSheets.Split(","c), oBook.Worksheets.Select(Function(ws) ws.Name))
            Assert.Equal({"室名", "壁芯面積", "有効面積", "居室", "12.5", "10"}, Texts(oBook.Worksheet(sSheet).Range("AB12:AD13")))
        End Using
    End Sub

    <Fact>
    Public Sub ExcelNew_CancelledDialogSavesNothing()
        ' Makes CloseDialogs cancel the save dialog instead of accepting it.
        bSave = False
        oForm.DataGridView1.Rows.Add("居室", "12500000", "1000", "1000")

        Click(oForm.Button2, "Sheet1", "B3")

        Assert.Equal({"確認:書き出しが完了しました。", "保存"}, lstDialog)
        Assert.False(IO.File.Exists(sSaveFile))
    End Sub

    '既存のブック（シート「面積」）を作り、そのパスを入力する
    Private Function NewBook() As String
        ' Each call overwrites 既存.xlsx and returns its path so a test can snapshot the file first.
        oForm.TextBox1.Text = IO.Path.Combine(sDir, "既存.xlsx")
        Using oBook As New XLWorkbook
            oBook.AddWorksheet("面積")
            oBook.SaveAs(oForm.TextBox1.Text)
        End Using
        Return oForm.TextBox1.Text
    End Function

    Private Sub Click(oButton As Button, sSheet As String, sStart As String)
        oForm.TextBox2.Text = sSheet
        oForm.TextBox3.Text = sStart
        ' Preset so that accepting the save dialog writes to sSaveFile.
        oForm.SaveFileDialog1.FileName = sSaveFile
        ' A WinForms timer ticks on the UI thread, and the modal dialogs shown inside PerformClick
        ' keep pumping messages, so CloseDialogs runs every 100 ms while the click is still
        ' blocked; disposing the timer stops it afterwards.
        Using oTimer As New Timer With {.Interval = 100}
            AddHandler oTimer.Tick, AddressOf CloseDialogs
            oTimer.Start()
            oButton.PerformClick()
        End Using
    End Sub

    Private Sub CloseDialogs(sender As Object, e As EventArgs)
        ' Copied to an array because closing a dialog removes it from OpenForms during the loop.
        For Each oDialog As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If oDialog Is oForm OrElse Not oDialog.Visible Then Continue For
            'Mono の MessageBox は本文をこのフィールドに持つ
            Dim oText As FieldInfo = oDialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            ' Any visible form without that field is taken to be the save dialog.
            If oText IsNot Nothing Then
                lstDialog.Add(oDialog.Text & ":" & oText.GetValue(oDialog))
                oDialog.Close()
            Else
                lstDialog.Add("保存")
                ' Clicking AcceptButton confirms with the preset file name; closing the dialog
                ' cancels it.
                If bSave Then oDialog.AcceptButton.PerformClick() Else oDialog.Close()
            End If
        Next
    End Sub

    Private Shared Function Texts(oRange As IXLRange) As String()
        ' Cells() walks the range row by row, and GetString gives "" for empty cells, which is the
        ' order and form of the expected arrays.
        Return oRange.Cells().Select(Function(c) c.GetString()).ToArray()
    End Function
End Class
