'工事写真一覧(photload、photdload)用の型付きデータセット
Partial Public Class DataSet2
    Inherits System.Data.DataSet

    ''' <summary>
    ''' The only table of this data set. It is built once in the constructor and handed out
    ''' unchanged by the DataTable2 property.
    ''' </summary>
    Private tableDataTable2 As DataTable2DataTable

    Public Sub New()
        tableDataTable2 = New DataTable2DataTable
        Me.Tables.Add(tableDataTable2)
    End Sub

    Public ReadOnly Property DataTable2() As DataTable2DataTable
        Get
            Return tableDataTable2
        End Get
    End Property

    Partial Public Class DataTable2DataTable
        Inherits System.Data.DataTable

        Public Sub New()
            MyBase.New("DataTable2")
            ' The table has thirteen columns: シリアル番号 as UInteger first, then ten String columns,
            ' then INDEX as Integer and 提出頻度写真 as String.
            Me.Columns.Add("シリアル番号", GetType(UInteger))
            For Each col As String In New String() {"写真タイトル", "大分類", "写真区分", "工種", "種別", "細別", "撮影日", "撮影箇所", "メディア番号", "写真ファイル名"}
                Me.Columns.Add(col, GetType(String))
            Next
            ' INDEX and 提出頻度写真 follow the ten text columns, so they are the twelfth and thirteenth
            ' values in AddDataTable2Row.
            Me.Columns.Add("INDEX", GetType(Integer))
            Me.Columns.Add("提出頻度写真", GetType(String))
        End Sub

        Public Function AddDataTable2Row(ByVal シリアル番号 As UInteger, ByVal 写真タイトル As String, ByVal 大分類 As String, ByVal 写真区分 As String, ByVal 工種 As String, ByVal 種別 As String, ByVal 細別 As String, ByVal 撮影日 As String, ByVal 撮影箇所 As String, ByVal メディア番号 As String, ByVal 写真ファイル名 As String, ByVal INDEX As Integer, ByVal 提出頻度写真 As String) As System.Data.DataRow
            ' Values map to columns by position. A value that cannot be converted to its column's
            ' type makes Rows.Add throw rather than add a row.
            Return Me.Rows.Add(シリアル番号, 写真タイトル, 大分類, 写真区分, 工種, 種別, 細別, 撮影日, 撮影箇所, メディア番号, 写真ファイル名, INDEX, 提出頻度写真)
        End Function
    End Class
End Class
