' Handles clicks in the testh grid of test records, builds a detail window from GRNDTST.XML, saves
' a chosen test file, switches the visible panels and maps code values into display text. The test
' folder comes from root, and it depends on whether openfile names BORING.XML. A left click on the
' 試験名称 column opens the test file. A left click on 詳細情報表示 fills a new Form3 grid from the 試験情報
' node picked by the row. A right click stores the same file path in safile and shows
' ContextMenuStrip1, and filesave_Click then copies that path, so a right click must come before
' the save. The remaining routines style the last grid row, set aftercode and hensokuti from
' codes, and update actcon when the tab changes.
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The row's cells are read by offset from the clicked column: the sub-folder name is two
    ''' columns left of 試験名称, the file name is one column right, and the title is four columns left
    ''' of 詳細情報表示. Reordering the grid's columns breaks these lookups.
    ''' </summary>
    Private Sub testh_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles testh.CellContentClick
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "試験名称" Then
            Dim tsubunn As String = CStr(dgv.Item(e.ColumnIndex - 2, e.RowIndex).Value)
            Dim tfilelocation As String = CStr(dgv.Item(e.ColumnIndex + 1, e.RowIndex).Value)
            Dim tfilename As String
            Dim tbase As String
            ' Dir returns only the file-name part of openfile. When it is BORING.XML, the TEST
            ' folder sits directly under root. For example, root "C:\d", sub-folder "A1" and file
            ' "x.pdf" give "C:\d\TEST\A1\x.pdf". Otherwise the path gains a "\BORING" level.
            If Dir(openfile) = "BORING.XML" Then
                tbase = root & "\TEST"
                tfilename = root & "\TEST\" & tsubunn & "\" & tfilelocation
            Else
                tbase = root & "\BORING\TEST"
                tfilename = root & "\BORING\TEST\" & tsubunn & "\" & tfilelocation
            End If
            ' The file is opened only when IsInsideFolder accepts the built path against tbase and
            ' the file exists. Otherwise the missing-file message is shown. Any exception from
            ' Process.Start is turned into the cannot-open message.
            If IsInsideFolder(tbase, tfilename) AndAlso File.Exists(tfilename) Then
                Try
                    System.Diagnostics.Process.Start(tfilename)
                Catch ex As Exception
                    MsgBox("このファイルは開けません。", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "ファイルを開く")
                End Try
            Else
                MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "ファイルを開く")
            End If
        End If

        If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "詳細情報表示" Then
            Dim form3 As New Form3
            form3.Label1.Text = "試験名称：" + dgv.Item(e.ColumnIndex - 4, e.RowIndex).Value
            Dim f1 As String
            If Dir(openfile) = "BORING.XML" Then
                f1 = root & "\TEST\GRNDTST.XML"
            Else
                f1 = root & "\BORING\TEST\GRNDTST.XML"
            End If

            ' If GRNDTST.XML is absent, Form3 is still shown, with only its title label filled.
            If File.Exists(f1) Then
                Dim xmlDoc As XmlDocument = New XmlDocument()
                ' With no resolver, Load does not fetch external DTDs or entities named in the
                ' file.
                xmlDoc.XmlResolver = Nothing
                ' Cell 2 of the clicked row must hold a zero-based position among all 試験情報
                ' elements in the document, because xmlb is indexed with it directly.
                Dim ii As Integer = CInt(dgv.Rows(e.RowIndex).Cells(2).Value)
                xmlDoc.Load(f1)
                Dim xmlb As XmlNodeList = xmlDoc.GetElementsByTagName("試験情報")
                ' Each grid row splits its caption into a first character and the rest, across two
                ' columns. Section header rows like this one have an empty value and a SeaShell
                ' background. Row 0 is coloured on the assumption that this header is the first
                ' row added.
                form3.DataGridView2.Rows.Add("位", "置情報", "")
                form3.DataGridView2.Rows(0).DefaultCellStyle.BackColor = Color.SeaShell
                form3.DataGridView2.Rows(0).DefaultCellStyle.SelectionBackColor = Color.SeaShell
                ' Presence is tested with SelectNodes before each read, because SelectSingleNode
                ' yields Nothing for a missing element and reading InnerText from it would throw.
                If xmlb(ii).SelectNodes("位置情報/経度").Count = 0 Then
                    form3.DataGridView2.Rows.Add("経", "度", "-")
                Else
                    Dim ed As String = ""
                    Dim em As String = ""
                    Dim es As String = ""
                    If xmlb(ii).SelectNodes("位置情報/経度/経度_度").Count = 0 Then
                    Else
                        ed = xmlb(ii).SelectSingleNode("位置情報/経度/経度_度").InnerText
                    End If
                    If xmlb(ii).SelectNodes("位置情報/経度/経度_分").Count = 0 Then
                    Else
                        em = xmlb(ii).SelectNodes("位置情報/経度").Item(0).SelectSingleNode("経度_分").InnerText
                    End If
                    If xmlb(ii).SelectNodes("位置情報/経度/経度_秒").Count = 0 Then
                    Else
                        es = xmlb(ii).SelectNodes("位置情報/経度").Item(0).SelectSingleNode("経度_秒").InnerText
                    End If
                    ' Missing parts stay empty rather than zero. Degrees 135, minutes 30 and
                    ' seconds 15 give 135°30’15", and degrees alone give 135°’".
                    form3.DataGridView2.Rows.Add("経", "度", ed & "°" & em & "’" & es & """")
                End If

                If xmlb(ii).SelectNodes("位置情報/緯度").Count = 0 Then
                    form3.DataGridView2.Rows.Add("緯", "度", "-")
                Else
                    Dim ed As String = ""
                    Dim em As String = ""
                    Dim es As String = ""
                    If xmlb(ii).SelectNodes("位置情報/緯度/緯度_度").Count = 0 Then
                    Else
                        ed = xmlb(ii).SelectNodes("位置情報/緯度").Item(0).SelectSingleNode("緯度_度").InnerText
                    End If
                    If xmlb(ii).SelectNodes("位置情報/緯度/緯度_分").Count = 0 Then
                    Else
                        em = xmlb(ii).SelectNodes("位置情報/緯度").Item(0).SelectSingleNode("緯度_分").InnerText
                    End If
                    If xmlb(ii).SelectNodes("位置情報/緯度/緯度_秒").Count = 0 Then
                    Else
                        es = xmlb(ii).SelectNodes("位置情報/緯度").Item(0).SelectSingleNode("緯度_秒").InnerText
                    End If
                    form3.DataGridView2.Rows.Add("緯", "度", ed & "°" & em & "’" & es & """")
                End If

                If xmlb(ii).SelectNodes("位置情報/測地系").Count = 0 Then
                    form3.DataGridView2.Rows.Add("測", "地系", "-")
                Else
                    ' A datum code of "1" or "0" gains a label, and any other text is shown as it
                    ' is. chsokuti below uses the two-digit codes "00" and "01" instead.
                    If xmlb(ii).SelectNodes("位置情報").Item(0).SelectSingleNode("測地系").InnerText = "1" Then
                        form3.DataGridView2.Rows.Add("測", "地系", "1 ：世界測地系")
                    ElseIf xmlb(ii).SelectNodes("位置情報").Item(0).SelectSingleNode("測地系").InnerText = "0" Then
                        form3.DataGridView2.Rows.Add("測", "地系", "0 ：日本測地系")
                    Else
                        form3.DataGridView2.Rows.Add("測", "地系", xmlb(ii).SelectNodes("位置情報").Item(0).SelectSingleNode("測地系").InnerText)
                    End If
                End If

                If xmlb(ii).SelectNodes("位置情報/標高").Count = 0 Then
                    form3.DataGridView2.Rows.Add("標", "高", "-")
                Else
                    ' Elevation is shown as its raw text with " m" appended, for example "12.3"
                    ' becomes "12.3 m".
                    form3.DataGridView2.Rows.Add("標", "高", xmlb(ii).SelectNodes("位置情報").Item(0).SelectSingleNode("標高").InnerText + " m")
                End If

                If xmlb(ii).SelectNodes("位置情報/位置情報コメント").Count = 0 Then
                Else
                    form3.DataGridView2.Rows.Add("位", "置情報コメント", xmlb(ii).SelectNodes("位置情報").Item(0).SelectSingleNode("位置情報コメント").InnerText)
                End If

                form3.DataGridView2.Rows.Add("試", "験情報", "")
                ' The new 試験情報 header is taken to be the last row, so it gets the same SeaShell
                ' styling as the first header.
                Dim k As Integer = CInt(form3.DataGridView2.RowCount - 1)
                form3.DataGridView2.Rows(k).DefaultCellStyle.BackColor = Color.SeaShell
                form3.DataGridView2.Rows(k).DefaultCellStyle.SelectionBackColor = Color.SeaShell

                ' A "-" in cell 5 means the row has no test entry, so the section keeps only its
                ' header. Otherwise cell 5 is a zero-based index into the 各種試験情報 children of the
                ' chosen 試験情報.
                If CStr(dgv.Rows(e.RowIndex).Cells(5).Value) <> "-" Then
                    Dim iii As Integer = CInt(dgv.Rows(e.RowIndex).Cells(5).Value)

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("電子データシートファイル名").Count = 0 Then
                        form3.DataGridView2.Rows.Add("電", "子データシートファイル名", "-")
                    Else
                        form3.DataGridView2.Rows.Add("電", "子データシートファイル名", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("電子データシートファイル名").InnerText)
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("電子データシート作成ソフトウェア名").Count = 0 Then
                        form3.DataGridView2.Rows.Add("電", "子データシート作成ソフトウェア名", "-")
                    Else
                        form3.DataGridView2.Rows.Add("電", "子データシート作成ソフトウェア名", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("電子データシート作成ソフトウェア名").InnerText)
                    End If

                    ' Some fields show "-" when absent: the sheet file name, its software, the
                    ' test code, the start and end dates and the tester. The rest, including this
                    ' one, add no row when absent.
                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("データシート交換用データファイル名").Count = 0 Then
                    Else
                        form3.DataGridView2.Rows.Add("デ", "ータシート交換用データファイル名", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("データシート交換用データファイル名").InnerText)
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("データシート交換用データ作成ソフトウェア名").Count = 0 Then
                    Else
                        form3.DataGridView2.Rows.Add("デ", "ータシート交換用データ作成ソフトウェア名", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("データシート交換用データ作成ソフトウェア名").InnerText)
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("試験コード").Count = 0 Then
                        form3.DataGridView2.Rows.Add("試", "験コード", "-")
                    Else
                        form3.DataGridView2.Rows.Add("試", "験コード", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("試験コード").InnerText)
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("規格番号").Count = 0 Then
                    Else
                        form3.DataGridView2.Rows.Add("規", "格番号", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("規格番号").InnerText)
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("基準番号").Count = 0 Then
                    Else
                        form3.DataGridView2.Rows.Add("基", "準番号", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("基準番号").InnerText)
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("試料番号").Count = 0 Then
                    Else
                        form3.DataGridView2.Rows.Add("試", "料番号", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("試料番号").InnerText)
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("試料採取情報").Count = 0 Then
                    Else
                        ' The sample code "0" or "1" gains a label, and any other value is shown
                        ' unchanged.
                        If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("試料採取情報").InnerText = "0" Then
                            form3.DataGridView2.Rows.Add("試", "料採取情報", "0 ：乱れの少ない試料")
                        ElseIf xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("試料採取情報").InnerText = "1" Then
                            form3.DataGridView2.Rows.Add("試", "料採取情報", "1 ：乱した試料")
                        Else
                            form3.DataGridView2.Rows.Add("試", "料採取情報", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("試料採取情報").InnerText)
                        End If
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("試験上端深度").Count = 0 Then
                    Else
                        form3.DataGridView2.Rows.Add("試", "験上端深度", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("試験上端深度").InnerText + " m")
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("試験下端深度").Count = 0 Then
                    Else
                        form3.DataGridView2.Rows.Add("試", "験下端深度", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("試験下端深度").InnerText + " m")
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("試験開始年月日").Count = 0 Then
                        form3.DataGridView2.Rows.Add("試", "験開始年月日", "-")
                    Else
                        form3.DataGridView2.Rows.Add("試", "験開始年月日", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("試験開始年月日").InnerText)
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("試験終了年月日").Count = 0 Then
                        form3.DataGridView2.Rows.Add("試", "験終了年月日", "-")
                    Else
                        form3.DataGridView2.Rows.Add("試", "験終了年月日", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("試験終了年月日").InnerText)
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("試験者").Count = 0 Then
                        form3.DataGridView2.Rows.Add("試", "験者", "-")
                    Else
                        form3.DataGridView2.Rows.Add("試", "験者", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("試験者").InnerText)
                    End If

                    If xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectNodes("各種試験コメント").Count = 0 Then
                    Else
                        form3.DataGridView2.Rows.Add("各", "種試験コメント", xmlb(ii).SelectNodes("各種試験情報").Item(iii).SelectSingleNode("各種試験コメント").InnerText)
                    End If
                End If
            End If
            form3.Show()
        End If
        ' Every cell click, whatever the column, ends by moving focus to TableLayoutPanel10.
        TableLayoutPanel10.Select()
    End Sub
    Private Sub testh_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles testh.CellMouseClick
        ' safile is cleared on every mouse click, whatever the button, so a later save sees a path
        ' only from the latest right click on 試験名称.
        safile = ""
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.RowIndex >= 0 And dgv.Columns(e.ColumnIndex).Name = "試験名称" Then
                Dim tsubunn As String = CStr(dgv.Item(e.ColumnIndex - 2, e.RowIndex).Value)
                Dim tfilelocation As String = CStr(dgv.Item(e.ColumnIndex + 1, e.RowIndex).Value)
                Dim tbase As String
                If Dir(openfile) = "BORING.XML" Then
                    tbase = root & "\TEST"
                    safile = root & "\TEST\" & tsubunn & "\" & tfilelocation
                Else
                    tbase = root & "\BORING\TEST"
                    safile = root & "\BORING\TEST\" & tsubunn & "\" & tfilelocation
                End If
                ' A path that IsInsideFolder rejects is cleared. The menu still opens, and
                ' filesave_Click then reports that the file does not exist.
                If Not IsInsideFolder(tbase, safile) Then
                    safile = ""
                End If
                ContextMenuStrip1.Show(Control.MousePosition)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each bkubun handler runs on any change of Checked, including being cleared, and does not
    ''' test the new value. The panels left visible are those set by whichever handler ran last.
    ''' Here any exception raised while switching is discarded.
    ''' </summary>
    Private Sub bkubun1_CheckedChanged(sender As Object, e As EventArgs) Handles bkubun1.CheckedChanged
        Try
            corpic_pne.Visible = False
            othrs_p.Visible = False
            test_p.Visible = False
            core_l.Visible = False
            boring_p.Visible = True
            boring_p.Select()
        Catch ex As Exception
        Finally
        End Try
    End Sub

    Private Sub bkubun2_CheckedChanged(sender As Object, e As EventArgs) Handles bkubun2.CheckedChanged
        boring_p.Visible = False
        othrs_p.Visible = False
        test_p.Visible = False
        ' This is the only choice that shows two controls, core_l and corpic_pne, and it moves
        ' focus to corpic_p.
        core_l.Visible = True
        corpic_pne.Visible = True
        corpic_p.Select()
    End Sub

    Private Sub bkubun3_CheckedChanged(sender As Object, e As EventArgs) Handles bkubun3.CheckedChanged
        boring_p.Visible = False
        test_p.Visible = False
        core_l.Visible = False
        corpic_pne.Visible = False
        ' Unlike the other three choices, this one moves focus to no panel.
        othrs_p.Visible = True
    End Sub

    Private Sub bkubun4_CheckedChanged(sender As Object, e As EventArgs) Handles bkubun4.CheckedChanged
        boring_p.Visible = False
        core_l.Visible = False
        corpic_pne.Visible = False
        othrs_p.Visible = False
        test_p.Visible = True
        test_p.Select()
    End Sub


    ''' <summary>
    ''' Colours column 1 of the last row, that is the row at index RowCount - 1. The grid needs at
    ''' least one row; with none, the index is -1 and the lookup fails.
    ''' </summary>
    Sub orenge(detag As DataGridView)
        Dim i As Integer
        i = detag.RowCount
        detag.Item(1, i - 1).Style.BackColor = Color.Orange
        detag.Item(1, i - 1).Style.SelectionBackColor = Color.Orange
    End Sub

    ''' <summary>
    ''' Same last-row rule as orenge, applied to column 2.
    ''' </summary>
    Sub lightyellow(detag As DataGridView)
        Dim i As Integer
        i = detag.RowCount
        detag.Item(2, i - 1).Style.BackColor = Color.LightYellow
        detag.Item(2, i - 1).Style.SelectionBackColor = Color.LightYellow
    End Sub

    ''' <summary>
    ''' Styles the whole last row through its DefaultCellStyle and sets a fixed height of 25. Black
    ''' selection text keeps it readable when the row is selected.
    ''' </summary>
    Sub yellow(detag As DataGridView)
        Dim i As Integer
        i = detag.RowCount
        With detag
            .Rows(i - 1).DefaultCellStyle.BackColor = Color.Yellow
            .Rows(i - 1).DefaultCellStyle.SelectionBackColor = Color.Yellow
            .Rows(i - 1).DefaultCellStyle.SelectionForeColor = Color.Black
            .Rows(i - 1).Height = 25
        End With
    End Sub

    ''' <summary>
    ''' Same as yellow, with a SeaShell background. It is used for header-like rows.
    ''' </summary>
    Sub SeaShell(detag As DataGridView)
        Dim i As Integer
        i = detag.RowCount
        With detag
            .Rows(i - 1).DefaultCellStyle.BackColor = Color.SeaShell
            .Rows(i - 1).DefaultCellStyle.SelectionBackColor = Color.SeaShell
            .Rows(i - 1).DefaultCellStyle.SelectionForeColor = Color.Black
            .Rows(i - 1).Height = 25
        End With
    End Sub

    ''' <summary>
    ''' This reads codefile as Shift-JIS CSV and sets aftercode from column 2 of the first line
    ''' whose column 1, with quotes removed, equals beforcode. If no line matches or the file is
    ''' missing, aftercode is Nothing. Split is a plain comma split, so quoted fields
    ''' containing commas are cut apart.
    ''' </summary>
    Private Sub codechenge()
        Dim sr As StreamReader

        Dim line As String
        Dim ar() As String
        Dim bf, af As String
        aftercode = Nothing
        If File.Exists(codefile) Then
            sr = New StreamReader(codefile, Encoding.GetEncoding("Shift-JIS"))
            line = sr.ReadLine()
            While Not IsNothing(line)
                ar = line.Split(",")
                bf = ar(0)
                bf = bf.Replace("""", "")
                If bf = beforcode Then
                    af = ar(1)
                    af = af.Replace("""", "")
                    aftercode = af
                    sr.Close()
                    Exit Sub
                End If
                line = sr.ReadLine()
            End While
            sr.Close()
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Sets hensokuti from chesokuti: "00" and "01" gain datum labels, an empty code gives an empty
    ''' suffix, and any other value gives the unknown label.
    ''' </summary>
    Private Sub chsokuti()
        Select Case chesokuti
            Case "00"
                hensokuti = " ：日本測地系"
            Case "01"
                hensokuti = " ：世界測地系"
            Case "" 'null相当
                hensokuti = ""
            Case Else
                hensokuti = " ：不明"
        End Select
    End Sub

    Private Sub filesave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles filesave.Click
        Dim sourceDirectory As String
        Dim destinationDirectory As String
        ' safile comes only from a right click on 試験名称. When it is empty or cleared, File.Exists
        ' is False and only the message appears.
        If File.Exists(safile) = True Then
            Dim stFilename As String
            Dim stExtension As String
            stFilename = Path.GetFileName(safile)
            stExtension = Path.GetExtension(safile)
            Dim DL As New SaveFileDialog
            DL.FileName = stFilename
            ' The first filter is built from the source extension. For example, ".pdf" gives
            ' "(*.pdf)|*.pdf", followed by an all-files entry.
            DL.Filter = "(*" + stExtension + ")|*" + stExtension + "|すべてのファイル(*.*)|*.*"
            DL.FilterIndex = 1
            DL.Title = "保存先を選択してください"
            DL.RestoreDirectory = True
            DL.OverwritePrompt = True
            DL.CheckPathExists = True
            If DL.ShowDialog() = DialogResult.OK Then
                sourceDirectory = safile
                destinationDirectory = DL.FileName
                ' Overwrite is passed as True because OverwritePrompt has already asked the user
                ' about replacing an existing file.
                File.Copy(sourceDirectory, destinationDirectory, True)
            End If
        Else
            MsgBox("指定されたファイルが存在しません。", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "ファイルを保存")
        End If
        ' The path is cleared after every attempt, saved, cancelled or missing, so a repeated save
        ' needs a new right click.
        safile = ""
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Mono raises this event when the first page is added, before that page's panel exists.
        On Error Resume Next
        ' Both flags are set on every tab change, whichever tab becomes selected.
        cancelFlg_th = True
        cancelFlg_al = True
        ' actcon is set to the tlp control matching the new tab. TabPage7 and TabPage8 set actcon
        ' without moving focus, and an unknown tab name leaves actcon unchanged.
        Select Case TabControl1.SelectedTab.Name
            Case "TabPage1"
                Me.TableLayoutPanel2.Select()
                actcon = Me.tlp2
            Case "TabPage2"
                Me.TableLayoutPanel3.Select()
                actcon = Me.tlp3
            Case "TabPage3"
                Me.TableLayoutPanel4.Select()
                actcon = Me.tlp4
            Case "TabPage4"
                Me.TableLayoutPanel5.Select()
                actcon = Me.tlp5
            Case "TabPage5"
                Me.TableLayoutPanel6.Select()
                actcon = Me.tlp6
            Case "TabPage6"
                Me.TableLayoutPanel7.Select()
                actcon = Me.tlp7
            Case "TabPage7"
                actcon = Me.tlp8
            Case "TabPage8"
                actcon = Me.tlp9
            Case "TabPage9"
                Me.TableLayoutPanel10.Select()
                actcon = Me.tlp10
            Case "TabPage10"
                Me.TableLayoutPanel11.Select()
                actcon = Me.tlp11
            Case Else
        End Select
        ' A full collection is forced on each tab switch, and the handler waits until the
        ' finalizers queued by that collection have run.
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

End Class
