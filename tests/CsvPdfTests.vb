''' <summary>
''' F7 ＰＤＦ、F8 ＣＳＶ：保存ダイアログ、書き出したファイル、ログ、覚えたフォルダ
''' </summary>
Public Class CsvPdfTests
    Implements IDisposable

    Private mfrm As mFrmHINBAN_OUT
    Private Shared ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    Public Sub New()
        psbSetup()
        mfrm = fncOpen()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mfrm.IsDisposed Then mfrm.Dispose()
    End Sub

    <Fact>
    Public Sub Csv_WritesHeadingTitlesRowsAndLog_AndTheFolderIsRememberedAcrossARestart()
        Dim strSub As String = Directory.CreateDirectory(Path.Combine(gstrTestDir, "csv")).FullName
        Dim strFile As String = Path.Combine(strSub, "out.csv")
        Dim lstMsg = fncModal(Sub() psbKey(mfrm, 8), strFile:=strFile)
        Assert.Equal({gstrTestDir & "|品番(MF).csv"}, lstMsg)
        Dim strLines = File.ReadAllLines(strFile, SJIS)
        Assert.Equal("品番マスタ", strLines(0))
        Assert.Equal("ブランド,ブランド名称,品番,品番名称,季節,アイテム区分,企画1,企画2,企画3,企画4,企画5,企画6,品番区分1,品番区分2,ラベル種別", strLines(2))
        Assert.Equal("1,さくら,A1001,綿シャツ,1,10,1,2,3,4,5,6,7,8,9,", strLines(3))
        Assert.Equal(3 + 6, strLines.Length)
        Assert.Equal("ＣＳＶ書出し終了しました。", mfrm.CntFP.mcntFPstrMsg)
        Dim strLog = File.ReadAllLines(Path.Combine(gstrTestDir, "HINBAN_Out.log"), SJIS)
        Assert.EndsWith(",品番(MF)csv出力 ,担当者 : 42", strLog.Single())
        '２回目は新しく書き始める
        fncModal(Sub() psbKey(mfrm, 8), strFile:=strFile)
        Assert.Equal(9, File.ReadAllLines(strFile, SJIS).Length)
        psbKey(mfrm, 1)
        Assert.Equal(strSub, fncSetting("XmlCSV_WRITE_PATHLast"))
        mfrm = fncOpen()
        lstMsg = fncModal(Sub() psbKey(mfrm, 8))
        Assert.Equal(strSub & "|品番(MF).csv", lstMsg(0))
    End Sub

    <Fact>
    Public Sub Csv_CancelOrNotCsv_ShowsMessageAndWritesNothing()
        Dim lstMsg = fncModal(Sub() psbKey(mfrm, 8))
        Assert.Equal("ＣＳＶ書込み　キャンセル　されました。 ", lstMsg(1))
        lstMsg = fncModal(Sub() psbKey(mfrm, 8), strFile:=Path.Combine(gstrTestDir, "out.txt"))
        Assert.Equal("ＣＳＶ書込み　ＣＳＶではありません。 ", lstMsg(1))
        Assert.False(File.Exists(Path.Combine(gstrTestDir, "out.txt")))
    End Sub

    <Fact>
    Public Sub Pdf_WritesTheReport_CancelOrNotPdfShowsMessage()
        Dim strFile As String = Path.Combine(gstrTestDir, "out.pdf")
        Dim lstMsg = fncModal(Sub() psbKey(mfrm, 7), strFile:=strFile)
        Assert.Equal({gstrTestDir & "|品番(MF).PDF"}, lstMsg)
        Dim strPdf As String = File.ReadAllText(strFile, Text.Encoding.ASCII)
        Assert.StartsWith("%PDF-1.4", strPdf)
        Assert.Contains("/Count 1 ", strPdf)
        lstMsg = fncModal(Sub() psbKey(mfrm, 7))
        Assert.Equal("ＰＤＦ書込み　キャンセル　されました。 ", lstMsg(1))
        lstMsg = fncModal(Sub() psbKey(mfrm, 7), strFile:=Path.Combine(gstrTestDir, "out.txt"))
        Assert.Equal("ＰＤＦ書込み　ＰＤＦではありません。 ", lstMsg(1))
        Assert.False(File.Exists(Path.Combine(gstrTestDir, "out.txt")))
    End Sub
End Class
