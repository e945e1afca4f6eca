'打合せ簿一覧(meetload)用の型付きデータセット
Partial Public Class DataSet1
    Inherits System.Data.DataSet

    ''' <summary>
    ''' The only table of this data set. It is created once in the constructor and returned as the
    ''' same instance by the DataTable1 property.
    ''' </summary>
    Private tableDataTable1 As DataTable1DataTable

    Public Sub New()
        tableDataTable1 = New DataTable1DataTable
        Me.Tables.Add(tableDataTable1)
    End Sub

    Public ReadOnly Property DataTable1() As DataTable1DataTable
        Get
            Return tableDataTable1
        End Get
    End Property

    Partial Public Class DataTable1DataTable
        Inherits System.Data.DataTable

        Public Sub New()
            MyBase.New("DataTable1")
            ' Every column is a String, and columns are added in this order. AddDataTable1Row
            ' relies on this order when it passes values by position.
            For Each col As String In New String() {"番号", "打合せ簿名称", "種類", "管理区分", "作成者", "提出先", "発行日付", "受理日付", "ID", "工事帳票種類"}
                Me.Columns.Add(col, GetType(String))
            Next
        End Sub

        ''' <summary>
        ''' Rows.Add takes the values by position, so each argument lands in the column at the same
        ''' place in the list above. The new row is appended to this table and returned.
        ''' </summary>
        Public Function AddDataTable1Row(ByVal 番号 As String, ByVal 打合せ簿名称 As String, ByVal 種類 As String, ByVal 管理区分 As String, ByVal 作成者 As String, ByVal 提出先 As String, ByVal 発行日付 As String, ByVal 受理日付 As String, ByVal ID As String, ByVal 工事帳票種類 As String) As System.Data.DataRow
            Return Me.Rows.Add(番号, 打合せ簿名称, 種類, 管理区分, 作成者, 提出先, 発行日付, 受理日付, ID, 工事帳票種類)
        End Function
    End Class
End Class
