'詳細情報の表示用フォーム。呼び出し側がLabel1とDataGridView2を埋めて表示する。
Public Class Form3

End Class
