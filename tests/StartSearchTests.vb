''' <summary>
''' 起動、検索、ブランド範囲、中止、終了
''' </summary>
Public Class StartSearchTests
    Implements IDisposable

    Private mfrm As mFrmHINBAN_OUT

    Public Sub New()
        psbSetup()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mfrm IsNot Nothing AndAlso Not mfrm.IsDisposed Then mfrm.Dispose()
    End Sub

    Private Function fncRows() As List(Of String)
        Return (From r As DataGridViewRow In mfrm.dgvBody.Rows Where Not r.IsNewRow Select CStr(r.Cells("MAKER").Value & ":" & r.Cells("HINBAN").Value)).ToList()
    End Function

    Private Sub psbSearch(ByVal blnCode As Boolean, ByVal blnPrefix As Boolean, ByVal strText As String)
        mfrm.rdbCd.Checked = blnCode : mfrm.rdbNm.Checked = Not blnCode
        mfrm.rdbFront.Checked = blnPrefix : mfrm.rdbPart.Checked = Not blnPrefix
        mfrm.NnsTxtSearch.Text = strText
        psbKey(mfrm, 11)
    End Sub

    <Fact>
    Public Sub Start_ShowsTitleBrandsKeysAndEveryProductOfTheCompany()
        mfrm = fncOpen()
        Assert.Equal("品番マスタ　出力処理", mfrm.lblTITLE.Text)
        Assert.Equal("0", mfrm.txtinPnl1_F.Text)
        Assert.Equal("999999999", mfrm.txtinPnl1_T.Text)
        Assert.Equal(4, mfrm.cboinPnl1_F.Items.Count)
        Assert.Equal(4, mfrm.cboinPnl1_T.Items.Count)
        With mfrm.CntFP
            Dim lstKeys = Enumerable.Range(1, 12).Where(Function(n) .mcntFPintF_FUNC(n)).Select(Function(n) .mcntFPstrL_NAME(n) & .mcntFPstrB_NAME(n)).ToList()
            Assert.Equal({"F1終了", "F3中止", "F5表示", "F6即印字", "F7ＰＤＦ", "F8ＣＳＶ", "F11検索"}, lstKeys)
        End With
        Assert.Equal({"1:A1001", "1:A1002", "1:B2001", "2:M0100", "2:XA100", "3:H3001"}, fncRows())
        Assert.Equal("ブランド*", mfrm.dgvBody.Columns(0).HeaderText)
        Assert.Equal("ラベル種別", mfrm.dgvBody.Columns(14).HeaderText)
    End Sub

    <Fact>
    Public Sub Search_CodeOrName_PrefixOrPartial()
        mfrm = fncOpen()
        psbSearch(True, True, "A1")
        Assert.Equal({"1:A1001", "1:A1002"}, fncRows())
        psbSearch(True, False, "A1")
        Assert.Equal({"1:A1001", "1:A1002", "2:XA100"}, fncRows())
        psbSearch(False, True, "シャツ")
        Assert.Equal({"2:XA100"}, fncRows())
        psbSearch(False, False, "シャツ")
        Assert.Equal({"1:A1001", "1:A1002", "2:XA100"}, fncRows())
    End Sub

    <Fact>
    Public Sub Search_NoHit_ShowsMessage()
        mfrm = fncOpen()
        Dim lstMsg = fncModal(Sub() psbSearch(True, True, "QQQ"))
        Assert.Equal({"対象データは見つかりませんでした"}, lstMsg)
    End Sub

    <Fact>
    Public Sub Search_ThousandRowsOrMore_WarnsAndNoResets()
        psbSetup(994)
        Dim lstMsg = fncModal(Sub() mfrm = fncOpen(), DialogResult.No)
        Assert.Contains("１０００行を超えました", lstMsg.Single())
        Assert.False(mfrm.dgvBody.Visible)
    End Sub

    <Fact>
    Public Sub Search_HonoursBothBoxesAfterASingleBrandSearchAndAfterCancel()
        mfrm = fncOpen()
        mfrm.txtinPnl1_F.Text = "2" : mfrm.txtinPnl1_T.Text = "2"
        psbKey(mfrm, 11)
        Assert.Equal({"2:M0100", "2:XA100"}, fncRows())
        mfrm.txtinPnl1_F.Text = "1" : mfrm.txtinPnl1_T.Text = "2"
        psbKey(mfrm, 11)
        Assert.Equal({"1:A1001", "1:A1002", "1:B2001", "2:M0100", "2:XA100"}, fncRows())
        psbKey(mfrm, 3)
        psbKey(mfrm, 11)
        Assert.Equal(6, fncRows().Count)
    End Sub

    <Fact>
    Public Sub BrandBoxes_CodeGivesName_ComboFillsCode_FromOverToShowsMessage16()
        mfrm = fncOpen()
        mfrm.txtinPnl1_F.Text = "2"
        psbRaise(mfrm.txtinPnl1_F, "OnLostFocus")
        Assert.Equal("みなと", mfrm.lblinPnl1_F.Text)
        mfrm.cboinPnl1_T.SelectedIndex = 0
        psbRaise(mfrm.cboinPnl1_T, "OnSelectionChangeCommitted")
        Assert.Equal("1", mfrm.txtinPnl1_T.Text)
        Assert.Equal("さくら", mfrm.lblinPnl1_T.Text)
        Dim lstMsg = fncModal(Sub() psbRaise(mfrm.txtinPnl1_T, "OnLostFocus"))
        Assert.Equal({"入力誤り（大小関係）「From」「To」間で大小関係に誤りがあります。"}, lstMsg)
        '空にしたボックスは 0 として扱い、落ちない
        mfrm.txtinPnl1_F.Text = ""
        psbRaise(mfrm.txtinPnl1_F, "OnLostFocus")
        Assert.Equal("", mfrm.lblinPnl1_F.Text)
        mfrm.txtinPnl1_T.Text = ""
        psbRaise(mfrm.txtinPnl1_T, "OnLostFocus")
        Assert.Equal("", mfrm.lblinPnl1_T.Text)
        mfrm.txtinPnl1_T.Text = "1"
        psbKey(mfrm, 11)
        Assert.Equal({"1:A1001", "1:A1002", "1:B2001"}, fncRows())
    End Sub

    <Fact>
    Public Sub Cancel_PutsTheScreenBack()
        mfrm = fncOpen()
        mfrm.txtinPnl1_F.Text = "2" : mfrm.NnsTxtSearch.Text = "A"
        psbKey(mfrm, 3)
        Assert.False(mfrm.dgvBody.Visible)
        Assert.Equal("", mfrm.NnsTxtSearch.Text)
        Assert.Equal("0", mfrm.txtinPnl1_F.Text)
        Assert.Equal("999999999", mfrm.txtinPnl1_T.Text)
    End Sub

    <Fact>
    Public Sub Exit_ClosesAndWritesTheSettingsBack()
        mfrm = fncOpen()
        gstrIniCSV_WRITE_PATHLast = "/tmp/last"
        psbKey(mfrm, 12)
        Assert.True(mfrm.Visible)
        psbKey(mfrm, 1)
        Assert.True(mfrm.IsDisposed)
        Assert.False(mfrm.mblnOutFlag)
        Assert.Equal("00042", fncSetting("Xml担当者"))
        Assert.Equal("1", fncSetting("Xml担当Level"))
        Assert.Equal("/tmp/last", fncSetting("XmlCSV_WRITE_PATHLast"))
        Assert.Equal(ConnectionState.Closed, gobjCommDB.mcnnMate.State)
    End Sub

    <Fact>
    Public Sub CommonClass_FailsWithoutSettingsOrDatabase()
        Dim objComm As New clsCommDB With {.mstrPATH = gstrTestDir}
        Assert.False(objComm.pfc共通開始(Nothing))
        objComm.Xml初期設定.Xmlオラクル = "Data Source=" & Path.Combine(gstrTestDir, "none.db")
        Assert.False(objComm.pfcDBOpen())
    End Sub

    <Fact>
    Public Sub NumericBox_DigitsOnlyAndShiftJisByteLimit()
        mfrm = fncOpen()
        Dim fncTyped = Function(txt As NnsTextBox.NnsTextBox, chr As Char) As Boolean
                           Dim e As New KeyPressEventArgs(chr)
                           psbRaise(txt, "OnKeyPress", e)
                           Return Not e.Handled
                       End Function
        mfrm.txtinPnl1_F.Text = "" : mfrm.txtinPnl1_F.SelectionStart = 0
        Assert.True(fncTyped(mfrm.txtinPnl1_F, "7"c))
        Assert.False(fncTyped(mfrm.txtinPnl1_F, "A"c))
        Assert.False(fncTyped(mfrm.txtinPnl1_F, "-"c))
        mfrm.NnsTxtSearch.Text = "あいうえおかきくけ" : mfrm.NnsTxtSearch.SelectionStart = 9
        Assert.True(fncTyped(mfrm.NnsTxtSearch, "こ"c))
        mfrm.NnsTxtSearch.Text = "あいうえおかきくけこ" : mfrm.NnsTxtSearch.SelectionStart = 10
        Assert.False(fncTyped(mfrm.NnsTxtSearch, "A"c))
    End Sub
End Class
