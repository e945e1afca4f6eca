Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'テストの共通処理：成果品を開くコマンドと同じく openfile を設定して xmlload を呼ぶ
Module Helpers
    ''' <summary>
    ''' Lets the reflection helpers reach private and Friend instance members of the forms as well
    ''' as public ones.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' Test data sits in a data folder beside the test assembly. Every relative path the tests pass
    ''' in is resolved against it.
    ''' </summary>
    Public ReadOnly DataDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")

    'WithEvents の変数は "_" 付きのフィールドに入る
    Private Function FieldInfo(ByVal target As Object, ByVal name As String) As FieldInfo
        ' The plain name is tried first, and the underscored name only when that lookup returns
        ' Nothing. If neither field exists, Field and SetField fail with a null reference.
        Return If(target.GetType().GetField(name, Flags), target.GetType().GetField("_" & name, Flags))
    End Function

    Public Function Field(ByVal target As Object, ByVal name As String) As Object
        Return FieldInfo(target, name).GetValue(target)
    End Function

    Public Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        FieldInfo(target, name).SetValue(target, value)
    End Sub

    Public Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        ' The method is matched by name only, and args go straight to it. This is how protected
        ' On… methods and private event handlers are called from the tests.
        Return target.GetType().GetMethod(name, Flags).Invoke(target, args)
    End Function

    'メッセージボックスはテストを止めるので、出たら文言を記録して閉じる
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' Shared by every test in the run. It is created on the first call to CloseMessageBoxes and
    ''' then left running.
    ''' </summary>
    Private closer As Timer

    Public Sub CloseMessageBoxes()
        ' Repeat calls return here, so only one closing timer ever exists.
        If closer IsNot Nothing Then Exit Sub
        ' Every 100 ms the timer looks for message boxes. Tick runs on the UI thread, so it only
        ' fires while messages are pumped, for example inside a modal box's own loop or during
        ' Application.DoEvents.
        closer = New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    ' The open forms are copied to a list first, because closing
                                    ' one changes Application.OpenForms while it is being walked.
                                    For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If frm.GetType().Name = "MessageBoxForm" Then
                                            ' The box text is read from its private msgbox_text
                                            ' field and kept in Messages, so tests can assert on
                                            ' what was shown.
                                            Messages.Add(CStr(Field(frm, "msgbox_text")))
                                            frm.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
    End Sub

    '表示して Form1_Load を通したあと、data 以下の XML を開く(tables を渡すとコード表はそこの CODE から読む)
    Public Function OpenDeliverable(ByVal relative As String, Optional ByVal tables As String = Nothing) As Form1
        CloseMessageBoxes()
        Dim f As New Form1
        ' Show runs Form1_Load before any of the fields below are set.
        f.Show()
        'Form1_Load はコード表をランナーのフォルダに探すので、CODE が置かれたテスト出力に向ける
        SetField(f, "FolderName", If(tables Is Nothing, AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c), Path.Combine(DataDir, tables)))
        SetField(f, "openfile", Path.Combine(DataDir, relative))
        ' xmlload reads the file named by openfile, so openfile has to be set before this call.
        Invoke(f, "xmlload")
        ' Pumps pending messages so the layout and painting started by the load finish before the
        ' test inspects the form.
        Application.DoEvents()
        Return f
    End Function

    'Process.Start に渡ったファイルを知るため、そのファイルを自分のパスを記録するスクリプトに置き換える
    Public ReadOnly OpenedLog As String = Path.Combine(Path.GetTempPath(), "opened.log")

    Public Function Openable(ByVal relative As String) As String
        Dim full As String = Path.Combine(DataDir, relative)
        ' The data file is overwritten with a shell script. When run, the script appends its own
        ' path ($0) to OpenedLog, so opening it through Process.Start leaves a trace.
        File.WriteAllText(full, "#!/bin/sh" & vbLf & "echo ""$0"" >> """ & OpenedLog & """" & vbLf)
        ' The script has to be executable to run. WaitForExit makes sure the mode is set before
        ' the test goes on.
        Process.Start("chmod", "+x """ & full & """").WaitForExit()
        ' A log left by an earlier open is removed, so Opened only sees an open that happens after
        ' this call.
        File.Delete(OpenedLog)
        Return full
    End Function

    '記録されたパス("/" 区切り)。3 秒待っても無ければ ""
    Public Function Opened() As String
        ' Up to 30 checks 100 ms apart, about 3 seconds in all.
        For i As Integer = 1 To 30
            If File.Exists(OpenedLog) Then
                ' A short extra wait lets the script finish writing before the log is read.
                Threading.Thread.Sleep(100)
                ' The newline written by echo is trimmed, and backslashes become "/" so the result
                ' compares with paths built by Path.Combine.
                Return File.ReadAllText(OpenedLog).Trim().Replace("\", "/")
            End If
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    'グリッドのセルをユーザーがクリックしたときと同じくイベントを起こす
    Public Sub Raise(ByVal g As DataGridView, ByVal method As String, ByVal e As EventArgs)
        ' The protected On… method raises the grid's event, so the form's handler runs as if the
        ' user had acted.
        Invoke(g, method, e)
        ' Lets any form opened by the handler appear before the caller looks for it.
        Application.DoEvents()
    End Sub

    Public Sub Click(ByVal g As DataGridView, ByVal column As String, ByVal row As Integer)
        ' Looks the column up by name, so tests do not depend on column positions.
        Raise(g, "OnCellContentClick", New DataGridViewCellEventArgs(g.Columns(column).Index, row))
    End Sub

    Public Function Grid(ByVal f As Form1, ByVal name As String) As DataGridView
        Return CType(Field(f, name), DataGridView)
    End Function

    Public Function ControlText(ByVal f As Object, ByVal name As String) As String
        Return CType(Field(f, name), Control).Text
    End Function

    Public Function TabTexts(ByVal f As Form1) As List(Of String)
        Dim texts As New List(Of String)
        For Each p As TabPage In CType(Field(f, "TabControl1"), TabControl).TabPages
            texts.Add(p.Text)
        Next
        Return texts
    End Function

    '最後に開いた T のフォーム
    Public Function OpenedForm(Of T As Form)() As T
        Application.DoEvents()
        ' Last throws when no form of type T is open, which fails the test at this point.
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    'Form2/Form3 の Friend のグリッド
    Public Function SubGrid(ByVal f As Form, ByVal name As String) As DataGridView
        Return CType(Field(f, name), DataGridView)
    End Function

    '詳細情報の行を "見出し2文字目以降=値" で
    Public Function Cells(ByVal g As DataGridView) As List(Of String)
        Dim texts As New List(Of String)
        For Each r As DataGridViewRow In g.Rows
            ' Cells 1 and 2 are joined. An empty value concatenates as empty text, giving a string
            ' that ends in "=", which the tests match as such.
            texts.Add(r.Cells(1).Value & "=" & r.Cells(2).Value)
        Next
        Return texts
    End Function

    'グリッドを画像に描き、セルの内側右下(文字の無いところ)の色を返す
    Public Function PaperIn(ByVal g As DataGridView, ByVal column As Object, ByVal row As Integer) As Color
        ' These are the cell's bounds in grid coordinates. Drawing the whole grid into a bitmap of
        ' the same size keeps those coordinates valid for GetPixel.
        Dim r As Rectangle = g.GetCellDisplayRectangle(g.Columns(column).Index, row, False)
        Dim bmp As New Bitmap(g.Width, g.Height)
        g.DrawToBitmap(bmp, New Rectangle(0, 0, g.Width, g.Height))
        ' Four pixels in from the right and bottom edges stays inside the cell's border lines.
        Return bmp.GetPixel(r.Right - 4, r.Bottom - 4)
    End Function

    'グリッドを画像に描き、セルの内側(罫線を除く)にある濃い画素を数える
    Public Function InkIn(ByVal g As DataGridView, ByVal column As Object, ByVal row As Integer) As Integer
        Dim r As Rectangle = g.GetCellDisplayRectangle(g.Columns(column).Index, row, False)
        Dim bmp As New Bitmap(g.Width, g.Height)
        g.DrawToBitmap(bmp, New Rectangle(0, 0, g.Width, g.Height))
        Dim ink As Integer = 0
        ' The cell is shrunk by 3 pixels at the left and top and 4 at the right and bottom, so
        ' border lines are not counted as ink.
        For x As Integer = r.Left + 3 To r.Right - 4
            For y As Integer = r.Top + 3 To r.Bottom - 4
                Dim c As Color = bmp.GetPixel(x, y)
                ' CInt widens the first channel so the sum can reach 765 without Byte overflow. A
                ' pixel counts when its channels add up to less than 450: black (0) counts, while
                ' mid-gray 150,150,150 (exactly 450) and white (765) do not.
                If CInt(c.R) + c.G + c.B < 450 Then ink += 1
            Next
        Next
        Return ink
    End Function
End Module
