' Lists product-number rows from the HINBAN table, joined to MAKER, for the configured company,
' filtered by a brand code range and an optional code or name match, and offers display, print,
' PDF, CSV export and, in mode 1, row selection through the function-key panel CntFP. Load opens
' or borrows the Oracle connection through gobjCommDB, copies the XML settings into globals and
' then runs mfrm_load_sub; Shown sets up the keys, builds the query with subNewSQL_Set and runs it
' through fcGet_Exec. The query is held in the mstrSQL_Main, mstrSQL_Where and mstrSQL_Order
' fields and is always rebuilt before it runs. Results go into the global gDBTable, which both the
' grid and the CSV export read. A caller sets the public In fields before showing the form and
' reads mblnOutFlag, mintOutMAKER and mstrOutHINBAN after it closes.
Imports System.Data.OracleClient
Public Class mFrmHINBAN_OUT
    Inherits System.Windows.Forms.Form

    'ＤＢ接続用
    Public mcnnMate As New OracleConnection                      'ＤＢコネクション
    Private mcmdMate As New OracleCommand                        'ＤＢコマンド

    'IN用
    Public mintInMode As Integer = 0    '処理モード
    Public mintInMaster As Integer      '検索モード
    Public mintInKaisya As Integer      '会社コード
    ''' <summary>
    ''' Copied into mbln有効 by subSearch_Syori; only index 0 is read, and it switches the print, PDF
    ''' and CSV keys off when True.
    ''' </summary>
    Public mblnIn有効(50) As Boolean    '有効なRadiobutton
    Public mblnInCond1_Flag As Boolean  '係コード検査状態
    Public mstrInCond1_Name As String   '係名称検査状態
    ''' <summary>
    ''' Zero means no brand was handed in, so mfrm_load_sub fills in the defaults and the user types
    ''' a range; any other value locks the search to that single brand (subP_継承 and the equality
    ''' branch of subNewSQL_Set).
    ''' </summary>
    Public mlngInCond1_From As Long     'IN用  コードfrom
    Public mlngInCond1_To As Long       'IN用　　コードto
    Public mblnInCond2_Flag As Boolean  '製品区分コード検査状態
    Public mstrInCond2_Name As String   '製品区分名称検査状態
    Public mlngInCond2_From As Long     'IN用　　製品区分from
    Public mlngInCond2_To As Long       'IN用　　製品区分to
    Public mlngInCd As Long             '所属コード
    Public mbln選択 As Boolean = False  '選択可能フラグ
    'OUT用
    Public mblnOutFlag As Boolean       'フラグ
    Public mlngOutCond1 As Long         '係コード
    Public mlngOutCond2 As Long         '製品区分コード
    ''' <summary>
    ''' Taken by subOutData_Set from the MAKER cell of the grid's current row.
    ''' </summary>
    Public mintOutMAKER As Integer       '係-製品区分ｺｰﾄﾞ
    ''' <summary>
    ''' Taken from the HINBAN cell of the same row, as text.
    ''' </summary>
    Public mstrOutHINBAN As String      '係-製品区分-品番ｺｰﾄﾞ

    '画面表示用
    Private mbln有効(50) As Boolean                                          '無効な
    ''' <summary>
    ''' mfrm_load_sub assigns this array to gudtItemNM, so names set by a caller become the grid
    ''' headers and CSV titles; indexes 2 to 15 follow the column order of the query.
    ''' </summary>
    Public mudtItemNM(27) As String                                         '品番ユーザー区分
    Public mudtHinbanNM(27) As String                                       '品番ユーザー区分名称

    '検索用
    Private mstrCD As String
    ''' <summary>
    ''' subEdit_Selection sets 1 for a code match and 2 for a name match; pnlCd_Kana_Ctrl resets it
    ''' to 0.
    ''' </summary>
    Private mintSearchMode As Integer                               '検索モード(1:コード,2:名称)
    ''' <summary>
    ''' LIKE patterns built by subEdit_Selection; only the one matching mintSearchMode reaches the
    ''' SQL.
    ''' </summary>
    Private mstrSearch1 As String                                   '検索文字Like用(コード)
    Private mstrSearch2 As String                                   '検索文字Like用(名称)
    ''' <summary>
    ''' The full statement that fcGet_Exec runs: mstrSQL_Main, then mstrSQL_Where when there is
    ''' search text, then mstrSQL_Order.
    ''' </summary>
    Private mstrSQL As String                                       'SQL文
    Private mstrSQL_Main As String                                  'SQL文
    Private mstrSQL_Where As String                                 'SQL文
    Private mstrSQL_Order As String                                 'SQL文
    ''' <summary>
    ''' Keeps subDataGrid_Set to a single run; Shown sets it to False so the columns are built on
    ''' the first fetch.
    ''' </summary>
    Private blnDataGrid_set As Boolean                              'ヘッダーの設定判定

    'テキストボックスからの値、コードの保存用
    Private mlngCond1_From As Long
    Private mlngCond1_To As Long
    Private mlngCond2_From As Long
    Private mlngCond2_To As Long
    Private mlngCond3_From As Long
    Private mlngCond3_To As Long

    '内部変数
    Private Fkey(24) As Boolean   '表示するファンクションキーの状態を保持
    ''' <summary>
    ''' Written at the start of the CSV export's log line.
    ''' </summary>
    Private mstrPGMID As String = "mFrmHINBAN_Out"                  'プログラムID
    Private mintMode As Integer = 0

    'ファンクションキーD定数宣言
    Private Const F終了 As Integer = 1
    Private Const F中止 As Integer = 3
    Private Const F印刷 As Integer = 5
    Private Const F即印刷 As Integer = 6
    Private Const FＰＤＦ As Integer = 7
    Private Const FＣＳＶ As Integer = 8
    Private Const F検索 As Integer = 11
    Private Const F選択 As Integer = 12

    ''' <summary>
    ''' Shared by all four combo drop-down handlers: each DropDown saves the combo's left and width
    ''' here and the matching DropDownClosed puts them back, which works because only one list is
    ''' open at a time.
    ''' </summary>
    Private intSaveLeft As Integer  '制御用：ComboBox表示時のLeft値
    Private intSaveSize As Integer  '制御用：ComboBox表示時のWidth値

    ''' <summary>
    ''' Attached to both brand text boxes in Shown; selecting the whole value on click lets the next
    ''' keystroke replace it.
    ''' </summary>
    Private Sub subTextBox_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim objControl As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        objControl.SelectAll()
    End Sub


#Region "イニシャライズ処理"

    ''' <summary>
    ''' Writes the current operator, level and last CSV write folder back into the XML settings
    ''' object before psb共通終了 runs, then closes the connection only when Load opened it (blnDBOpen);
    ''' a connection borrowed from a caller stays open.
    ''' </summary>
    Private Sub mfrm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '「担当者」「レベル」最終更新情報を一項目づつ設定する。
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        '2009/02/06 Add
        '「ＣＳＶ書出し位置」を一項目づつ設定する。
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.psb共通終了()
        If blnDBOpen Then gobjCommDB.mcnnMate.Close()
    End Sub
    ''' <summary>
    ''' Sets the start-up path before pfc共通開始 runs, since the common object reads its files from
    ''' mstrPATH; if start-up or the DB open fails, End stops the whole program.
    ''' </summary>
    Private Sub mfrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath

        '共通クラスの初期処理を行う
        gobjCommDB.mstrPATH = gstrAPL_PATH '実行ファイルパス
        'XML初期値読込み
        If Not gobjCommDB.pfc共通開始(Nothing) Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' A closed connection means this form opens its own and owns it; an open one was supplied
        ' by a caller and is handed to gobjCommDB instead, with blnDBOpen False so FormClosed will
        ' not close it.
        If mcnnMate.State = ConnectionState.Closed Then
            'DBコネクション　OPEN
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                blnDBOpen = True    'オープンDBフラグ
            End If
        Else
            gobjCommDB.mcnnMate = mcnnMate
            blnDBOpen = False    'オープンDBフラグ
        End If
        ' The brand and product lookup objects must share the settled connection and common object
        ' before mfrm_load_sub, which loads the brand list through gobjMAKER.
        gobjMAKER.mcnnMate = gobjCommDB.mcnnMate
        gobjHINBAN.mcnnMate = gobjCommDB.mcnnMate
        gobjMAKER.mobjcommDB = gobjCommDB
        gobjHINBAN.mobjcommDB = gobjCommDB

        ' Records the database date and time as the run's start values.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        'XML用の各変数へXMLの初期設定ファイル内の値を設定する。
        With gobjCommDB
            ' The settings are copied into globals here, before mfrm_load_sub, because the company
            ' code read here becomes mintInKaisya and filters every lookup and the main query.
            gintIni会社 = .Xml初期設定.Xml会社                                           '会社
            gintIni店舗 = .Xml初期設定.Xml店舗                                           '店舗
            gstrIni名称 = .Xml初期設定.Xml名称                                           '名称
            gintIni端末 = .Xml初期設定.Xml端末                                           '端末
            gstrIni端末名称 = .Xml初期設定.Xml端末名称                                   '端末名称
            glngIni担当者 = .Xml初期設定.Xml担当者                                       '担当者
            gintInt複数起動 = .Xml初期設定.Xml複数起動                                   '複数起動
            gstrIniオラクル = .Xml初期設定.Xmlオラクル                                   'オラクル
            gstrIniCSV_READ_PATH = .Xml初期設定.XmlCSV_READ_PATH                         'ＣＳＶ読込み位置
            gstrIniCSV_READ_PATHLast = .Xml初期設定.XmlCSV_READ_PATHLast                         'ＣＳＶ読込み位置
            gintIniCSV_READ_Last = .Xml初期設定.XmlCSV_READ_Last                         'ＣＳＶ読込みLast
            gstrIniCSV_WRITE_PATH = .Xml初期設定.XmlCSV_WRITE_PATH                       'ＣＳＶ書込み位置
            gstrIniCSV_WRITE_PATHLast = .Xml初期設定.XmlCSV_WRITE_PATHLast                       'ＣＳＶ書込み位置
            gintIniCSV_WRITE_Last = .Xml初期設定.XmlCSV_WRITE_Last                       'ＣＳＶ書込みLast
            gstrIniEXCEL_PATH = .Xml初期設定.XmlEXCEL_PATH                               'エクセル帳票出力位置
            gstrIniPDF_PATH = .Xml初期設定.XmlPDF_PATH                               'ＰＤＦ出力位置
            gstrIniLOG_PATH = .Xml初期設定.XmlLOG_PATH
            gstrIniLOG = .Xml初期設定.XmlLOG
            gintIni端末Level = .Xml初期設定.Xml端末Level                                 '端末Level
            gintIni担当Level = .Xml初期設定.Xml担当Level                                 '担当Level
            gintIniメンテMode = .Xml初期設定.XmlメンテMode                               'メンテＭｏｄｅ
            gblnIni実行chk = .Xml初期設定.Xml実行チェック                               '実行ﾁｪｯｸ
            gintIniSuperPassWord = .Xml初期設定.XmlSuperPassWord
            gintIniPrintNo = .Xml初期設定.XmlPrintNo
            gintIni検索 = .Xml初期設定.Xml検索
            gintIni処理店舗 = .Xml初期設定.Xml処理店舗
            gstrIniプリンター = .Xml初期設定.Xmlプリンター
            gintIni合計検証 = .Xml初期設定.Xml合計検証
        End With

        mfrm_load_sub()

    End Sub
    '初期化処理
    Private Sub mfrm_load_sub()
        '各コントロールの初期処理
        '検索対象（係）の初期条件
        '検索対象（製品区分）の初期条件
        If mlngInCond1_From = 0 Then
            ' Defaults used when no brand was handed in: company from the XML settings and a brand
            ' range of 0 to 999999999, the largest nine-digit code, which matches the
            ' nine-character limit on the brand boxes.
            mintInMaster = 9                                'IN マスター区分
            mintInKaisya = gintIni会社                      'IN 会社コード
            mblnInCond1_Flag = True                                 'IN マスター有無
            mstrInCond1_Name = "ブランド:"                          'IN マスター区分
            mlngInCond1_From = 0                                    'IN 01Ｆ ブランドコード
            mlngInCond1_To = 999999999                                  'IN 01Ｔ
                                                                    'コンボボックスには全てを表示
            mblnInCond2_Flag = False                                'IN 品番区分1有無

            mlngCond1_From = 0                                      'ブランドコード
            mlngCond1_To = 999999999
        End If

        '変数をコピー
        mintMode = mintInMode                                       ' 0: フルモード 1:品番セレクト

        'フォームの初期処理
        With Me
            ' KeyPreview lets mfrm_KeyDown see F1 to F24 before the focused control does.
            .KeyPreview = True                                      'フォームでファンクションキー取得
            .StartPosition = FormStartPosition.CenterScreen         'フォーム表示を画面中央に
            .MaximizeBox = False                                    'フォームにフィットしなくする
            .MinimizeBox = False                                    '同上
            .FormBorderStyle = FormBorderStyle.Fixed3D                 ' きっちりとしたサイズ指定
        End With

        'データグリッドの設定
        With dgvBody
            .AllowUserToResizeRows = False                          'データグリッドビューの行固定
            .RowHeadersVisible = False                              '行見出し（左端の縦並び類）消す
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect    '全体を選択へ
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightCyan
        End With

        'プログラムＧＬＯＢＡＬ項目名称設定ｓｕｂ   
        gudtItemNM = mudtItemNM

        '品番区分項目名称設定
        subSetitemNM()
        'ブランド一覧を取得
        subMakerNM()
        '検索対象コンボボックス設定(品番区分1)
        subSETcob1()
        '検索対象（品番区分1）の各コントロールの初期処理
        subIntcob1()
        '検索対象（品番区分2）のコントロールの初期処理
        subIntcob2()

        'モードによりタイトルバー設定
        If mintMode = 0 Then
            lblTITLE.Text = "品番マスタ　出力処理"
        Else
            lblTITLE.Text = "品番マスタ検索（　一覧表示　）"
        End If
        ' Keeps the chosen title in a global so other code can use it as a heading.
        gstrTXT_head = lblTITLE.Text    'プログラムＧＬＯＢＡＬ値へ設定

        ' Starts in input state: grid hidden, F3 and F12 off, code search with front match
        ' selected and the search box cleared.
        Call subChangeState(0)      '初期状態

    End Sub

    ''' <summary>
    ''' gudtItemNM was given the same array as mudtItemNM just before this runs, so these defaults
    ''' are written into the form's own array too; they are set only when index 2 is empty, so names
    ''' supplied by a caller are kept.
    ''' </summary>
    Private Sub subSetitemNM()
        If gudtItemNM(2) = Nothing Then
            gudtItemNM(2) = "ブランド"
            gudtItemNM(3) = "品番"
            gudtItemNM(4) = "品番名称"
            gudtItemNM(5) = "季節"
            gudtItemNM(6) = "アイテム区分"
            gudtItemNM(7) = "企画1"
            gudtItemNM(8) = "企画2"
            gudtItemNM(9) = "企画3"
            gudtItemNM(10) = "企画4"
            gudtItemNM(11) = "企画5"
            gudtItemNM(12) = "企画6"
            gudtItemNM(13) = "品番区分1"
            gudtItemNM(14) = "品番区分2"
            gudtItemNM(15) = "ラベル種別"
        End If
    End Sub

    'IN:コードセット済み ブランド   OUT:各値   
    Private Sub subIntcob1()
        ' Also called by subProc_Cancel, so a cancel puts the brand panel back exactly as first
        ' shown.
        If gudtItemNM(2) = Nothing Then
            lblinPnl1_1.Text = "ブランド"
        Else
            lblinPnl1_1.Text = gudtItemNM(2)
        End If
        lblinPnl1_F.Text = ""
        lblinPnl1_T.Text = ""

        ' Zero gives an open range the user can edit; any other value shows only the handed-in
        ' brand, locked.
        If mlngInCond1_From = 0 Then
            '  @  IN マスター区分がない場合
            subP_Reset()
            txtinPnl1_F.Text = "0"
            txtinPnl1_T.Text = "999999999"
        Else
            '  A  IN マスター区分が  ブランド  の場合
            subP_継承()
        End If

        'MaxLengthはうちこむ人手を区別する
        txtinPnl1_F.MaxLength = 9
        ' The limit is set both in characters and in bytes on the custom text box, and nine digits
        ' reach 999999999.
        txtinPnl1_F.NnsMaxByte = 9
        txtinPnl1_T.MaxLength = 9
        txtinPnl1_T.NnsMaxByte = 9

    End Sub

    ''' <summary>
    ''' Shows every range control and enables the From box again, undoing a lock left by subP_継承.
    ''' </summary>
    Private Sub subP_Reset()
        lblinPnl1_F.Text = ""
        cboinPnl1_F.Visible = True
        txtinPnl1_F.Enabled = True
        lblinPnl1_mark.Visible = True
        lblinPnl1_T.Visible = True
        cboinPnl1_T.Visible = True
        txtinPnl1_T.Visible = True
    End Sub

    ''' <summary>
    ''' Locks the From box to the handed-in brand, shows that brand's name from fncMaker_GetNM, and
    ''' hides the To box, its combo, its label and the range mark, since the search uses a single
    ''' code.
    ''' </summary>
    Private Sub subP_継承()
        Dim strNM As String = Nothing

        ' The Long code is turned into text by implicit conversion; subNewSQL_Set later reads it
        ' back from this box.
        txtinPnl1_F.Text = mlngInCond1_From
        txtinPnl1_F.Enabled = False
        cboinPnl1_F.Visible = False
        fncMaker_GetNM(mlngInCond1_From, strNM)
        lblinPnl1_F.Text = strNM

        lblinPnl1_mark.Visible = False
        txtinPnl1_T.Visible = False
        cboinPnl1_T.Visible = False
        lblinPnl1_T.Visible = False
    End Sub

    ''' <summary>
    ''' The second range panel is hidden; subProc_Cancel still resets its boxes, but the query does
    ''' not read them.
    ''' </summary>
    Private Sub subIntcob2()
        Panel2.Visible = False
    End Sub



#End Region

    '初期表示処理
    Private Sub mfrm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'ファンクションキーの設定
        With CntFP
            ' The panel is initialised first so the arrays below are filled on a clean panel.
            Call .mcntFP_Init()                                                 'ファンクションキーパネル初期化
            '.mcntFPintF_FUNC(1 to 12) 0：非表示  1：表示
            .mcntFPintF_FUNC(0) = True
            .mcntFPintF_FUNC(F終了) = True                              'Ｆ１ファンクション使用可
            .mcntFPstrL_NAME(F終了) = "F" & F終了           'ラベル名
            .mcntFPstrB_NAME(F終了) = "終了"             'ボタン名
            .mcntFPcolBColor(F終了) = Color.LightCoral         'コントロールキーの色
            .mcntFPcolFColor(F終了) = Color.Black   '文字色
            ' F3 starts off and is switched on by subChangeState(1) once results are on screen.
            .mcntFPintF_FUNC(F中止) = False
            .mcntFPstrL_NAME(F中止) = "F" & F中止
            .mcntFPstrB_NAME(F中止) = "中止"
            .mcntFPcolBColor(F中止) = Color.LightPink
            .mcntFPcolFColor(F中止) = Color.Red

            .mcntFPintF_FUNC(F印刷) = True                             'Ｆファンクション使用可
            .mcntFPstrL_NAME(F印刷) = "F" & F印刷
            ' F5 is captioned 表示 and opens the report form with gintPrintType 1; F6 and F7 use 2
            ' and 3.
            .mcntFPstrB_NAME(F印刷) = "表示"
            .mcntFPcolBColor(F印刷) = Color.LightGray
            .mcntFPcolFColor(F印刷) = Color.Black
            .mcntFPintF_FUNC(F即印刷) = True                             'Ｆファンクション使用可
            .mcntFPstrL_NAME(F即印刷) = "F" & F即印刷
            .mcntFPstrB_NAME(F即印刷) = "即印字"
            .mcntFPcolBColor(F即印刷) = Color.LightGray
            .mcntFPcolFColor(F即印刷) = Color.Black
            .mcntFPintF_FUNC(FＰＤＦ) = True                             'Ｆファンクション使用可
            .mcntFPstrL_NAME(FＰＤＦ) = "F" & FＰＤＦ
            .mcntFPstrB_NAME(FＰＤＦ) = "ＰＤＦ"
            .mcntFPcolBColor(FＰＤＦ) = Color.LightGray
            .mcntFPcolFColor(FＰＤＦ) = Color.Black
            .mcntFPintF_FUNC(FＣＳＶ) = True                             'Ｆファンクション使用可
            .mcntFPstrL_NAME(FＣＳＶ) = "F" & FＣＳＶ
            .mcntFPstrB_NAME(FＣＳＶ) = "ＣＳＶ"
            .mcntFPcolBColor(FＣＳＶ) = Color.LightGray
            .mcntFPcolFColor(FＣＳＶ) = Color.Black

            .mcntFPintF_FUNC(F検索) = True                            'Ｆ１１ファンクション使用可
            .mcntFPstrL_NAME(F検索) = "F" & F検索
            .mcntFPstrB_NAME(F検索) = "検索"
            .mcntFPcolBColor(F検索) = Color.LightGray
            .mcntFPcolFColor(F検索) = Color.Black

            ' F12 stays off until a fetch returns rows in mode 1.
            .mcntFPintF_FUNC(F選択) = False                             'Ｆファンクション使用不可
            .mcntFPstrL_NAME(F選択) = "F" & F選択
            .mcntFPstrB_NAME(F選択) = "選択"
            .mcntFPcolBColor(F選択) = Color.WhiteSmoke
            .mcntFPcolFColor(F選択) = Color.DarkGreen

            ' Fkey takes the panel's key settings here, so later edits by subChangeState and
            ' fcGet_Exec start from this set.
            Fkey = .mcntFPintF_FUNC
            .cntsubFP_Disp(1)
            ' The global gcntFP points at this panel, and the progress updates in the CSV export
            ' go through it.
            gcntFP = CntFP
        End With

        'コントロールの初期処理を行う
        AddHandler txtinPnl1_F.MouseClick, AddressOf subTextBox_MouseClick

        ' The handlers are added once here, after the controls exist; adding them again would run
        ' the select-all twice per click.
        AddHandler txtinPnl1_T.MouseClick, AddressOf subTextBox_MouseClick


        'データグリッドビューの配置,NULLが入ることはない列の指定を確保すること
        subNewSQL_Set(mintInMode)
        ' Forces the grid columns to be rebuilt on the first successful fetch.
        blnDataGrid_set = False

        'データ取得
        If fcGet_Exec Then
            '最初にデータグリッドビューに移行するキーの設定（移行先からは直接移動できない)
            Call subChangeState(1)
            ' fcGet_Exec returns True only when at least one row was bound, so row 0 always exists
            ' here.
            dgvBody.Select()
            dgvBody.Rows(0).Cells(0).Selected = True

        Else
            '次にキーの入力を受ける処理
            NnsTxtSearch.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Every change to Fkey shows on screen only after this copies the array into the panel and
    ''' redraws it.
    ''' </summary>
    Private Sub subFkey_Function()
        CntFP.mcntFPintF_FUNC = Fkey                                    '表示するファンクションキーの
        CntFP.cntsubFP_Disp(1)                                              'を表示・使用可にする
    End Sub

    Private Sub mfrm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            ' The key code minus 111 gives the key number: F1 (112) becomes 1, F12 becomes 12 and
            ' F24 becomes 24, the same numbers as the F constants.
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        End If
    End Sub

    ''' <summary>
    ''' Resets the progress value at index 1 and redraws the panel before any action runs, so a
    ''' previous export's progress does not stay on show.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        gcntFP = CntFP
        gcntFP.mcntFPintPbar(1) = 0
        gcntFP.cntsubFP_Disp(6)

        If e = F終了 Then
            mblnOutFlag = False

            Me.Close()
        ElseIf e = F中止 Then
            subProc_Cancel()
        ElseIf e = F印刷 Then       '印刷
            ' The print type is set before the report form opens modally, so that form knows which
            ' of the three actions to run.
            gintPrintType = 1   '1:設定画面 2:即実行画面" 3:ＰＤＦ出力
            mFrmRptPrint.ShowDialog()
            mFrmRptPrint = Nothing
        ElseIf e = F即印刷 Then     '即印刷
            gintPrintType = 2   '1:設定画面 2:即実行画面" 3:ＰＤＦ出力
            mFrmRptPrint.ShowDialog()
            mFrmRptPrint = Nothing
        ElseIf e = FＰＤＦ Then     'ＰＤＦ出力
            ' fncPDFFile_Out has already shown any cancel or error message; only status 0, a file
            ' chosen, opens the report form.
            Dim intpo As Integer = fncPDFFile_Out()
            If intpo = 0 Then
                gintPrintType = 3   '1:設定画面 2:即実行画面" 3:ＰＤＦ出力
                mFrmRptPrint.ShowDialog()
                mFrmRptPrint = Nothing
            End If

        ElseIf e = FＣＳＶ Then
            subＣＳＶ書出処理()
        ElseIf e = F検索 Then
            subSearch_Syori()
        ElseIf e = F選択 Then
            ' In mode 1, subOutData_Set has already set the flag and closed the form; in mode 0 it
            ' only stores the row's values.
            subOutData_Set()
            mblnOutFlag = True
        End If
        e = 0
    End Sub

#Region "F11 検索ボタン クリック"
    ''' <summary>
    ''' Rebuilds mstrSQL_Main and the default order from the brand boxes every time it is called;
    ''' the search text is added afterwards by subSearch_Syori.
    ''' </summary>
    Private Sub subNewSQL_Set(ByVal intMode As Integer)
        Dim bln番号範囲 As Boolean = False
        mstrSQL = ""
        mstrSQL_Main = ""
        mstrSQL_Where = ""
        ' A brand handed in by a caller (subP_継承) takes the single-brand branch; every other
        ' search reads both boxes.
        If mlngInCond1_From <> 0 Then
            '（住所）マスターモードなので、リストビュー表示時に絞込みを行う。
            bln番号範囲 = True
            ' The box holds the handed-in brand that subP_継承 placed there, converted back to Long.
            mlngCond1_From = txtinPnl1_F.Text
        Else
            bln番号範囲 = False
            ' 空のボックスは Val で 0 とする
            mlngCond1_From = Val(txtinPnl1_F.Text)
            ' Example: From "5" and To "20" give " AND B.CD BETWEEN 5 AND 20"; an empty To gives
            ' 0, and then only code 0 can match.
            mlngCond1_To = Val(txtinPnl1_T.Text)
        End If
        '取得するＳＱＬの作成
        mstrSQL_Main &= " SELECT "
        ' NVL turns nulls into 0 or a space so the grid and the CSV never see DBNull; the aliases
        ' must stay equal to the DataPropertyName and column names in subDataGrid_Set and to the
        ' cells read by subOutData_Set.
        mstrSQL_Main &= "  NVL(B.CD      , 0 )   AS MAKER "
        mstrSQL_Main &= " ,NVL(B.NM      ,' ')   AS MAKERNM "
        mstrSQL_Main &= " ,NVL(A.HINBAN  ,' ')   AS HINBAN "
        mstrSQL_Main &= " ,NVL(A.NM     ,' ')   AS NM "
        mstrSQL_Main &= " ,NVL(A.KISETU  , 0 )   AS KISETU "
        mstrSQL_Main &= " ,NVL(A.ITEM    , 0 )   AS ITEM "
        mstrSQL_Main &= " ,NVL(A.KIKAKCD1 , 0 )   AS KIKAKCD1 "
        mstrSQL_Main &= " ,NVL(A.KIKAKCD2 , 0 )   AS KIKAKCD2 "
        mstrSQL_Main &= " ,NVL(A.KIKAKCD3 , 0 )   AS KIKAKCD3 "
        mstrSQL_Main &= " ,NVL(A.KIKAKCD4 , 0 )   AS KIKAKCD4 "
        mstrSQL_Main &= " ,NVL(A.KIKAKCD5 , 0 )   AS KIKAKCD5 "
        mstrSQL_Main &= " ,NVL(A.KIKAKCD6 , 0 )   AS KIKAKCD6 "
        mstrSQL_Main &= " ,NVL(A.HINKUBN1 , 0 )   AS HINKUBN1 "
        mstrSQL_Main &= " ,NVL(A.HINKUBN2 , 0 )   AS HINKUBN2 "
        mstrSQL_Main &= " ,NVL(A.LABELNO  , 0 )   AS LABELNO "

        ' The comma join with the (+) marks below makes MAKER the optional side of an Oracle outer
        ' join on company and brand code.
        mstrSQL_Main &= " FROM HINBAN A , MAKER B "
        '検索条件を付加する
        mstrSQL_Main += " WHERE A.KAISYA = " & mintInKaisya

        '係-製品区分のSQL
        If bln番号範囲 Then
            '（住所）マスターモードなので、リストビュー表示時に絞込みを行う。
            mstrSQL_Main &= " AND B.CD =  " & mlngCond1_From
        Else
            ' BETWEEN includes both ends, so a range of 5 to 5 returns brand 5 only.
            mstrSQL_Main &= "   AND B.CD    BETWEEN  " & mlngCond1_From & " AND " & mlngCond1_To
        End If

        mstrSQL_Main &= "   AND A.KAISYA   =  B.KAISYA(+) "
        mstrSQL_Main &= "   AND A.MAKER     =  B.CD(+) "

        '一覧用(優先順は指定する）
        mstrSQL_Order = " ORDER BY 1 , 3 "
        ' Sorts by brand code and then product number, the first and third columns of the select
        ' list; Shown runs this statement as it stands, with no search text.
        mstrSQL = mstrSQL_Main & mstrSQL_Order
    End Sub
    ''' <summary>
    ''' Runs the same search as F11.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call subSearch_Syori()
    End Sub

    ''' <summary>
    ''' Copies the caller's flags into mbln有効 before the search so subChangeState enables or
    ''' disables the output keys according to them.
    ''' </summary>
    Private Sub subSearch_Syori()
        mbln有効 = mblnIn有効
        mstrSQL = ""
        mstrSQL_Where = ""
        subNewSQL_Set(mintInMaster)
        ' Only an empty box skips the LIKE clause; spaces alone pass this test, are trimmed away
        ' later and give '%' or '%%', which match every non-null value.
        If NnsTxtSearch.Text.Length = 0 Then
            mstrSQL = mstrSQL_Main & mstrSQL_Order
        Else
            Call subEdit_Selection()
            mstrSQL = mstrSQL_Main & " " & mstrSQL_Where & mstrSQL_Order
        End If
        ' When nothing is found, the query fails or the user declines a large result, the form
        ' stays in its current state.
        If fcGet_Exec() Then
            'データ表示にキー設定を行う（取得データがなければキー設定されない）
            Call subChangeState(1)
            dgvBody.Select()
            dgvBody.Rows(0).Cells(0).Selected = True
        End If
    End Sub

#End Region

#Region "F12 選択ボタン クリック"

#End Region
#Region "F1 終了ボタン クリック"
    ''' <summary>
    ''' Same as F1: clears the out flag and closes.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mblnOutFlag = False
        Me.Close()
    End Sub
#End Region

#Region "F3 中止ボタン クリック"
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call subProc_Cancel()
    End Sub
#End Region


    ''' <summary>
    ''' In numeric mode a value of zero or less is cleared, so it is never used as search text; CInt
    ''' expects digits here.
    ''' </summary>
    Private Sub NnsTxtSearch_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NnsTxtSearch.Validated
        If NnsTxtSearch.Text.Trim.Length > 0 Then
            If NnsTxtSearch.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.Numeric AndAlso CInt(NnsTxtSearch.Text.TrimEnd) <= 0 Then
                NnsTxtSearch.Text = ""
            End If
        End If
    End Sub

    '検索対象（品番区分1）
#Region "品番コード検索、品番名称検索 ラジオボタン 選択"
    '品番コード検索
    Private Sub rdbCd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbCd.CheckedChanged
        ' CheckedChanged fires for the radio button being cleared as well as the one being set, so
        ' one switch runs the reset twice with the same result.
        Call pnlCd_Kana_Ctrl()
        NnsTxtSearch.Focus()
    End Sub
    '品番名称検索
    Private Sub rdbNm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbNm.CheckedChanged
        Call pnlCd_Kana_Ctrl()
        NnsTxtSearch.Focus()
    End Sub

    ''' <summary>
    ''' Any change of search type clears the text and goes back to front match with a 20-character
    ''' limit and Hiragana input.
    ''' </summary>
    Private Sub pnlCd_Kana_Ctrl()
        rdbFront.Checked = True
        rdbPart.Checked = False
        rdbPart.Visible = True
        NnsTxtSearch.Text = ""
        NnsTxtSearch.ImeMode = ImeMode.Hiragana

        NnsTxtSearch.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.Alphabet_and_Numeric
        NnsTxtSearch.NnsFormat = ""
        NnsTxtSearch.MaxLength = 20
        NnsTxtSearch.NnsMaxByte = 20
        mintSearchMode = 0
    End Sub
#End Region

#Region " 各ボタン使用可、不可状態の切り替え処理"
    ''' <summary>
    ''' Mode 0 is input state and any other value is result state; the print, PDF and CSV keys
    ''' depend on mbln有効(0) in both.
    ''' </summary>
    Private Sub subChangeState(ByVal mode As Integer)
        If mode = 0 Then
            'キーの設定（キー移行の設定）
            dgvBody.Visible = False

            'ファンクションキー制御
            Fkey(F中止) = False
            Fkey(F選択) = False
            'キーの初期化
            rdbCd.Checked = True
            rdbFront.Checked = True
            NnsTxtSearch.Text = ""
            NnsTxtSearch.Focus()
        Else
            'キーの設定（キー移行の設定）
            dgvBody.Visible = True
            'ファンクションキー制御
            Fkey(F中止) = True
            ' F12 is offered only in select mode.
            If mintMode = 1 Then
                Fkey(F選択) = True
            End If
        End If
        ' False, the default, turns on print, PDF and CSV.
        If mbln有効(0) = False Then
            Fkey(F印刷) = True
            Fkey(F即印刷) = True
            Fkey(FＰＤＦ) = True
            Fkey(FＣＳＶ) = True
        Else
            Fkey(F印刷) = False
            Fkey(F即印刷) = False
            Fkey(FＰＤＦ) = False
            Fkey(FＣＳＶ) = False
        End If
        ' Pushes the edited keys to the panel; without this the screen would keep the old keys.
        subFkey_Function()

    End Sub
#End Region

#Region "F3 中止ボタン"
    '初期入力状態にする
    Private Sub subProc_Cancel()
        ' The brand boxes go back as subIntcob1 first set them: 0 to 999999999, or the brand a
        ' caller handed in, still locked. mlngCond1_From and mlngCond1_To are not changed here.
        dgvBody.Visible = False
        ' The search text and grid go back to their first state, and F12 is switched off until the
        ' next fetch.
        NnsTxtSearch.Text = ""
        Fkey(F選択) = False
        subIntcob1()
        ' The hidden second range is reset to the full range as well.
        txtinPnl2_F.Text = "0"
        txtinPnl2_T.Text = "999999999"
        NnsTxtSearch.Focus()
        subFkey_Function()
        ' Clears the progress total and the panel message and redraws with 6 and 5, the same calls
        ' the CSV export makes after changing progress and message.
        CntFP.mcntFPintPbar(0) = 0
        gcntFP.cntsubFP_Disp(6)
        gcntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
    End Sub
#End Region


    ''' <summary>
    ''' Builds mstrSQL_Where from the search box: the code radio chooses HINBAN and the other
    ''' chooses NM, while the front radio chooses the pattern shape.
    ''' </summary>
    Private Sub subEdit_Selection()
        mintSearchMode = 0
        mstrSearch1 = ""
        mstrSearch2 = ""
        '検索モードに応じて検索文字（Like用）の設定
        If rdbCd.Checked = True Then
            mintSearchMode = 1
            ' Doubling each single quote keeps typed text inside the quoted SQL literal, so a name
            ' like O'NEIL becomes O''NEIL.
            mstrSearch1 = NnsTxtSearch.Text.Trim.Replace("'", "''")
        Else
            mintSearchMode = 2
            mstrSearch2 = NnsTxtSearch.Text.Trim.Replace("'", "''")
        End If
        ' Front match turns "AB" into 'AB%' and partial match into '%AB%'; both patterns are
        ' built, but only the one for the current mode is used.
        If rdbFront.Checked = True Then
            mstrSearch1 = mstrSearch1 & "%"
            mstrSearch2 = mstrSearch2 & "%"
        Else
            mstrSearch1 = "%" & mstrSearch1 & "%"
            mstrSearch2 = "%" & mstrSearch2 & "%"
        End If
        '検索モードに応じてＳＱＬの追加
        If mintSearchMode = 1 Then
            mstrSQL_Where = " AND A.HINBAN  LIKE  '" & mstrSearch1 & "' "
        Else
            mstrSQL_Where = " AND A.NM  LIKE  '" & mstrSearch2 & "' "
        End If
    End Sub

#Region "検索ＤＢ処理"
    ''' <summary>
    ''' Runs mstrSQL through gobjHINBAN, stores the result in gDBTable and binds it to the grid; it
    ''' returns True only when rows were bound, so callers switch to result state and select row 0
    ''' only then.
    ''' </summary>
    Private Function fcGet_Exec() As Boolean
        Dim lngRecCount As Long
        lngRecCount = 0
        ' Repaints the form before the query, which blocks the UI thread.
        Me.Refresh()
        '検索ＤＢ処理
        If gobjHINBAN.fncSQL_DataTable_EXEC(mstrSQL) = True Then
            gDBTable = gobjHINBAN.mDBTable      'データテーブルオブジェクトをセット
            ' The grid stays hidden here; callers make it visible through subChangeState(1).
            dgvBody.Visible = False
            ' F12 is set in the Fkey array only; the panel shows it when the caller's
            ' subChangeState pushes the keys.
            If mintMode = 1 Then
                Fkey(F選択) = True
            End If

            lngRecCount = gDBTable.Rows.Count()
            If gDBTable.Rows.Count = 0 Then
                Fkey(F選択) = False
                ' For an empty result F12 is switched back off and focus returns to the search
                ' box.
                MsgBox("対象データは見つかりませんでした")
                NnsTxtSearch.Focus()
                Return False

            ElseIf gDBTable.Rows.Count >= 1000 Then
                ' At 1000 rows or more the user confirms; answering No cancels back to input state
                ' and the function ends without a Return, so it yields False, the Boolean default.
                If MsgBoxResult.Yes <> MsgBox("対象データが多すぎます。" & vbCrLf & vbCrLf & _
                                   "抽出データ数は  : " & Format(gDBTable.Rows.Count, "0000000") & vbCrLf & _
                                   "１０００行を超えました。 絞込みを適切に行ってください。" & vbCrLf & vbCrLf & _
                                   "このまま表示しますか？？  ", MsgBoxStyle.YesNo, "！！警告！！") Then
                    subProc_Cancel()
                Else

                    ' Columns are built only once; later fetches reuse them.
                    If blnDataGrid_set = False Then
                        subDataGrid_Set()
                    End If

                    '20101027
                    If lngRecCount <= 10 Then
                        ' Ten rows or fewer give a width of 760 and eleven or more give 780.
                        dgvBody.Width = 760
                    Else
                        dgvBody.Width = 780

                    End If
                    ' Binding comes after the columns exist, so each value lands in the column
                    ' whose DataPropertyName matches its alias.
                    dgvBody.DataSource = gDBTable
                    dgvBody.Focus()
                    Return True
                End If
            Else

                If blnDataGrid_set = False Then
                    subDataGrid_Set()
                End If
                '20101027
                If lngRecCount <= 10 Then
                    dgvBody.Width = 760
                Else
                    dgvBody.Width = 780

                End If
                dgvBody.DataSource = gDBTable
                dgvBody.Focus()


                Return True

            End If
        Else
            ' A failed query returns False with no message from this form.
            Return False
        End If
    End Function

#End Region

#Region "データグリッドビューへのデータセット処理"
    ''' <summary>
    ''' Rebuilds the grid as fifteen text columns in select-list order; the first four are sortable
    ''' and marked "*", and the rest take their headers from gudtItemNM 5 to 15.
    ''' </summary>
    Private Sub subDataGrid_Set()
        Dim ObjCol As New System.Windows.Forms.DataGridViewTextBoxColumn
        Dim i As Integer
        Dim j As Integer
        '選択ボタンを付加するかどうかは選択により使い分け
        '一旦、すべての列情報をクリアー
        For j = dgvBody.Columns.Count - 1 To 0 Step -1
            dgvBody.Columns.RemoveAt(j)
        Next
        i = 0

        'ブランドコード
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ' The column name is the key that subOutData_Set reads; it is also column 0, which the
        ' content-click handler checks.
        ObjCol.Name = "MAKER"
        ObjCol.DataPropertyName = "MAKER"
        ObjCol.HeaderText = "ブランド" : ObjCol.HeaderText &= "*"
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ObjCol.SortMode = DataGridViewColumnSortMode.Automatic
        ObjCol.Width = 60
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        'ブランド名
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "MAKERNM"
        ObjCol.DataPropertyName = "MAKERNM"
        ObjCol.HeaderText = "ブランド名称" : ObjCol.HeaderText &= "*"
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        ObjCol.SortMode = DataGridViewColumnSortMode.Automatic
        ObjCol.Width = 150
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        '品番コード
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "HINBAN"
        ObjCol.DataPropertyName = "HINBAN"
        ObjCol.HeaderText = "品番"
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        ObjCol.SortMode = DataGridViewColumnSortMode.Automatic : ObjCol.HeaderText &= "*"
        ObjCol.Width = 150
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        '品番名称
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "NM"
        ObjCol.DataPropertyName = "NM"
        ObjCol.HeaderText = "品番名称"
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        ObjCol.SortMode = DataGridViewColumnSortMode.Automatic : ObjCol.HeaderText &= "*"
        ObjCol.Width = 150
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        '季節
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "KISETU"
        ObjCol.DataPropertyName = "KISETU"
        ' Headers come from the item-name array, so a caller's names replace the defaults.
        ObjCol.HeaderText = gudtItemNM(5)
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ObjCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ObjCol.Width = 60
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        'アイテム区分
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "ITEM"
        ObjCol.DataPropertyName = "ITEM"
        ObjCol.HeaderText = gudtItemNM(6)
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ObjCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ObjCol.Width = 75
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        '企画1
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "KIKAKCD1"
        ObjCol.DataPropertyName = "KIKAKCD1"
        ObjCol.HeaderText = gudtItemNM(7)
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ObjCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ObjCol.Width = 60
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        '企画2
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "KIKAKCD2"
        ObjCol.DataPropertyName = "KIKAKCD2"
        ObjCol.HeaderText = gudtItemNM(8)
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ObjCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ObjCol.Width = 60
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        '企画3
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "KIKAKCD3"
        ObjCol.DataPropertyName = "KIKAKCD3"
        ObjCol.HeaderText = gudtItemNM(9)
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ObjCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ObjCol.Width = 60
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        '企画4
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "KIKAKCD4"
        ObjCol.DataPropertyName = "KIKAKCD4"
        ObjCol.HeaderText = gudtItemNM(10)
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ObjCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ObjCol.Width = 60
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        '企画5
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "KIKAKCD5"
        ObjCol.DataPropertyName = "KIKAKCD5"
        ObjCol.HeaderText = gudtItemNM(11)
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ObjCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ObjCol.Width = 60
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        '企画6
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "KIKAKCD6"
        ObjCol.DataPropertyName = "KIKAKCD6"
        ObjCol.HeaderText = gudtItemNM(12)
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ObjCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ObjCol.Width = 60
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        '品番区分１
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "HINKUBN1"
        ObjCol.DataPropertyName = "HINKUBN1"
        ObjCol.HeaderText = gudtItemNM(13)
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ObjCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ObjCol.Width = 75
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        '品番区分２
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "HINKUBN2"
        ObjCol.DataPropertyName = "HINKUBN2"
        ObjCol.HeaderText = gudtItemNM(14)
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ObjCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ObjCol.Width = 75
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        'ラベル種別
        ObjCol = Nothing : ObjCol = New System.Windows.Forms.DataGridViewTextBoxColumn
        ObjCol.Name = "LABELNO"
        ObjCol.DataPropertyName = "LABELNO"
        ObjCol.HeaderText = gudtItemNM(15)
        ObjCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ObjCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ObjCol.Width = 75
        dgvBody.Columns.Insert(i, ObjCol) : ObjCol = Nothing
        i = i + 1

        ' Marks the columns as built so fcGet_Exec skips this on later fetches.
        blnDataGrid_set = True

    End Sub
#End Region

#Region "データグリッドビュー各種イベント"
    'データグリッドダブルクリックで選択処理
    Private Sub dgvbody_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvBody.CellDoubleClick
        ' A double-click on any cell picks the current row.
        Call subOutData_Set()
    End Sub

    'データグリッドのエンターで選択処理
    Private Sub dgvbody_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvBody.KeyDown
        ' Enter in the grid picks the current row as well.
        If e.KeyCode = Keys.Enter Then
            Call subOutData_Set()
        End If
    End Sub

    'グリッドの選択-select ボタン選択
    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call subOutData_Set()
    End Sub
#End Region
    ''' <summary>
    ''' Only a click in column 0, the brand code, picks the row.
    ''' </summary>
    Private Sub dgvbody_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvBody.CellContentClick
        If e.ColumnIndex = 0 Then
            Call subOutData_Set()
        End If
    End Sub

    '選択されたアイテムの情報を保持する
    Private Sub subOutData_Set()

        '品番マスタとリンクする項目を設定する
        mintOutMAKER = dgvBody.CurrentRow.Cells("MAKER").Value
        ' The brand cell is converted to Integer and the product number cell to text; both come
        ' from whichever row is current.
        mstrOutHINBAN = dgvBody.CurrentRow.Cells("HINBAN").Value.ToString

        ' Only select mode closes the form with the flag set; in mode 0 the values are stored and
        ' the form stays open.
        If mintMode = 1 Then
            mblnOutFlag = True
            Me.Close()
        End If

    End Sub
#Region "季節名・アイテム区分名・人員部数NM ・メーカーNM・科目NM・科目内訳NM取得"
    ''' <summary>
    ''' Looks up a name through gobjSNAME using the company from settings, main key 3 and the given
    ''' sub code, hands the name back through strNM and returns the check result.
    ''' </summary>
    Private Function fncKISETU_GetNM(ByVal lngSUB As Long, ByRef strNM As String) As Boolean
        With gobjSNAME
            .mintKaisya = gintIni会社
            .mlngSub = lngSUB
            .mintMain = 3
            .fncSname_Check()
            strNM = .mstrSname_Name
            Return .fncSname_Check()
        End With
    End Function

    'ブランド一覧取得
    Private Sub subMakerNM()
        ' Prepares a CD and CDNM table only while gdtbMAKER has no columns, then replaces it with
        ' gobjMAKER's table when the load succeeds; on failure the prepared table stays as the
        ' combo source.
        Dim dtcKey(0) As System.Data.DataColumn
        If gdtbMAKER.Columns.Count = 0 Then
            dtcKey(0) = gdtbMAKER.Columns.Add("CD", GetType(Integer))
            gdtbMAKER.PrimaryKey = dtcKey
            gdtbMAKER.Columns.Add("CDNM", GetType(String))
        End If
        gobjMAKER.mintKaisya = gintIni会社
        ' Clearing first means a reload does not add rows to the ones already held.
        gobjMAKER.mDBTable.Clear()
        If gobjMAKER.fncSQL_DataTable_DataGridIndex_Get(gobjMAKER.mDBTable) Then
            gdtbMAKER = gobjMAKER.mDBTable
        End If
    End Sub

    '品番一覧取得
    Private Sub subHinbanNM()
        ' Same pattern as subMakerNM for the product list, using gobjHINBAN.
        Dim dtcKey(0) As System.Data.DataColumn
        If gdtbHINBAN.Columns.Count = 0 Then
            dtcKey(0) = gdtbHINBAN.Columns.Add("CD", GetType(Integer))
            gdtbHINBAN.PrimaryKey = dtcKey
            gdtbHINBAN.Columns.Add("CDNM", GetType(String))
        End If
        gobjHINBAN.mintKAISYA = gintIni会社
        If gobjHINBAN.fncSQLHINBANout_cobDataSource(gobjHINBAN.mDBTable) Then
            gdtbHINBAN = gobjHINBAN.mDBTable
        End If
    End Sub

    '初期のコンボボックス
    Public Sub subSETcob1()
        ' Both brand combos use the same brand table and show its CDNM column; the selection
        ' handlers read rows by list index.
        cboinPnl1_F.DataSource = gdtbMAKER
        cboinPnl1_T.DataSource = gdtbMAKER
        cboinPnl1_F.DisplayMember = "CDNM"
        cboinPnl1_T.DisplayMember = "CDNM"
    End Sub

    '検索対象（品番区分2）コンボボックス選択処理
    Public Sub subSETcob2()
        cboinPnl2_F.DataSource = gdtbHINBAN
        cboinPnl2_T.DataSource = gdtbHINBAN
        cboinPnl2_F.DisplayMember = "SUBNM"
        cboinPnl2_T.DisplayMember = "SUBNM"
    End Sub


    ''' <summary>
    ''' Looks up the brand name for the company in the settings and the given code, and hands it
    ''' back through strNM.
    ''' </summary>
    Private Function fncMaker_GetNM(ByVal intCD As Integer, ByRef strNM As String) As Boolean
        With gobjMAKER
            .mintKaisya = gintIni会社
            .mintCd = intCD
            .fncMaker_Check()
            strNM = gobjMAKER.mstrMaker_Name
        End With
    End Function

    ''' <summary>
    ''' Looks up a product name by company, brand and product number, and hands it back through
    ''' strNM.
    ''' </summary>
    Private Function fncHINBAN_GetNM(ByVal intCD As Integer, ByVal strHINBAN As String, ByRef strNM As String) As Boolean
        With gobjHINBAN
            .mintKAISYA = gintIni会社
            .mintMAKER = intCD
            .mstrHINBAN = strHINBAN
            .Fnc品番_Check()
            strNM = .mstrHINBAN_NM

        End With
    End Function

#End Region

#Region "品番区分1：Fancy製品区分コンボボックス選択処理"
    '「ブランド」選択処理
    Private Sub cboinPnl1_F_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboinPnl1_F.SelectionChangeCommitted
        ' The list index is used as the row index of gdtbMAKER, which holds while the combo shows
        ' the table's rows in order; the CD and NM columns must exist in the table that gobjMAKER
        ' returned.
        Dim Dbr As System.Data.DataRow = gdtbMAKER.Rows(cboinPnl1_F.SelectedIndex)

        txtinPnl1_F.Text = Dbr("CD")
        lblinPnl1_F.Text = Dbr("NM").ToString
        txtinPnl1_T.Focus()
    End Sub

    'ドロップダウン時の描画処理
    Private Sub cboinPnl1_F_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboinPnl1_F.DropDown
        ' Widens the combo to the left as far as the text box's left edge while keeping its right
        ' edge. Example: text box left 10, combo left 110, width 20 gives left 10 and width 120,
        ' with the right edge still at 130.
        Me.intSaveSize = cboinPnl1_F.Width      'ComboBoxの表示時のサイズを退避
        Me.intSaveLeft = cboinPnl1_F.Left       'ComboBoxの表示時の位置(Left)を退避
        With cboinPnl1_F
            .SetBounds(txtinPnl1_F.Left, .Top, Me.intSaveLeft - txtinPnl1_F.Left + .Size.Width, .Height)
            .MaxDropDownItems = 10              'ｺﾝﾎﾞﾎﾞｯｸｽの最大数
        End With
    End Sub

    'ドロップダウン時の描画処理
    Private Sub cboinPnl1_F_DropDownClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboinPnl1_F.DropDownClosed
        With cboinPnl1_F
            ' Puts back the position and width saved by DropDown.
            .SetBounds(Me.intSaveLeft, .Top, Me.intSaveSize, .Height)
            .Refresh()
        End With
        ' Moves focus to the control after the From box in tab order.
        Call SelectNextControl(txtinPnl1_F, True, True, True, True)

    End Sub

    '「品番区分1：Fancy製品区分」キー入力時イベント
    Private Sub txtinPnl1_F_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtinPnl1_F.LostFocus
        Dim strNM As String = Nothing

        ' Val gives 0 for empty or non-numeric text, so the name lookup then runs for code 0.
        fncMaker_GetNM(Val(txtinPnl1_F.Text), strNM)
        txtinPnl1_F.Text = txtinPnl1_F.Text
        lblinPnl1_F.Text = strNM

    End Sub
#End Region


#Region "品番区分1：Ｔｏ製品区分 コンボボックス選択処理"

    '「品番区分1：Ｔｏ製品区分」選択処理
    Private Sub cboinPnl1_T_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboinPnl1_T.SelectionChangeCommitted
        Dim Dbr As System.Data.DataRow = gdtbMAKER.Rows(cboinPnl1_T.SelectedIndex)
        txtinPnl1_T.Text = Dbr("CD")
        lblinPnl1_T.Text = Dbr("NM").ToString
    End Sub

    '「品番区分1：Ｔｏ製品区分」選択処理
    Private Sub cboinPnl1_T_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboinPnl1_T.DropDown
        Me.intSaveSize = cboinPnl1_T.Width      'ComboBoxの表示時のサイズを退避
        Me.intSaveLeft = cboinPnl1_T.Left       'ComboBoxの表示時の位置(Left)を退避
        With cboinPnl1_T
            .SetBounds(txtinPnl1_T.Left, .Top, Me.intSaveLeft - txtinPnl1_T.Left + .Size.Width, .Height)
            .MaxDropDownItems = 10              'ｺﾝﾎﾞﾎﾞｯｸｽの最大数
        End With
    End Sub

    'ドロップダウン時の描画処理
    Private Sub cboinPnl1_T_DropDownClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboinPnl1_T.DropDownClosed
        With cboinPnl1_T
            .SetBounds(Me.intSaveLeft, .Top, Me.intSaveSize, .Height)
            .Refresh()
        End With
        Call SelectNextControl(txtinPnl1_T, True, True, True, True)
    End Sub

    '「品番区分1：Ｔｏ製品区分」キー入力時イベント
    Private Sub txtinPnl1_T_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtinPnl1_T.LostFocus
        Dim strNM As String = Nothing
        Dim [iF] As Integer
        Dim iT As Integer

        ' The name for the To code is looked up first; after that the two codes are compared.
        fncMaker_GetNM(Val(txtinPnl1_T.Text), strNM)
        txtinPnl1_T.Text = txtinPnl1_T.Text
        lblinPnl1_T.Text = strNM

        [iF] = Val(txtinPnl1_F.Text)
        iT = Val(txtinPnl1_T.Text)
        ' Example: From 20 and To 5 show the stored message, but the values are kept and a search
        ' can still run with them.
        If [iF] > iT Then
            '「入力誤り（大小関係）「From」「To」間で大小関係に誤りがあります。
            If gobjCommDB.FncGET_MSG(16, 16) Then
                MsgBox(gobjCommDB.mstrMsg_1)

            End If
        End If
    End Sub

#End Region

#Region "品番区分2：Fancy製品区分 コンボボックス選択処理"

    Private Sub cboinPnl2_F_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboinPnl2_F.SelectionChangeCommitted
        ' The second range reads the SUB and NM columns of gdtbHINBAN by list index.
        Dim Dbr As System.Data.DataRow = gdtbHINBAN.Rows(cboinPnl2_F.SelectedIndex)

        '品番区分１選択時の処理
        txtinPnl2_F.Text = Dbr("SUB")
        lblinPnl2_F.Text = Dbr("NM").ToString
        txtinPnl2_T.Focus()
    End Sub

    Private Sub cboinPnl2_F_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboinPnl2_F.DropDown
        Me.intSaveSize = cboinPnl2_F.Width      'ComboBoxの表示時のサイズを退避
        Me.intSaveLeft = cboinPnl2_F.Left       'ComboBoxの表示時の位置(Left)を退避
        With cboinPnl2_F
            .SetBounds(txtinPnl2_F.Left, .Top, Me.intSaveLeft - txtinPnl2_F.Left + .Size.Width, .Height)
            .MaxDropDownItems = 10              'ｺﾝﾎﾞﾎﾞｯｸｽの最大数
        End With
    End Sub

    'ドロップダウン時の描画処理
    Private Sub cboinPnl2_F_DropDownClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboinPnl2_F.DropDownClosed
        With cboinPnl2_F
            .SetBounds(Me.intSaveLeft, .Top, Me.intSaveSize, .Height)
            .Refresh()
        End With
        Call SelectNextControl(txtinPnl2_F, True, True, True, True)

    End Sub

    Private Sub txtinPnl2_F_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtinPnl2_F.LostFocus
        Dim strNM As String = Nothing

        ' Uses the brand From box as the brand key; CInt needs that box to hold a number.
        fncHINBAN_GetNM(CInt(txtinPnl1_F.Text), txtinPnl2_F.Text, strNM)
        txtinPnl2_F.Text = txtinPnl2_F.Text
        lblinPnl2_F.Text = strNM
    End Sub
#End Region


#Region "品番区分2：Ｔｏ製品区分 コンボボックス選択処理"
    Private Sub cboinPnl2_T_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboinPnl2_T.SelectionChangeCommitted
        Dim Dbr As System.Data.DataRow = gdtbHINBAN.Rows(cboinPnl2_T.SelectedIndex)

        txtinPnl2_T.Text = Dbr("SUB")
        lblinPnl2_T.Text = Dbr("NM").ToString
    End Sub

    Private Sub cboinPnl2_T_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboinPnl2_T.DropDown
        Me.intSaveSize = cboinPnl2_T.Width      'ComboBoxの表示時のサイズを退避
        Me.intSaveLeft = cboinPnl2_T.Left       'ComboBoxの表示時の位置(Left)を退避
        With cboinPnl2_T
            .SetBounds(txtinPnl2_T.Left, .Top, Me.intSaveLeft - txtinPnl2_T.Left + .Size.Width, .Height)
            .MaxDropDownItems = 10              'ｺﾝﾎﾞﾎﾞｯｸｽの最大数
        End With
    End Sub

    Private Sub cboinPnl2_T_DropDownClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboinPnl2_T.DropDownClosed
        With cboinPnl2_T
            .SetBounds(Me.intSaveLeft, .Top, Me.intSaveSize, .Height)
            .Refresh()
        End With
        Call SelectNextControl(txtinPnl2_T, True, True, True, True)

    End Sub

    Private Sub txtinPnl2_T_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtinPnl2_T.LostFocus
        Dim strNM As String = Nothing
        Dim [iF] As Integer
        Dim iT As Integer

        fncHINBAN_GetNM(CInt(txtinPnl2_F.Text), strNM, strNM)
        txtinPnl2_T.Text = txtinPnl2_T.Text
        lblinPnl2_T.Text = strNM
        ' Same From and To order check as the brand range; CType needs both boxes to hold numbers.
        [iF] = CType(txtinPnl2_F.Text, Integer)
        iT = CType(txtinPnl2_T.Text, Integer)
        If [iF] > iT Then
            '「入力誤り（大小関係）「From」「To」間で大小関係に誤りがあります。
            If gobjCommDB.FncGET_MSG(16, 16) Then
                MsgBox(gobjCommDB.mstrMsg_1)
            End If
        End If
    End Sub
#End Region


#Region "ＣＳＶ書き出し処理"
    ''' <summary>
    ''' Sets the save-dialog fields on gobjCommDB, starting in the last folder used when
    ''' gintIniCSV_WRITE_Last is 1 and in the default folder otherwise, then reads the status: 0
    ''' means a file was chosen, 1 cancelled and 2 not a CSV file.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intpo As Integer
        With gobjCommDB
            .mstrCSV_Write_Title = "品番マスタＣＳＶ書出し"
            If gintIniCSV_WRITE_Last = 1 Then
                '書込み Path が選択されていた時の 最終位置
                .mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
            Else
                '書込み Path の 初期位置
                .mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
            End If
            .mstrCSV_Write_Name = "品番(MF).csv"
            .mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV" : .mstrCSV_Write_Filter_Chk = ".CSV"
            .pfcCSV_Write_Main()
            intpo = .mintCSV_Write_Status
        End With

        If intpo = 0 Then
            '表示します。
            CntFP.mcntFPstrMsg = "ＣＳＶ書出し中です。" : CntFP.cntsubFP_Disp(5)
            ' The title line and header row go first; the rows are written only if both succeed.
            If fncCSV_Write_Head() = True Then
                If fncCSV_Write_Item() = True Then
                    gobjCommDB.psbログ出力(mstrPGMID & ",品番(MF)csv出力 ,担当者 : " & glngIni担当者)
                    CntFP.mcntFPstrMsg = "ＣＳＶ書出し終了しました。" : CntFP.cntsubFP_Disp(5)

                    ' Saving the folder here lets FormClosed write it back into the settings as
                    ' the last CSV folder.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
        ElseIf intpo = 1 Then
            MsgBox("ＣＳＶ書込み　キャンセル　されました。 ", , "キャンセル")
        ElseIf intpo = 2 Then
            MsgBox("ＣＳＶ書込み　ＣＳＶではありません。 ", , "キャンセル")
        Else
            MsgBox("ＣＳＶ書込み　エラーが検出されました。 ", , "キャンセル")
        End If

    End Sub
    ''' <summary>
    ''' The first write passes False and every later write passes True.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strPrintData As String = "品番マスタ" & vbCrLf '書込むデータ
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strPrintData) Then
            '項目名タイトル書込み
            If fncCSV_Write_Title() Then
                Return True
            Else
                Return False
            End If
        Else
            MsgBox("ＣＳＶ書込みでエラーが発生しました")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Fifteen names in grid order; with the defaults the second is ブランド followed by 名称, giving
    ''' ブランド名称.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strPrintData As String = ""
        strPrintData &= gudtItemNM(2)
        strPrintData &= "," & gudtItemNM(2) & "名称"
        strPrintData &= "," & gudtItemNM(3)
        strPrintData &= "," & gudtItemNM(4)
        strPrintData &= "," & gudtItemNM(5)
        strPrintData &= "," & gudtItemNM(6)
        strPrintData &= "," & gudtItemNM(7)
        strPrintData &= "," & gudtItemNM(8)
        strPrintData &= "," & gudtItemNM(9)
        strPrintData &= "," & gudtItemNM(10)
        strPrintData &= "," & gudtItemNM(11)
        strPrintData &= "," & gudtItemNM(12)
        strPrintData &= "," & gudtItemNM(13)
        strPrintData &= "," & gudtItemNM(14)
        strPrintData &= "," & gudtItemNM(15)

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strPrintData) Then
            Return True
        Else
            MsgBox("ＣＳＶ書込みでエラーが発生しました")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes every column of gDBTable in row order, each value followed by a comma, so each line
    ''' ends with a trailing comma; rows leave in query order, not in any order set by clicking grid
    ''' headers. The progress total is the row count and the counter goes up by one per row.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim intCol As Integer = gDBTable.Columns.Count  '列の数
        Dim intColLP As Integer
        Dim intRec As Integer = 0
        CntFP.mcntFPintPbar(0) = gDBTable.Rows.Count
        CntFP.mcntFPintPbar(1) = intRec
        Dim strPrintData As String
        ' The result starts as True, and the first failed write returns False and stops the loop.
        fncCSV_Write_Item = True
        For Each drOUT As System.Data.DataRow In gDBTable.Rows
            intRec = intRec + 1
            gcntFP.mcntFPintPbar(1) = intRec
            gcntFP.cntsubFP_Disp(6)
            strPrintData = ""
            For intColLP = 0 To intCol - 1
                strPrintData = strPrintData & drOUT(intColLP).ToString & ","
            Next
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strPrintData) Then

            Else
                MsgBox("ＣＳＶ書込みでエラーが発生しました")
                Return False
            End If
        Next
    End Function

#End Region

#Region "ＰＤＦ書き出し処理"
    ''' <summary>
    ''' Reuses the CSV save dialog with a PDF filter and the PDF folder from settings; it returns
    ''' the dialog status, shows a message for any non-zero status and does not record the chosen
    ''' folder.
    ''' </summary>
    Private Function fncPDFFile_Out() As Integer
        Dim intpo As Integer
        With gobjCommDB
            .mstrCSV_Write_Title = "品番マスタＰＤＦ書出し"
            .mstrCSV_Write_Path = gstrIniPDF_PATH
            .mstrCSV_Write_Name = "品番(MF).PDF"
            .mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF" : .mstrCSV_Write_Filter_Chk = ".PDF"
            .pfcCSV_Write_Main()
            intpo = .mintCSV_Write_Status
        End With

        If intpo <> 0 Then
            If intpo = 1 Then
                MsgBox("ＰＤＦ書込み　キャンセル　されました。 ", , "キャンセル")
            ElseIf intpo = 2 Then
                MsgBox("ＰＤＦ書込み　ＰＤＦではありません。 ", , "キャンセル")
            Else
                MsgBox("ＰＤＦ書込み　エラーが検出されました。 ", , "キャンセル")
            End If
        End If
        Return intpo
    End Function
#End Region
End Class
