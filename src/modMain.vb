''' <summary>
''' 品番マスタ出力処理の共通変数と開始処理（Sub Main）
''' </summary>
Public Module modMain

    '共通オブジェクト
    Public gobjCommDB As New clsCommDB                          '共通クラス
    ''' <summary>
    ''' Created when the module is first used and shared by every form for the whole run.
    ''' </summary>
    Public gobjMAKER As New clsMAKER                            'ブランドクラス
    Public gobjHINBAN As New clsHINBAN                          '品番クラス
    Public gobjSNAME As New clsSNAME.mclsSNAME                  '名称クラス
    Public gDBTable As DataTable                                '最後に取得した一覧データ
    Public gudtItemNM(27) As String                             '項目名称
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public gcntFP As cntFkeyPanel86.cntFkeyPanel86              'ファンクションキーパネル
    ''' <summary>
    ''' mFrmRptPrint previews only for 1 and prints directly only for 2; every other value, not only
    ''' 3, takes the PDF path.
    ''' </summary>
    Public gintPrintType As Integer                             '1:設定画面 2:即実行画面 3:ＰＤＦ出力

    'プログラム情報
    Public gstrPGMID As String                                  'プログラムID
    Public gstrVER As String                                    'バージョン
    Public gstrTXT_head As String                               'タイトル
    Public gstrAPL_PATH As String                               '実行ファイルパス
    Public gintSTART_Date As Integer                            '開始日付(yyyymmdd)
    Public gintSTART_Time As Integer                            '開始時刻(hhmmss)
    Public blnDBOpen As Boolean                                 'オープンDBフラグ
    Public gdtbMAKER As New DataTable                           'ブランド一覧
    Public gdtbHINBAN As New DataTable                          '品番一覧

    'XML初期設定の写し
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    ''' <summary>
    ''' mFrmRptPrint sets the printer only when this differs from an empty string. In VB a Nothing
    ''' string equals "", so an unset value also prints to the default printer.
    ''' </summary>
    Public gstrIniプリンター As String
    Public gintIni合計検証 As Integer

    ''' <summary>
    ''' Visual styles are enabled before any form exists, since they apply only to controls created
    ''' afterwards; Application.Run then blocks until mFrmHINBAN_OUT closes.
    ''' </summary>
    Public Sub Main()
        gstrPGMID = "HINBAN_Out"
        gstrVER = "1.0.0"
        Application.EnableVisualStyles()
        Application.Run(New mFrmHINBAN_OUT)
    End Sub
End Module
