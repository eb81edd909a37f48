''' <summary>
''' 図面から取り出した室のデータと、Excel への書き出し先。ExcelWork が読む。
''' </summary>
Public Module ModuleCommon
    Public Structure stPoint
        Public ptX As Double
        Public ptY As Double
    End Structure

    '面積（mm²）と重心（mm）
    Public Structure stMenseki
        Public Square As Double
        Public FocusPnt As stPoint
    End Structure

    Public Structure stName
        Public Name As String
    End Structure

    ''' <summary>
    ''' Typed text such as "B3"; nothing here checks it.
    ''' </summary>
    Public sSheetName As String
    Public sStartCellName As String
    ''' <summary>
    ''' One entry per filled room-grid row; Nothing when that grid is empty.
    ''' </summary>
    Public stSitsu() As stMenseki
    'stSitsu と同じ順の室名
    Public stSitsuName() As stName
    ''' <summary>
    ''' Filled from its own grid, so its length need not match stSitsu's.
    ''' </summary>
    Public stYukou() As stMenseki
End Module
