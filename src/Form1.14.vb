' Builds the 打合せ簿 list view from the XML file whose path is in meetfile. It loads the document and
' reads its DTD_version attribute to choose between two sets of category names. It then adds a
' title, radio-button panels showing a count per category, and a read-only grid with one row per
' 打合せ簿情報 element, all into TableLayoutPanel5. The counts come from XPath text matches across the
' whole document, while the rows come from each record's own child elements, copied into
' DataTable1 of a new DataSet1 that the grid is bound to. The fields h22, meet, sentakum, sentakus
' and the radio buttons are shared with the rest of the class.
Option Explicit On
Imports System.Xml


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects meetfile to hold a loadable XML path before the call. Control flow runs load,
    ''' version check, three filter panels, grid setup, row fill, then column binding. Only a failed
    ''' load leaves early. Every other failure of a single statement is skipped by the error
    ''' handler, so later steps see whatever the variables held before the failing statement.
    ''' </summary>
    Private Sub meetload()

        tabmeet()

        ' From here on, any statement that throws is skipped and the next one runs. A missing
        ' attribute does not stop the load, and later steps work with whatever the variables
        ' still hold. A file that can't be loaded is reported below. tabmeet() is called above
        ' this line, so errors raised inside it are not covered.
        On Error Resume Next

        ' The title label is added before the file is read. That is why the failed-load branch has
        ' to remove it again, leaving TableLayoutPanel5 without it.
        utiawase = New Label

        With utiawase
            .Size = New Size(480, 50)
            .Text = "工事打合せ簿"
            .Font = New Font(15, 15)
            .Dock = DockStyle.Fill
            .TextAlign = ContentAlignment.MiddleCenter
        End With

        TableLayoutPanel5.Controls.Add(utiawase)

        ' meet0 to meet10 are reused three times over: first for category counts shown in button
        ' text, then for the next panel's counts, and finally for one record's field values inside
        ' the row loop.
        Dim meet0 As String
        Dim meet1 As String
        Dim meet2 As String
        Dim meet3 As String
        Dim meet4 As String
        Dim meet5 As String
        Dim meet6 As String
        Dim meet7 As String
        Dim meet8 As String
        Dim meet9 As String
        Dim meet10 As String


        Dim setDs As DataSet1

        Dim doc As XmlDocument
        doc = New XmlDocument
        Dim nodes As XmlNodeList


        ' Layout stays suspended while the many controls are added, so they are laid out together.
        ' Both exits, the failed-load branch and the end of the method, call ResumeLayout to
        ' balance this call.
        Me.SuspendLayout()

        ' Clearing first makes Err.Number reflect only doc.Load. Otherwise an earlier skipped
        ' error, such as one from setting up the title label, would be taken as a failed load.
        Err.Clear()
        doc.Load(meetfile)
        If Err.Number <> 0 Then
            MessageBox.Show("ファイルを読み込めませんでした。" & vbCrLf & Err.Description)
            Err.Clear()
            TableLayoutPanel5.Controls.Remove(utiawase)
            Me.ResumeLayout(False)
            Exit Sub
        End If
        ' GetElementsByTagName finds 打合せ簿情報 elements at any depth, in document order. This one
        ' list supplies both the total count and the grid rows, so the two always agree.
        nodes = doc.GetElementsByTagName("打合せ簿情報")

        ' If the root has no DTD_version attribute, the .Value access throws and is skipped,
        ' leaving temp as Nothing. VB compares Nothing as an empty string, so the test below is
        ' False and h22 keeps its prior value.
        Dim temp As String = doc.DocumentElement.Attributes("DTD_version").Value
        ' Only "05" switches on the newer category lists. This method sets h22 to True but never
        ' to False, so any other version leaves h22 as it was before the call.
        If temp = "05" Then
            'DTDバージョン0.5
            h22 = True
        End If

        ' The record count is stored as text, for example 12 records gives "12". Every 全て表示 button
        ' shows this same value.
        meet0 = nodes.Count


        ' Each query counts elements anywhere in the document whose text is exactly the given
        ' word. An element with surrounding spaces or another wording is counted by no named
        ' button, so the named counts need not add up to meet0.
        If h22 = True Then
            '工事帳票種類
            meet1 = CStr(doc.SelectNodes("//工事帳票種類[text()='打合せ簿']").Count)
            meet2 = CStr(doc.SelectNodes("//工事帳票種類[text()='工事履行報告書']").Count)
            meet3 = CStr(doc.SelectNodes("//工事帳票種類[text()='材料確認願']").Count)
            meet4 = CStr(doc.SelectNodes("//工事帳票種類[text()='段階確認書']").Count)
            meet5 = CStr(doc.SelectNodes("//工事帳票種類[text()='確認・立会願']").Count)
            meet8 = CStr(CDbl(meet0) - CDbl(meet1) - CDbl(meet2) - CDbl(meet3) - CDbl(meet4) - CDbl(meet5))

            ' A new panel is created on every call and added to TableLayoutPanel5. Docked to fill
            ' its cell, it auto-sizes so that all six buttons and the label can wrap inside it.
            sentakuc = New FlowLayoutPanel

            With sentakuc
                .Dock = DockStyle.Fill
                .BackColor = Color.LightYellow
                .BorderStyle = BorderStyle.FixedSingle
                .Margin = New Padding(5, 5, 5, 5)
                .Padding = New Padding(2, 3, 2, 3)
                .AutoSize = True
            End With

            TableLayoutPanel5.Controls.Add(sentakuc)


            chohyo = New Label

            With chohyo
                .Text = "工事帳票："
                .Size = New Size(65, 20)
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakuc.Controls.Add(chohyo)

            'ラジオボタン
            choh1 = New RadioButton

            ' Radio buttons that share sentakuc as parent form one exclusive group. choh1 starts
            ' checked, so the panel opens with all records selected. Its text with 12 records
            ' reads "全て表示 (12)".
            With choh1
                .Text = "全て表示 (" & meet0 & ")"
                .Checked = True
                .Size = New Size(100, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakuc.Controls.Add(choh1)

            choh2 = New RadioButton

            With choh2
                ' Each button shows its category name with the count worked out above. The widths
                ' differ only to fit the longer names.
                .Text = "打合せ簿 (" & meet1 & ")"
                .Size = New Size(100, 16)
                .Height = 16

                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakuc.Controls.Add(choh2)

            choh3 = New RadioButton

            With choh3
                .Text = "工事履行報告書 (" & meet2 & ")"
                .Size = New Size(130, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakuc.Controls.Add(choh3)

            choh4 = New RadioButton

            With choh4
                .Text = "材料確認願 (" & meet3 & ")"
                .Size = New Size(110, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakuc.Controls.Add(choh4)

            choh5 = New RadioButton

            With choh5
                .Text = "段階確認書 (" & meet4 & ")"
                .Size = New Size(110, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakuc.Controls.Add(choh5)

            choh6 = New RadioButton

            With choh6
                .Text = "確認・立会願 (" & meet5 & ")"
                .Size = New Size(110, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakuc.Controls.Add(choh6)

        Else
        End If

        ' The newer 管理区分 list has nine named categories, including その他. Every count here, その他
        ' included, comes from its own exact-text query.
        If h22 = True Then
            meet1 = CStr(doc.SelectNodes("//管理区分[text()='施工計画']").Count)
            meet2 = CStr(doc.SelectNodes("//管理区分[text()='施工体制']").Count)
            meet3 = CStr(doc.SelectNodes("//管理区分[text()='施工管理']").Count)
            meet4 = CStr(doc.SelectNodes("//管理区分[text()='安全管理']").Count)
            meet5 = CStr(doc.SelectNodes("//管理区分[text()='工程管理']").Count)
            meet6 = CStr(doc.SelectNodes("//管理区分[text()='出来形管理']").Count)
            meet7 = CStr(doc.SelectNodes("//管理区分[text()='品質管理']").Count)
            meet8 = CStr(doc.SelectNodes("//管理区分[text()='契約変更']").Count)
            meet9 = CStr(doc.SelectNodes("//管理区分[text()='その他']").Count)

            meet10 = CStr(CDbl(meet0) - CDbl(meet1) - CDbl(meet2) - CDbl(meet3) - CDbl(meet4) - CDbl(meet5) - CDbl(meet6) - CDbl(meet7) - CDbl(meet8) - CDbl(meet9))

            ' Because this panel is added after the optional 工事帳票種類 panel, it takes the next free
            ' cell. In older files it therefore sits one cell earlier than in newer ones.
            sentakum = New FlowLayoutPanel

            With sentakum
                .Dock = DockStyle.Fill
                .BackColor = Color.LightYellow
                .BorderStyle = BorderStyle.FixedSingle
                .Margin = New Padding(5, 5, 5, 5)
                .Padding = New Padding(2, 3, 2, 3)
                .AutoSize = True
            End With

            TableLayoutPanel5.Controls.Add(sentakum)

            kubun = New Label

            With kubun
                .Text = "管理区分："
                .Size = New Size(65, 20)
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun)

            ' kubun1 is checked from the start, so this group also opens on all records. Its count
            ' is the same meet0 total.
            kubun1 = New RadioButton

            With kubun1
                .Text = "全て表示 (" & meet0 & ")"
                .Checked = True
                .Size = New Size(100, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun1)

            kubun2 = New RadioButton

            With kubun2
                .Text = "施工計画 (" & meet1 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun2)

            kubun3 = New RadioButton

            With kubun3
                .Text = "施工体制 (" & meet2 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun3)

            kubun4 = New RadioButton

            With kubun4
                .Text = "施工管理 (" & meet3 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun4)

            kubun5 = New RadioButton

            With kubun5
                .Text = "安全管理 (" & meet4 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun5)

            kubun6 = New RadioButton

            With kubun6
                .Text = "工程管理 (" & meet5 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun6)

            kubun7 = New RadioButton

            With kubun7
                .Text = "出来形管理 (" & meet6 & ")"
                .Size = New Size(115, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun7)

            kubun8 = New RadioButton

            With kubun8
                .Text = "品質管理 (" & meet7 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun8)

            kubun9 = New RadioButton

            With kubun9
                .Text = "契約変更 (" & meet8 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun9)

            kubun10 = New RadioButton

            With kubun10
                ' その他 here shows the directly counted meet9, not a remainder.
                .Text = "その他 (" & meet9 & ")"
                .Size = New Size(90, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun10)

        Else
            'h21の新様式の場合
            '管理区分
            meet1 = CStr(doc.SelectNodes("//管理区分[text()='施工管理']").Count)
            ' The older list drops 施工計画, 施工体制 and 契約変更 and adds 出来高管理, 原価管理 and 写真管理. It has no
            ' query for その他.
            meet2 = CStr(doc.SelectNodes("//管理区分[text()='安全管理']").Count)
            meet3 = CStr(doc.SelectNodes("//管理区分[text()='出来形管理']").Count)
            meet4 = CStr(doc.SelectNodes("//管理区分[text()='品質管理']").Count)
            meet5 = CStr(doc.SelectNodes("//管理区分[text()='出来高管理']").Count)
            meet6 = CStr(doc.SelectNodes("//管理区分[text()='原価管理']").Count)
            meet7 = CStr(doc.SelectNodes("//管理区分[text()='工程管理']").Count)
            meet8 = CStr(doc.SelectNodes("//管理区分[text()='写真管理']").Count)
            ' The older その他 count is the total minus the eight named counts. It therefore also
            ' covers records whose 管理区分 is missing or holds any other word. Example: 20 records
            ' with named counts 5, 3, 2, 4, 0, 0, 1 and 2 (sum 17) give その他 3.
            meet9 = CStr(CDbl(meet0) - CDbl(meet1) - CDbl(meet2) - CDbl(meet3) - CDbl(meet4) - CDbl(meet5) - CDbl(meet6) - CDbl(meet7) - CDbl(meet8))

            sentakum = New FlowLayoutPanel

            With sentakum
                .Dock = DockStyle.Fill
                .BackColor = Color.LightYellow
                .BorderStyle = BorderStyle.FixedSingle
                .Margin = New Padding(5, 5, 5, 5)
                .Padding = New Padding(2, 3, 2, 3)
                .AutoSize = True
            End With

            TableLayoutPanel5.Controls.Add(sentakum)

            kubun = New Label

            With kubun
                .Text = "管理区分："
                .Size = New Size(65, 20)
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun)

            ' kubun1 to kubun10 are the same fields as in the newer branch, but from kubun2 onward
            ' they carry different category names and counts.
            kubun1 = New RadioButton

            With kubun1
                .Text = "全て表示 (" & meet0 & ")"
                .Checked = True
                .Size = New Size(100, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun1)

            kubun2 = New RadioButton

            With kubun2
                .Text = "施工管理 (" & meet1 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun2)

            kubun3 = New RadioButton

            With kubun3
                .Text = "安全管理 (" & meet2 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun3)

            kubun4 = New RadioButton

            With kubun4
                .Text = "出来形管理 (" & meet3 & ")"
                .Size = New Size(115, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun4)

            kubun5 = New RadioButton

            With kubun5
                .Text = "品質管理 (" & meet4 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun5)

            kubun6 = New RadioButton

            With kubun6
                .Text = "出来高管理 (" & meet5 & ")"
                .Size = New Size(115, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun6)

            kubun7 = New RadioButton

            With kubun7
                .Text = "原価管理 (" & meet6 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun7)

            kubun8 = New RadioButton

            With kubun8
                .Text = "工程管理 (" & meet7 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun8)

            kubun9 = New RadioButton

            With kubun9
                .Text = "写真管理 (" & meet8 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun9)

            kubun10 = New RadioButton

            With kubun10
                ' Unlike the newer branch, this その他 count is the remainder from meet9, so these
                ' nine buttons do add up to the 全て表示 total.
                .Text = "その他 (" & meet9 & ")"
                .Size = New Size(90, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakum.Controls.Add(kubun10)
        End If


        ' The newer 打合せ簿種類 list has nine types, including 確認 and 立会. Each type, その他 included, is
        ' counted by its own query, so the counts need not add up to meet0.
        If h22 = True Then
            '打合せ簿種類
            meet1 = CStr(doc.SelectNodes("//打合せ簿種類[text()='指示']").Count)
            meet2 = CStr(doc.SelectNodes("//打合せ簿種類[text()='承諾']").Count)
            meet3 = CStr(doc.SelectNodes("//打合せ簿種類[text()='協議']").Count)
            meet4 = CStr(doc.SelectNodes("//打合せ簿種類[text()='提出']").Count)
            meet5 = CStr(doc.SelectNodes("//打合せ簿種類[text()='報告']").Count)
            meet6 = CStr(doc.SelectNodes("//打合せ簿種類[text()='通知']").Count)
            meet7 = CStr(doc.SelectNodes("//打合せ簿種類[text()='確認']").Count)
            meet8 = CStr(doc.SelectNodes("//打合せ簿種類[text()='立会']").Count)
            meet9 = CStr(doc.SelectNodes("//打合せ簿種類[text()='その他']").Count)

            ' Added after sentakum, this type panel takes the next free cell in TableLayoutPanel5.
            sentakus = New FlowLayoutPanel

            With sentakus
                .Dock = DockStyle.Fill
                .BackColor = Color.LightYellow
                .BorderStyle = BorderStyle.FixedSingle
                .Margin = New Padding(5, 5, 5, 5)
                .Padding = New Padding(2, 3, 2, 3)
                .AutoSize = True
            End With

            TableLayoutPanel5.Controls.Add(sentakus)

            syurui = New Label

            With syurui
                .Text = "種類："
                .Size = New Size(40, 20)
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui)

            ' syurui1 starts checked, so the type filter also opens on all records.
            syurui1 = New RadioButton

            With syurui1
                .Text = "全て表示 (" & meet0 & ")"
                .Checked = True
                .Size = New Size(100, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui1)

            syurui2 = New RadioButton

            With syurui2
                .Text = "指示 (" & meet1 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui2)

            syurui3 = New RadioButton

            With syurui3
                .Text = "承諾 (" & meet2 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui3)

            syurui4 = New RadioButton

            With syurui4
                .Text = "協議 (" & meet3 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui4)

            syurui5 = New RadioButton

            With syurui5
                .Text = "提出 (" & meet4 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui5)

            syurui6 = New RadioButton

            With syurui6
                .Text = "報告 (" & meet5 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui6)

            syurui7 = New RadioButton

            With syurui7
                .Text = "通知 (" & meet6 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui7)

            syurui8 = New RadioButton

            With syurui8
                .Text = "確認 (" & meet7 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui8)

            syurui9 = New RadioButton

            With syurui9
                .Text = "立会 (" & meet8 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui9)

            syurui10 = New RadioButton

            With syurui10
                .Text = "その他 (" & meet9 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui10)

        Else
            ' The older type list has 提示 and lacks 確認 and 立会, giving eight types counted directly.
            ' In that case syurui10 is not assigned here.
            meet1 = CStr(doc.SelectNodes("//打合せ簿種類[text()='指示']").Count)
            meet2 = CStr(doc.SelectNodes("//打合せ簿種類[text()='承諾']").Count)
            meet3 = CStr(doc.SelectNodes("//打合せ簿種類[text()='協議']").Count)
            meet4 = CStr(doc.SelectNodes("//打合せ簿種類[text()='提出']").Count)
            meet5 = CStr(doc.SelectNodes("//打合せ簿種類[text()='提示']").Count)
            meet6 = CStr(doc.SelectNodes("//打合せ簿種類[text()='報告']").Count)
            meet7 = CStr(doc.SelectNodes("//打合せ簿種類[text()='通知']").Count)
            meet8 = CStr(doc.SelectNodes("//打合せ簿種類[text()='その他']").Count)

            sentakus = New FlowLayoutPanel

            With sentakus
                .Dock = DockStyle.Fill
                .BackColor = Color.LightYellow
                .BorderStyle = BorderStyle.FixedSingle
                .Margin = New Padding(5, 5, 5, 5)
                .Padding = New Padding(2, 3, 2, 3)
                .AutoSize = True
            End With

            TableLayoutPanel5.Controls.Add(sentakus)

            syurui = New Label

            With syurui
                .Text = "種類："
                .Size = New Size(40, 20)
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui)

            ' In the older branch the group ends at syurui9, which carries その他.
            syurui1 = New RadioButton

            With syurui1
                .Text = "全て表示 (" & meet0 & ")"
                .Checked = True
                .Size = New Size(100, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui1)

            syurui2 = New RadioButton

            With syurui2
                .Text = "指示 (" & meet1 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui2)

            syurui3 = New RadioButton

            With syurui3
                .Text = "承諾 (" & meet2 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui3)

            syurui4 = New RadioButton

            With syurui4
                .Text = "協議 (" & meet3 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui4)

            syurui5 = New RadioButton

            With syurui5
                .Text = "提出 (" & meet4 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui5)

            syurui6 = New RadioButton

            With syurui6
                .Text = "提示 (" & meet5 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui6)

            syurui7 = New RadioButton

            With syurui7
                .Text = "報告 (" & meet6 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui7)

            syurui8 = New RadioButton

            With syurui8
                .Text = "通知 (" & meet7 & ")"
                .Size = New Size(75, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui8)

            syurui9 = New RadioButton

            With syurui9
                .Text = "その他 (" & meet8 & ")"
                .Size = New Size(95, 16)
                .Height = 16
                .TextAlign = ContentAlignment.MiddleLeft
            End With

            sentakus.Controls.Add(syurui9)
        End If


        'ワークシートインタフェースはh21では削除されてるみたいです。
        If h22 = True Then

        Else

        End If

        ' A new grid is created on each call. Its settings make it display-only, and the rows are
        ' filled further down.
        meet = New DataGridView

        With meet
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersDefaultCellStyle.BackColor = Color.LightCyan
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .RowTemplate.Height = 30
            .RowHeadersVisible = False
            .ColumnHeadersHeight = 25
            .BackgroundColor = Color.LightYellow
            .AlternatingRowsDefaultCellStyle.BackColor = Color.AliceBlue
            ' Selected alternating rows keep the AliceBlue background. Together with the white
            ' selection colors set on each column, this means a selected row looks the same as an
            ' unselected one.
            .AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.AliceBlue
            .AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black
            .BorderStyle = BorderStyle.None
            .GridColor = Color.Black
            ' With adding, deleting and resizing turned off and ReadOnly set, the bound table
            ' changes only through code.
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ReadOnly = True
            .Dock = DockStyle.Fill
            ' Clearing the current cell here means no cell starts out marked as current.
            .CurrentCell = Nothing
            .Margin = New Padding(10, 10, 10, 10)
            .RowsDefaultCellStyle.Padding = New Padding(8, 3, 8, 3)
            .ScrollBars = ScrollBars.Both
            ' Copying cells to the clipboard gives the values only, without column header text.
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' With automatic columns off, only the columns added explicitly below are shown. Each
            ' one takes its value from the DataTable1 column named in its DataPropertyName.
            .AutoGenerateColumns = False

        End With

        ' A new DataSet1 is made per load, so the grid never shows rows left over from an earlier
        ' file.
        setDs = New DataSet1

        For I = 0 To nodes.Count - 1

            'はじめにＩＤ用番号を振る
            If nodes(I).SelectNodes("シリアル番号").Count = 0 Then
                ' meet0 now becomes this record's serial number. The totals were already copied
                ' into the button text, so overwriting meet0 does not change the buttons.
                meet0 = "-"
            Else
                Dim serial As String = nodes(I)("シリアル番号").InnerText
                ' Parsing drops leading zeros, so a serial of "0007" shows as 7. Text that
                ' is not a whole number shows as "-".
                Dim serial_num As Integer
                If Integer.TryParse(serial, serial_num) Then
                    meet0 = serial_num
                Else
                    meet0 = "-"
                End If
            End If

            ' The same presence check is repeated for each field below. Each meetN holds one value
            ' of the current record until AddDataTable1Row copies it.
            If nodes(I).SelectNodes("打合せ簿名称").Count = 0 Then
                meet2 = "-"
            Else
                meet2 = nodes(I)("打合せ簿名称").InnerText
            End If

            If nodes(I).SelectNodes("打合せ簿種類").Count = 0 Then
                meet3 = "-"
            Else
                meet3 = nodes(I)("打合せ簿種類").InnerText
            End If

            If nodes(I).SelectNodes("管理区分").Count = 0 Then
                meet4 = "-"
            Else
                meet4 = nodes(I)("管理区分").InnerText
            End If

            If nodes(I).SelectNodes("作成者").Count = 0 Then
                meet5 = "-"
            Else
                meet5 = nodes(I)("作成者").InnerText
            End If

            If nodes(I).SelectNodes("提出先").Count = 0 Then
                meet6 = "-"
            Else
                meet6 = nodes(I)("提出先").InnerText
            End If

            If nodes(I).SelectNodes("発行日付").Count = 0 Then
                meet7 = "-"
            Else
                meet7 = nodes(I)("発行日付").InnerText
            End If

            If nodes(I).SelectNodes("受理日付").Count = 0 Then
                meet8 = "-"
            Else
                meet8 = nodes(I)("受理日付").InnerText
            End If

            ' Ino is the record's zero-based position in nodes, for example "2" for the third
            ' record. Unlike the serial in meet0, it never becomes "-" and never repeats.
            Dim Ino As String = CStr(I)

            ' 工事帳票種類 is read even for older files. In those files it usually ends up "-", because
            ' the matching grid column is added only when h22 is True.
            If nodes(I).SelectNodes("工事帳票種類").Count = 0 Then
                meet1 = "-"
            Else
                meet1 = nodes(I)("工事帳票種類").InnerText
            End If

            ' The arguments are positional. Their order must follow the parameter order of
            ' AddDataTable1Row, with the serial first, Ino ninth and the 工事帳票種類 value last.
            setDs.DataTable1.AddDataTable1Row(meet0, meet2, meet3, meet4, meet5, meet6, meet7, meet8, Ino, meet1)
        Next

        With meet
            ' The data source is bound before the columns are added. The columns pick up their
            ' data through DataPropertyName once they join the grid.
            .DataSource = setDs.DataTable1

            '隠し項目
            Dim t0 As New DataGridViewTextBoxColumn

            With t0
                ' This hidden column and the visible one below both use the Name 番号. They differ
                ' only in their data source, ID versus 番号.
                .Name = "番号"
                .Visible = False
                .DataPropertyName = "ID"
            End With

            meet.Columns.Add(t0)

            Dim T7 As New DataGridViewTextBoxColumn

            With T7
                .Name = "番号"
                .Width = 45
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' Every column sets white and black as its selection colors, so selecting a cell
                ' does not change its appearance.
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DataPropertyName = "番号"
            End With

            meet.Columns.Add(T7)

            Dim T0_m As New DataGridViewLinkColumn

            With T0_m
                .Name = "打合せ簿名称"

                .SortMode = DataGridViewColumnSortMode.NotSortable
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                ' With this set to False, each link shows its row's own 打合せ簿名称 value rather than
                ' one shared text. Sorting is off for this column.
                .UseColumnTextForLinkValue = False
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DataPropertyName = "打合せ簿名称"
            End With

            meet.Columns.Add(T0_m)

            ' The grid has 11 columns for version "05" files, including the hidden one and the
            ' button. Older files get 10. Every column after the name column therefore sits one
            ' index further along in newer files.
            If h22 = True Then
                Dim T0_t0 As New DataGridViewTextBoxColumn

                With T0_t0
                    .Name = "工事帳票種類"
                    .Width = 110
                    .DefaultCellStyle.SelectionBackColor = Color.White
                    .DefaultCellStyle.SelectionForeColor = Color.Black
                    .DataPropertyName = "工事帳票種類"
                End With

                meet.Columns.Add(T0_t0)
            End If


            ' The remaining columns appear in a fixed order: 種類, 管理区分, 作成者, 提出先, then the two date
            ' columns.
            Dim T2 As New DataGridViewTextBoxColumn

            With T2
                .Name = "種類"
                .Width = 50
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DataPropertyName = "種類"
            End With

            meet.Columns.Add(T2)

            Dim T1 As New DataGridViewTextBoxColumn

            With T1
                .Name = "管理区分"
                .Width = 90
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DataPropertyName = "管理区分"
            End With

            meet.Columns.Add(T1)

            Dim t3 As New DataGridViewTextBoxColumn

            With t3
                .Name = "作成者"
                ' Only the name column and this one size to their content. The others have fixed
                ' widths that users cannot resize.
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DataPropertyName = "作成者"
            End With

            meet.Columns.Add(t3)

            Dim t4 As New DataGridViewTextBoxColumn

            With t4
                .Name = "提出先"
                .Width = 65
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DataPropertyName = "提出先"
            End With

            meet.Columns.Add(t4)

            Dim t5 As New DataGridViewTextBoxColumn

            With t5
                ' Dates are shown as the raw text of the element, or "-" when it is missing. They
                ' are not parsed or reformatted.
                .Name = "発行日付"
                .Width = 85
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DataPropertyName = "発行日付"
            End With

            meet.Columns.Add(t5)

            Dim t6 As New DataGridViewTextBoxColumn

            With t6
                .Name = "受理日付"
                .Width = 85
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .DataPropertyName = "受理日付"
            End With

            meet.Columns.Add(t6)

            ' The button column is not bound to any data field.
            Dim T8 As New DataGridViewButtonColumn

            With T8
                .Name = "詳細情報表示"
                ' With this set to True, every row's button shows the same 詳細情報 text.
                .UseColumnTextForButtonValue = True
                .Text = "詳細情報"
                .Width = 85
                .DefaultCellStyle.SelectionBackColor = Color.White
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With

            meet.Columns.Add(T8)
        End With


        ' The grid is added last, so it follows the filter panels in TableLayoutPanel5.
        TableLayoutPanel5.Controls.Add(meet)

        ' Button2 becomes visible only on this successful path. The failed-load branch leaves it
        ' as it was.
        Button2.Visible = True

        ' After a successful load, both tlp5 and actcon hold the path of the file that was just
        ' read.
        tlp5 = meetfile

        actcon = tlp5

        ' Passing False resumes layout without forcing an immediate layout pass. The added
        ' controls are arranged at the next layout.
        Me.ResumeLayout(False)
    End Sub
End Class
