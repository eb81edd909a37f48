' スタブ: System.Runtime.InteropServices.Marshal の代わり（Mono には COM がないため）。
' プログラムのアセンブリに組み込まれ、ExcelWork の ReleaseComObject 呼出しを受ける。
' Excel の代わりのオブジェクトは COM ではないので、解放する参照はなく 0 を返す。
Namespace Global.System.Runtime.InteropServices
    Friend Class Marshal
        Public Shared Function ReleaseComObject(o As Object) As Integer
            Return 0
        End Function
    End Class
End Namespace
