''' <summary>
''' 使用例の環境設定画面。コントロール名を clsSample のプロパティ名にそろえる。
''' </summary>
Public Class frmOption
End Class
