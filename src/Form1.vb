' Defines the main window: a menu bar, a top strip holding two read-only text boxes and three
' buttons, and a fill panel (Panel2) where the content of an opened XML file is shown. "成果品を開く" in
' the menu and Button1 share one handler. That handler asks for an XML file, stores its path in
' openfile, and removes the previous TabControl1 from Panel2. It then resets the per-file flags
' and fields and finally calls xmlload. The many fields below are form-level state shared between
' that handler and the loading code, so each open must clear whatever should not carry over from
' the last file.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False, as on a finalizer pass, managed components are not touched.
        ' ContextMenuStrip1 is the only item created with this container, so this is where it gets
        ' released.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs whether or not disposing is True, so the base Form still releases its own resources
        ' and child controls.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ファイルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.成果品を開くToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.印刷ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.印刷プレビューToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.終了ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ヘルプToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.バージョン情報ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.bgWorker = New System.ComponentModel.BackgroundWorker()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.filesave = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルToolStripMenuItem, Me.ヘルプToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1000, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'ファイルToolStripMenuItem
        '
        Me.ファイルToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.成果品を開くToolStripMenuItem, Me.印刷ToolStripMenuItem, Me.印刷プレビューToolStripMenuItem, Me.終了ToolStripMenuItem})
        Me.ファイルToolStripMenuItem.Name = "ファイルToolStripMenuItem"
        Me.ファイルToolStripMenuItem.Text = "ファイル"
        '
        '成果品を開くToolStripMenuItem
        '
        Me.成果品を開くToolStripMenuItem.Name = "成果品を開くToolStripMenuItem"
        Me.成果品を開くToolStripMenuItem.Text = "成果品を開く"
        '
        '印刷ToolStripMenuItem
        '
        Me.印刷ToolStripMenuItem.Enabled = False
        Me.印刷ToolStripMenuItem.Name = "印刷ToolStripMenuItem"
        Me.印刷ToolStripMenuItem.Text = "印刷"
        '
        '印刷プレビューToolStripMenuItem
        '
        Me.印刷プレビューToolStripMenuItem.Enabled = False
        Me.印刷プレビューToolStripMenuItem.Name = "印刷プレビューToolStripMenuItem"
        Me.印刷プレビューToolStripMenuItem.Text = "印刷プレビュー"
        '
        '終了ToolStripMenuItem
        '
        Me.終了ToolStripMenuItem.Name = "終了ToolStripMenuItem"
        Me.終了ToolStripMenuItem.Text = "終了"
        '
        'ヘルプToolStripMenuItem
        '
        Me.ヘルプToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.バージョン情報ToolStripMenuItem})
        Me.ヘルプToolStripMenuItem.Name = "ヘルプToolStripMenuItem"
        Me.ヘルプToolStripMenuItem.Text = "ヘルプ"
        '
        'バージョン情報ToolStripMenuItem
        '
        Me.バージョン情報ToolStripMenuItem.Name = "バージョン情報ToolStripMenuItem"
        Me.バージョン情報ToolStripMenuItem.Text = "バージョン情報"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1000, 36)
        Me.Panel1.TabIndex = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBox1, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBox2, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button2, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Button3, 6, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1000, 36)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "件名"
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "媒体番号"
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.AutoSize = True
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "成果品を開く"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.AutoSize = True
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "フォルダを開く"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button3
        '
        Me.Button3.AutoSize = True
        Me.Button3.Name = "Button3"
        Me.Button3.TabIndex = 5
        Me.Button3.Text = "地図"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 60)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1000, 640)
        Me.Panel2.TabIndex = 2
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.filesave})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        '
        'filesave
        '
        Me.filesave.Name = "filesave"
        Me.filesave.Text = "保存"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "電子納品閲覧ツール"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ファイルToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Button1.Click is also wired to this item's handler, so the menu entry and the button open a
    ''' file the same way.
    ''' </summary>
    Friend WithEvents 成果品を開くToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Print and print preview start with Enabled = False in InitializeComponent.
    ''' </summary>
    Friend WithEvents 印刷ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 印刷プレビューToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 終了ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Button1 As System.Windows.Forms.Button
    ''' <summary>
    ''' Button2 and Button3 start hidden, and the open handler hides them again for each new file.
    ''' </summary>
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents bgWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ヘルプToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents バージョン情報ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Created with Me.components, which ties its lifetime to the Dispose override above.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents filesave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Docked Fill below Panel1. TabControl1 is placed here and is removed again before the next
    ''' file is loaded.
    ''' </summary>
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Assigned only after the dialog returns OK, and before xmlload is called.
    ''' </summary>
    Dim openfile As String '開いたxmlファイル
    Dim drafile As String '開いた図面ファイル
    Dim draffile As String 'index.xml内の図面ファイルパス
    Dim meetfile As String '開いた打ち合わせxmlファイル内の時に必要なファイルを代入する変数
    Dim planfile As String '開いた工事計画書類xmlファイル内の時に必要なファイルを代入する変数
    Dim othfile As String '開いた一般資料xmlファイル内の時に必要なファイルを代入する変数
    Dim photfile As String '開いた工事写真xmlファイル内の時に必要なファイルを代入する変数
    Dim facifile As String '開いた施設管理台帳データのxmlファイル内の時に必要なファイルを代入する変数
    Dim ragifile As String '開いた登録台帳データのxmlファイル内の時に必要なファイルを代入する変数
    Dim repofile As String '開いた完成図書のxmlファイル内の時に必要なファイルを代入する変数
    Dim survfile As String '開いた測量成果、地質・土質成果のxmlファイル内の時に必要なファイルを代入する変数
    Dim borfile As String '開いた地質・土質調査柱状図データのxmlファイル内の時に必要なファイルを代入する変数

    ''' <summary>
    ''' Both flags are forced back to False on every open, so a spec version detected for one file
    ''' is not carried into the next.
    ''' </summary>
    Dim h20 As Boolean = False '開いたファイルがh20仕様かどうか
    Dim h22 As Boolean = False '開いたファイルがh22仕様かどうか

    ''' <summary>
    ''' Set on Load to the folder of the executable, not to a folder chosen by the user.
    ''' </summary>
    Dim FolderName As String '電子納品フォルダが存在するフォルダパス
    Dim root As String '電子納品フォルダのルートパス
    ''' <summary>
    ''' Not created by InitializeComponent, so it stays Nothing until something assigns it. The open
    ''' handler checks for Nothing before removing it.
    ''' </summary>
    Private WithEvents TabControl1 As System.Windows.Forms.TabControl
    Private WithEvents TabPage1 As System.Windows.Forms.TabPage
    Private WithEvents TabPage2 As System.Windows.Forms.TabPage
    Private WithEvents TabPage3 As System.Windows.Forms.TabPage
    Private WithEvents TabPage4 As System.Windows.Forms.TabPage
    Private WithEvents TabPage5 As System.Windows.Forms.TabPage
    Private WithEvents TabPage6 As System.Windows.Forms.TabPage
    Private WithEvents TabPage7 As System.Windows.Forms.TabPage
    Private WithEvents TabPage8 As System.Windows.Forms.TabPage
    Private WithEvents TabPage9 As System.Windows.Forms.TabPage
    Private WithEvents TabPage10 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' tlp2 to tlp11 start as Nothing; they have no link to TableLayoutPanel2 to TableLayoutPanel11
    ''' beyond the names.
    ''' </summary>
    Dim tlp2 As String
    Dim tlp3 As String
    Dim tlp4 As String
    Dim tlp5 As String
    Dim tlp6 As String
    Dim tlp7 As String
    Dim tlp8 As String
    Dim tlp9 As String
    Dim tlp10 As String
    Dim tlp11 As String
    Dim row_c As Integer '契約情報の空白行確認用変数
    'コード表のパス
    Dim codefile As String
    Dim beforcode As String
    Dim aftercode As String
    Dim chesokuti As String
    Dim safile As String

    '契約書の変数設定
    Dim conname As Label

    Dim title As Label
    '標準各変数設定
    Dim tyu1 As Label
    '標準特記仕様書
    Dim tokki As Label

    ''' <summary>
    ''' These subfolder and category flags, and the set declared at 315, are all reset to False by
    ''' the open handler.
    ''' </summary>
    Dim subfol_flag As Boolean = False
    Dim row_k As Integer '契約情報の空白行確認用変数

    Dim denki_flag As Boolean = False
    Dim kikai_flag As Boolean = False
    Dim kansei As Label

    Dim subfol_flag2 As Boolean = False
    Dim row_k2 As Integer '契約情報の空白行確認用変数

    Dim denki_flag2 As Boolean = False
    Dim kikai_flag2 As Boolean = False

    '打ち合わせのラジオボタン設定
    Dim utiawase As Label
    Private sentakum As System.Windows.Forms.FlowLayoutPanel
    Dim kubun As Label
    Private sentakus As System.Windows.Forms.FlowLayoutPanel
    Dim syurui As Label

    Private sentakuc As System.Windows.Forms.FlowLayoutPanel
    Dim chohyo As Label
    Private sentakuc2 As System.Windows.Forms.FlowLayoutPanel
    Dim chohyo2 As Label
    Dim sekou As Label
    Dim sonota As Label
    Dim row_d As Integer '契約情報の空白行確認用変数
    Dim daicho As Label
    Dim row_r As Integer '契約情報の空白行確認用変数
    Dim syasin As Label
    Dim syaspl As SplitContainer
    Public photo As DataGridView
    '工事写真の区分用変数
    Dim sentakup As FlowLayoutPanel
    Dim pkubun As Label
    Dim thumpne() As Panel
    Dim pic() As PictureBox
    Dim picname() As Label
    Dim picbasyo() As Label
    Dim albpne() As Panel
    Dim alb() As PictureBox
    Dim albdita() As DataGridView
    ''' <summary>
    ''' Filled with eight fixed photo-category names when the form is constructed. Ar2 to Ar4 and
    ''' Ar5 to Ar9 start empty.
    ''' </summary>
    Dim Ar1 As New ArrayList(New String() {"着手前及び完成写真", "施工状況写真", "安全管理写真", "使用材料写真", "品質管理写真", "出来形管理写真", "災害写真", "その他"})
    Dim Ar2 As New ArrayList
    Dim Ar3 As New ArrayList
    Dim Ar4 As New ArrayList

    'サムネイルの情報が入った配列
    Dim Ar5 As New ArrayList
    Dim Ar6 As New ArrayList
    Dim Ar7 As New ArrayList
    Dim Ar8 As New ArrayList
    Dim Ar9 As New ArrayList
    Dim hantei As Boolean = True

    Private WithEvents TabControl2 As System.Windows.Forms.TabControl
    Private WithEvents TabPageall As System.Windows.Forms.TabPage
    Private WithEvents TabPages As System.Windows.Forms.TabPage

    Dim cancelFlg_al As Boolean
    Dim cancelFlg_th As Boolean
    Dim thumbnail() As String
    Dim thumbok() As Boolean
    Dim now_cou As Integer
    Dim last_cou As Integer
    Dim now_i As Integer
    Dim finish As Boolean = True
    Dim pic_num As Integer
    Dim pi_name As String
    Dim pi_file As String

    Dim disc As String = ""
    Dim dra_name As String
    Dim dra_file As String

    ''' <summary>
    ''' Reset to an empty string on each open, so after the first open they are empty rather than
    ''' Nothing.
    ''' </summary>
    Dim ido As String
    Dim keido As String
    Dim sokuryo As Label
    Dim row_c1 As Integer '契約情報の空白行確認用変数

    '測量変数
    Dim sentak_s As FlowLayoutPanel
    Dim kihon_p As Panel
    Dim kiten_p As TableLayoutPanel
    Dim suijyun_p As TableLayoutPanel
    Dim chikei_p As TableLayoutPanel
    Dim rosen_p As TableLayoutPanel
    Dim kasen_p As TableLayoutPanel
    Dim youchi_p As TableLayoutPanel
    Dim oyo_p As TableLayoutPanel
    Dim doc_p As TableLayoutPanel
    ''' <summary>
    ''' Cleared together with h20 and h22 on each open.
    ''' </summary>
    Dim h20_sur As Boolean = False '開いたファイルがh20仕様かどうか
    Dim kiten_h() As DataGridView
    Dim kiten_h2() As DataGridView
    Dim kiten_l As Label
    Dim oth_l As Label
    Dim suijyun_h() As DataGridView
    Dim suijyun_h2() As DataGridView
    Dim suijyun_l As Label
    Dim soth_l As Label
    Dim chikei_h() As DataGridView
    Dim chikei_h2() As DataGridView
    Dim chikei_l As Label
    Dim coth_l As Label
    Dim rosen_h() As DataGridView
    Dim rosen_h2() As DataGridView
    Dim rosen_l As Label
    Dim roth_l As Label
    Dim kasen_h() As DataGridView
    Dim kasen_h2() As DataGridView
    Dim kasen_l As Label
    Dim koth_l As Label
    Dim youchi_h() As DataGridView
    Dim youchi_h2() As DataGridView
    Dim youchi_l As Label
    Dim yoth_l As Label
    Dim ouyou_h() As DataGridView
    Dim ouyou_h2() As DataGridView
    Dim ouyou_l As Label
    Dim oyoth_l As Label
    Dim doc_l As Label

    '地質土質変数
    Dim tishitu As Label
    Dim sentak_b As FlowLayoutPanel
    Dim boring_p As TableLayoutPanel
    Dim othrs_p As TableLayoutPanel
    Dim test_p As TableLayoutPanel
    Dim bor_l As Label
    Dim corepne() As Panel
    Dim core() As PictureBox
    Dim coredata() As DataGridView
    Dim core_l As Label
    Dim corethumb() As String
    Dim cancelFlg_cr As Boolean
    Dim finish_cr As Boolean
    Dim othrf_l As Label
    Dim test_l As Label
    Private hensokuti As String
    Private actcon As String
    Dim Ar0 As New ArrayList

    '完成図書情報の変数
    Dim Ar11 As New ArrayList

    Dim setubi As Label
    Dim kbook As Label
    Dim sentak_k As FlowLayoutPanel
    Dim jissi_p As TableLayoutPanel
    Dim keisan_p As TableLayoutPanel
    Dim sekou_p As TableLayoutPanel
    Dim kiki_p As TableLayoutPanel
    Dim kiroku_p As TableLayoutPanel
    Dim torisetu_p As TableLayoutPanel
    Dim jissi_l As Label
    Dim keisan_l As Label
    Dim sekou_l As Label
    Dim kiki_l As Label
    Dim kiroku_l As Label
    Dim torisetu_l As Label

    ''' <summary>
    ''' The designer controls exist once InitializeComponent returns. Fields it does not set, such
    ''' as the TabControls and the dynamic labels and panels, remain Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs once, before the user can open a file, so FolderName is already set when xmlload first
    ''' runs.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'コード表は実行ファイルのフォルダのCODEから読む
        FolderName = Application.StartupPath
    End Sub

    Private Sub 成果品を開くToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 成果品を開くToolStripMenuItem.Click, Button1.Click
        Dim ofd As New OpenFileDialog
        ofd.Filter = "電子納品ファイル(*.XML)|*.XML;*.xml"
        ofd.Title = "成果品を開く"
        ' Cancel exits before any state changes, so the currently shown file and openfile stay as
        ' they were.
        If ofd.ShowDialog() <> DialogResult.OK Then Exit Sub
        openfile = ofd.FileName
        '前の成果品の表示と、ローダーが戻さない状態を消す
        If TabControl1 IsNot Nothing Then Panel2.Controls.Remove(TabControl1)
        ' Without these resets, a flag set while loading the previous file would still be True and
        ' would steer the loading of the new one.
        h20 = False
        h22 = False
        h20_sur = False
        subfol_flag = False
        denki_flag = False
        kikai_flag = False
        subfol_flag2 = False
        denki_flag2 = False
        kikai_flag2 = False
        ido = ""
        keido = ""
        ' Cleared before loading, so the subject and media-number boxes never show values left
        ' from the previous file.
        TextBox1.Text = ""
        TextBox2.Text = ""
        ' Puts both buttons back in their initial hidden state.
        Button2.Visible = False
        Button3.Visible = False
        ' Called last, so it starts from the cleared state set above.
        Call xmlload()
    End Sub

    Private Sub バージョン情報ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles バージョン情報ToolStripMenuItem.Click
        MessageBox.Show(My.Application.Info.Title & vbCrLf & "バージョン " & My.Application.Info.Version.ToString, "バージョン情報")
    End Sub
End Class
