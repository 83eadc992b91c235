''' <summary>
''' Prints a row-by-row listing of the shared table gDBTable with ActiveReports. The constructor
''' loads the .rpx layout and binds each section control by its position. DataInitialize fills the
''' header captions from gudtItemNM, registers the unbound fields, sets the program ID, version,
''' sequence and print time, and sets the progress maximum. The engine then calls FetchData once per
''' record; it copies row mintI into the fields and advances until it signals EOF. Detail_Format
''' runs for each detail band; it adds a bookmark and shades every second band using its own counter
''' i.
''' </summary>
Public Class ReptHINBAN_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Row cursor into gDBTable. It starts at 0, and only FetchData advances it, one row per call.
    ''' </summary>
    Dim mintI As Integer
    ''' <summary>
    ''' Counts formatted detail bands. It starts at 1, so the first band counts as odd and is left
    ''' unshaded.
    ''' </summary>
    Dim i As Integer = 1
    Dim mintGyo As Integer
    Dim mintDataMax As Integer
    ''' <summary>
    ''' Taken from gDBTable.Rows.Count while the instance is being built, before New's body runs.
    ''' gDBTable must already be set and filled when the report is created, because rows added later
    ''' are past the EOF limit.
    ''' </summary>
    Dim mintDitailMax As Integer = gDBTable.Rows.Count
    Dim mintMaxPage As Integer
    Dim mintPage As Integer
    Dim mbln1LinePrint As Boolean
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private Line1 As DataDynamics.ActiveReports.Line
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl2NM As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private lbl14 As DataDynamics.ActiveReports.Label
    Private lbl15 As DataDynamics.ActiveReports.Label
    Private lblMAKER As DataDynamics.ActiveReports.Label
    Private lblMAKERNM As DataDynamics.ActiveReports.Label
    Private lblHINBAN As DataDynamics.ActiveReports.Label
    Private lblNM As DataDynamics.ActiveReports.Label
    Private lblKISETU As DataDynamics.ActiveReports.Label
    Private lblITEM As DataDynamics.ActiveReports.Label
    Private lblKIKAKCD1 As DataDynamics.ActiveReports.Label
    Private lblKIKAKCD2 As DataDynamics.ActiveReports.Label
    Private lblKIKAKCD3 As DataDynamics.ActiveReports.Label
    Private lblKIKAKCD4 As DataDynamics.ActiveReports.Label
    Private lblKIKAKCD5 As DataDynamics.ActiveReports.Label
    Private lblKIKAKCD6 As DataDynamics.ActiveReports.Label
    Private lblHINKUBN1 As DataDynamics.ActiveReports.Label
    Private lblHINKUBN2 As DataDynamics.ActiveReports.Label
    Private Label2 As DataDynamics.ActiveReports.Label

    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    Public Sub InitializeReport()
        ' The layout comes from an embedded resource found relative to this type. The resource
        ' name must match the embedded .rpx exactly, or nothing below can bind.
        LoadLayout(Me.GetType(), "frmHINBAN_Out.ReptHINBAN_Out.rpx")
        ' Section names must match the section names in the layout file.
        PageHeader = Me.Sections("PageHeader")
        Detail = Me.Sections("Detail")
        PageFooter = Me.Sections("PageFooter")
        ' Controls are taken by index in each section's Controls collection. Reordering or
        ' inserting controls in the layout shifts every index, and then a CType cast fails or
        ' binds the wrong control.
        txtHead = CType(PageHeader.Controls(0), DataDynamics.ActiveReports.TextBox)
        lblDATE = CType(PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Label1 = CType(PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Label3 = CType(PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Label4 = CType(PageHeader.Controls(4), DataDynamics.ActiveReports.Label)
        txtPGMID = CType(PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        txtVer = CType(PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        txtSEQ = CType(PageHeader.Controls(7), DataDynamics.ActiveReports.TextBox)
        txtPage = CType(PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        txtTotalPage = CType(PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Label5 = CType(PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Label6 = CType(PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        LineHead = CType(PageHeader.Controls(12), DataDynamics.ActiveReports.Line)
        Line1 = CType(PageHeader.Controls(13), DataDynamics.ActiveReports.Line)
        lbl2 = CType(PageHeader.Controls(14), DataDynamics.ActiveReports.Label)
        lbl2NM = CType(PageHeader.Controls(15), DataDynamics.ActiveReports.Label)
        lbl3 = CType(PageHeader.Controls(16), DataDynamics.ActiveReports.Label)
        lbl4 = CType(PageHeader.Controls(17), DataDynamics.ActiveReports.Label)
        lbl5 = CType(PageHeader.Controls(18), DataDynamics.ActiveReports.Label)
        lbl6 = CType(PageHeader.Controls(19), DataDynamics.ActiveReports.Label)
        lbl7 = CType(PageHeader.Controls(20), DataDynamics.ActiveReports.Label)
        lbl8 = CType(PageHeader.Controls(21), DataDynamics.ActiveReports.Label)
        lbl9 = CType(PageHeader.Controls(22), DataDynamics.ActiveReports.Label)
        lbl10 = CType(PageHeader.Controls(23), DataDynamics.ActiveReports.Label)
        lbl11 = CType(PageHeader.Controls(24), DataDynamics.ActiveReports.Label)
        lbl12 = CType(PageHeader.Controls(25), DataDynamics.ActiveReports.Label)
        lbl13 = CType(PageHeader.Controls(26), DataDynamics.ActiveReports.Label)
        lbl14 = CType(PageHeader.Controls(27), DataDynamics.ActiveReports.Label)
        lbl15 = CType(PageHeader.Controls(28), DataDynamics.ActiveReports.Label)

        ' The Detail controls are bound the same way, by position 0 to 14.
        lblMAKER = CType(Detail.Controls(0), DataDynamics.ActiveReports.Label)
        lblMAKERNM = CType(Detail.Controls(1), DataDynamics.ActiveReports.Label)
        lblHINBAN = CType(Detail.Controls(2), DataDynamics.ActiveReports.Label)
        lblNM = CType(Detail.Controls(3), DataDynamics.ActiveReports.Label)
        lblKISETU = CType(Detail.Controls(4), DataDynamics.ActiveReports.Label)
        lblITEM = CType(Detail.Controls(5), DataDynamics.ActiveReports.Label)
        lblKIKAKCD1 = CType(Detail.Controls(6), DataDynamics.ActiveReports.Label)
        lblKIKAKCD2 = CType(Detail.Controls(7), DataDynamics.ActiveReports.Label)
        lblKIKAKCD3 = CType(Detail.Controls(8), DataDynamics.ActiveReports.Label)
        lblKIKAKCD4 = CType(Detail.Controls(9), DataDynamics.ActiveReports.Label)
        lblKIKAKCD5 = CType(Detail.Controls(10), DataDynamics.ActiveReports.Label)
        lblKIKAKCD6 = CType(Detail.Controls(11), DataDynamics.ActiveReports.Label)
        lblHINKUBN1 = CType(Detail.Controls(12), DataDynamics.ActiveReports.Label)
        lblHINKUBN2 = CType(Detail.Controls(13), DataDynamics.ActiveReports.Label)
        Label2 = CType(Detail.Controls(14), DataDynamics.ActiveReports.Label)

    End Sub

    Private Sub ReptHINBAN_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        txtHead.Text = "<< 品番マスタ 一覧表  >> "
        ' Column captions come from gudtItemNM entries 2 to 15. Entry 2 is used twice: the second
        ' time "名称" is appended to caption the name column.
        lbl2.Value = gudtItemNM(2)
        lbl2NM.Value = gudtItemNM(2) & "名称"
        lbl3.Value = gudtItemNM(3)
        lbl4.Value = gudtItemNM(4)
        lbl5.Value = gudtItemNM(5)
        lbl6.Value = gudtItemNM(6)
        lbl7.Value = gudtItemNM(7)
        lbl8.Value = gudtItemNM(8)
        lbl9.Value = gudtItemNM(9)
        lbl10.Value = gudtItemNM(10)
        lbl11.Value = gudtItemNM(11)
        lbl12.Value = gudtItemNM(12)
        lbl13.Value = gudtItemNM(13)
        lbl14.Value = gudtItemNM(14)
        lbl15.Value = gudtItemNM(15)

        ' FetchData and the header code write to these fields by the same names. A name used there
        ' must be registered here, and the two lists must stay in step.
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("MAKER")
        Me.Fields.Add("MAKERNM")
        Me.Fields.Add("HINBAN")
        Me.Fields.Add("NM")
        Me.Fields.Add("KISETU")
        Me.Fields.Add("ITEM")
        Me.Fields.Add("KIKAKCD1")
        Me.Fields.Add("KIKAKCD2")
        Me.Fields.Add("KIKAKCD3")
        Me.Fields.Add("KIKAKCD4")
        Me.Fields.Add("KIKAKCD5")
        Me.Fields.Add("KIKAKCD6")
        Me.Fields.Add("HINKUBN1")
        Me.Fields.Add("HINKUBN2")

        Me.Fields.Add("LABELNO")

        ' The page and line counters restart at zero for each run.
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        ' The header fields are set once here, and FetchData never touches them, so every page
        ' shows the same values.
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' "#######0" gives a plain integer with no grouping and at least one digit: 42 becomes
        ' "42" and 0 becomes "0".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Slot 0 holds the progress maximum, which is the row count. FetchData later writes the
        ' current row into slot 1.
        gcntFP.mcntFPintPbar(0) = mintDitailMax
    End Sub

    Private Sub ReptHINBAN_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        Dim rowDitail As DataRow

        '終了チェック 終了ならTRUE
        If mintI > mintDitailMax - 1 Then
            ' EOF is signalled once the cursor passes the last row. With 3 rows, mintI values 0, 1
            ' and 2 load rows, and at 3 the test 3 > 2 ends the report. With 0 rows, the first
            ' call already meets 0 > -1, so no detail band prints.
            eArgs.EOF = True
            Exit Sub
        End If


        'データ取得
        rowDitail = gDBTable.Rows(mintI)

        ' Progress is shown only when gintPrintType is not 1.
        If gintPrintType <> 1 Then
            '印刷中表示
            gcntFP.mcntFPintPbar(1) = mintI
            gcntFP.cntsubFP_Disp(6)
        End If

        ' CStr on DBNull.Value throws an InvalidCastException. Every column copied below must
        ' therefore hold a non-null value in each row.
        Me.Fields("MAKER").Value = CStr(rowDitail("MAKER"))
        Me.Fields("MAKERNM").Value = CStr(rowDitail("MAKERNM"))
        Me.Fields("HINBAN").Value = CStr(rowDitail("HINBAN"))
        Me.Fields("NM").Value = CStr(rowDitail("NM"))
        Me.Fields("KISETU").Value = CStr(rowDitail("KISETU"))
        Me.Fields("ITEM").Value = CStr(rowDitail("ITEM"))
        Me.Fields("KIKAKCD1").Value = CStr(rowDitail("KIKAKCD1"))
        Me.Fields("KIKAKCD2").Value = CStr(rowDitail("KIKAKCD2"))
        Me.Fields("KIKAKCD3").Value = CStr(rowDitail("KIKAKCD3"))
        Me.Fields("KIKAKCD4").Value = CStr(rowDitail("KIKAKCD4"))
        Me.Fields("KIKAKCD5").Value = CStr(rowDitail("KIKAKCD5"))
        Me.Fields("KIKAKCD6").Value = CStr(rowDitail("KIKAKCD6"))
        Me.Fields("HINKUBN1").Value = CStr(rowDitail("HINKUBN1"))
        Me.Fields("HINKUBN2").Value = CStr(rowDitail("HINKUBN2"))

        Me.Fields("LABELNO").Value = CStr(rowDitail("LABELNO"))


        ' The cursor advances only after the row is copied, so the next call takes the following
        ' row. EOF False tells the engine that a record is ready.
        mintI += 1
        eArgs.EOF = False
    End Sub


    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        ' The bookmark is built from the label texts. Maker M1 "Maker" and item H7 "Name" give
        ' "(M1)Maker\(H7)Name". The backslash separates bookmark levels, so each item sits under
        ' its maker entry.
        Detail.AddBookmark("(" & Me.lblMAKER.Text & ")" & Me.lblMAKERNM.Text & "\(" & Me.lblHINBAN.Text & ")" & Me.lblNM.Text)
        ' Even counts get WhiteSmoke, so bands 2, 4, 6 and so on are shaded. The same section
        ' object formats every band, so the odd branch must reset the colour. Nothing becomes
        ' Color.Empty, which is the default background.
        If i Mod 2 = 0 Then
            Detail.BackColor = System.Drawing.Color.WhiteSmoke
        Else
            Detail.BackColor = Nothing
        End If
        i += 1

    End Sub

    ''' <summary>
    ''' Looks up a name through the shared gobjSNAME object, using the company from gintIni会社, the
    ''' given sub code and main code 3. It returns the name through strNM and returns the check's
    ''' result as the function value.
    ''' </summary>
    Private Function fncKISETU_GetNM(ByVal lngSUB As Long, ByRef strNM As String) As Boolean

        Dim objSNAME As clsSNAME.mclsSNAME = gobjSNAME

        ' The settings are written onto the shared object itself, so they stay set on gobjSNAME
        ' after this function returns.
        With objSNAME
            .mintKaisya = gintIni会社
            .mlngSub = lngSUB
            .mintMain = 3
            ' The name is read only after a check has run with the values just assigned. The
            ' function's return value then comes from the check result.
            .fncSname_Check()
            strNM = .mstrSname_Name
            fncKISETU_GetNM = .fncSname_Check
        End With

    End Function

End Class
