''' <summary>
''' 呼出し元からの品番選択
''' </summary>
Public Class PickerTests

    Public Sub New()
        psbSetup()
    End Sub

    '呼出し元と同じく In 項目を設定して ShowDialog し、表示されたら act を行う
    Private Shared Function fncPick(ByVal lngBrand As Long, ByVal act As Action(Of mFrmHINBAN_OUT)) As mFrmHINBAN_OUT
        Dim frm As New mFrmHINBAN_OUT With {.mintInMode = 1, .mintInKaisya = 1, .mlngInCond1_From = lngBrand}
        Using tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, Sub()
                                     tmr.Stop()
                                     act(frm)
                                     '閉じなかった時もテストが止まらないように
                                     If Not frm.IsDisposed AndAlso frm.Visible Then frm.Close()
                                 End Sub
            tmr.Start()
            frm.ShowDialog()
        End Using
        Return frm
    End Function

    <Fact>
    Public Sub Picker_F12EnterDoubleClickOrBrandCell_ReturnsTheRowAndCloses()
        Dim lstSeen As New List(Of String)
        Dim acts As New List(Of Action(Of mFrmHINBAN_OUT)) From {
            Sub(f) psbKey(f, 12),
            Sub(f) psbRaise(f.dgvBody, "OnKeyDown", New KeyEventArgs(Keys.Enter)),
            Sub(f) psbRaise(f.dgvBody, "OnCellDoubleClick", New DataGridViewCellEventArgs(2, 1)),
            Sub(f) psbRaise(f.dgvBody, "OnCellContentClick", New DataGridViewCellEventArgs(0, 1))}
        For Each act In acts
            Dim frm = fncPick(0, Sub(f)
                                     lstSeen.Add(f.lblTITLE.Text & f.CntFP.mcntFPintF_FUNC(12))
                                     f.dgvBody.CurrentCell = f.dgvBody.Rows(1).Cells(0)
                                     act(f)
                                 End Sub)
            Assert.Equal("品番マスタ検索（　一覧表示　）True", lstSeen.Last())
            Assert.True(frm.mblnOutFlag)
            Assert.Equal(1, frm.mintOutMAKER)
            Assert.Equal("A1002", frm.mstrOutHINBAN)
            Assert.False(frm.Visible)
        Next
        Assert.False(fncPick(0, Sub(f) psbKey(f, 1)).mblnOutFlag)
    End Sub

    <Fact>
    Public Sub Picker_BrandHandedIn_IsLockedForEverySearch()
        Dim lstSeen As New List(Of String)
        Dim psbSeen = Sub(f As mFrmHINBAN_OUT) lstSeen.Add(String.Join(",", f.txtinPnl1_F.Text, f.txtinPnl1_F.Enabled, f.lblinPnl1_F.Text, f.txtinPnl1_T.Visible Or f.cboinPnl1_F.Visible Or f.cboinPnl1_T.Visible, _
                                                           String.Join("/", (From r As DataGridViewRow In f.dgvBody.Rows Where Not r.IsNewRow Select r.Cells("HINBAN").Value))))
        fncPick(2, Sub(f)
                       psbSeen(f)
                       f.NnsTxtSearch.Text = "M"
                       psbKey(f, 11)
                       psbSeen(f)
                       psbKey(f, 3)
                       fncModal(Sub() psbKey(f, 11))
                       psbSeen(f)
                       psbKey(f, 1)
                   End Sub)
        Assert.Equal({"2,False,みなと,False,M0100/XA100", "2,False,みなと,False,M0100", "2,False,みなと,False,M0100/XA100"}, lstSeen)
    End Sub
End Class
