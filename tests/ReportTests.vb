Imports DataDynamics.ActiveReports

''' <summary>
''' F5 表示、F6 即印字：帳票のページ、行、見出し、網掛け、ブックマーク、印字
''' </summary>
Public Class ReportTests
    Implements IDisposable

    Private mfrm As mFrmHINBAN_OUT

    Public Sub New()
        '品番 56 行（１ページ 27 行で３ページ）
        psbSetup(50)
        mfrm = fncOpen()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mfrm.IsDisposed Then mfrm.Dispose()
    End Sub

    Private Shared Function fncTexts(ByVal objPage As Page) As List(Of String)
        Return objPage.Items.Where(Function(i) i.Kind = 1).Select(Function(i) i.Text).ToList()
    End Function

    <Fact>
    Public Sub Preview_ShowsPagesRowsHeadingsShadingAndBookmarks()
        Dim doc As Document = Nothing
        Dim tvw As TreeView = Nothing
        Dim intSEQ As Integer = gobjCommDB.mintPrintSEQ_999
        Dim lstMsg = fncModal(Sub() psbKey(mfrm, 5), actReport:=Sub(f)
                                                                 doc = f.vwrRpt.Document
                                                                 tvw = f.vwrRpt.tvwBookmark
                                                             End Sub)
        Assert.Equal({"品番マスタ　出力処理"}, lstMsg)
        Assert.Equal(3, doc.Pages.Count)
        Dim lstPage1 = fncTexts(doc.Pages(0))
        Assert.Equal("<< 品番マスタ 一覧表  >> ", lstPage1(0))
        Assert.StartsWith("印字日時 : " & Format(Now, "yyyy年MM月dd日"), lstPage1(1))
        Assert.Equal({gstrPGMID, gstrVER, CStr(intSEQ + 1), "1", "3"}, lstPage1.Skip(5).Take(5))
        Assert.Equal({"ブランド", "ブランド名称", "品番", "品番名称", "季節"}, lstPage1.Skip(12).Take(5))
        '１行目（ヘッダの 27 項目の後）はグリッドの１行目、２行目は WhiteSmoke の網掛け
        Assert.Equal({"1", "さくら", "A1001", "綿シャツ", "1", "10", "1", "2", "3", "4", "5", "6", "7", "8", "9"}, lstPage1.Skip(27).Take(15))
        Dim lstFill = doc.Pages(0).Items.Where(Function(i) i.Kind = 0).ToList()
        Assert.Equal(13, lstFill.Count)
        Assert.True(lstFill.All(Function(i) i.Color = Drawing.Color.WhiteSmoke))
        Assert.Equal(27 + 15 * 2, fncTexts(doc.Pages(2)).Count)
        Assert.Equal("Z00050", fncTexts(doc.Pages(2)).Last(Function(t) t.StartsWith("Z")))
        Assert.Equal({"(1)さくら", "(2)みなと", "(3)ひかり", "(9)大量"}, tvw.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.Equal("(A1002)麻シャツ", tvw.Nodes(0).Nodes(1).Text)
        Assert.Equal(3, tvw.Nodes(3).Nodes(49).Tag)
    End Sub

    <Fact>
    Public Sub Preview_EmptyResult_GivesOneHeaderOnlyPage()
        mfrm.NnsTxtSearch.Text = "QQQ"
        fncModal(Sub() psbKey(mfrm, 11))
        Dim doc As Document = Nothing
        fncModal(Sub() psbKey(mfrm, 5), actReport:=Sub(f) doc = f.vwrRpt.Document)
        Assert.Equal(1, doc.Pages.Count)
        Assert.Equal(27, fncTexts(doc.Pages(0)).Count)
        Assert.Empty(doc.Bookmarks)
    End Sub

    <Fact>
    Public Sub QuickPrint_PrintsOnTheSettingsPrinterWithoutADialog()
        Dim strOut As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim lstBefore = If(Directory.Exists(strOut), Directory.GetFiles(strOut).ToList(), New List(Of String))
        gstrIniプリンター = "PDF"
        Dim lstMsg = fncModal(Sub() psbKey(mfrm, 6))
        Assert.Empty(lstMsg)
        Assert.Equal(56, mfrm.CntFP.mcntFPintPbar(1) + 1)
        Dim strNew As String = Nothing
        For intLP As Integer = 1 To 120
            strNew = If(Directory.Exists(strOut), Directory.GetFiles(strOut).Except(lstBefore).FirstOrDefault(), Nothing)
            If strNew IsNot Nothing Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(strNew)
        '２頁目も横長の用紙に正立して印字され、右端の列まで出ていること
        Dim strPng As String = Path.Combine(Path.GetTempPath(), "hinban_page2")
        File.Delete(strPng & ".png")
        For intLP As Integer = 1 To 20
            Threading.Thread.Sleep(500)
            Using prc As Process = Process.Start("pdftoppm", "-f 2 -l 2 -r 50 -singlefile -png """ & strNew & """ " & strPng)
                prc.WaitForExit()
                If prc.ExitCode = 0 AndAlso File.Exists(strPng & ".png") Then Exit For
            End Using
        Next
        Using bmp As New Drawing.Bitmap(strPng & ".png")
            Assert.True(bmp.Width > bmp.Height)
            Dim blnRight As Boolean = False
            For intX As Integer = CInt(bmp.Width * 0.86) To CInt(bmp.Width * 0.93)
                For intY As Integer = 0 To bmp.Height - 1
                    If bmp.GetPixel(intX, intY).GetBrightness() < 0.6 Then blnRight = True
                Next
            Next
            Assert.True(blnRight)
        End Using
    End Sub
End Class
