' 代替部品：ActiveReports（DataDynamics.ActiveReports）の代わりの簡易レンダラ。
' 市販品で入手できないため、帳票クラスと印刷画面が呼ぶ名前だけを同じ形で持つ。
' レイアウト（.rpx）の読込み、DataInitialize → FetchData（EOF まで）→ Detail.Format の実行、
' ページ分け（各ページにページヘッダ、ページ番号・総ページ数）、Graphics への描画、
' System.Drawing.Printing による印刷、ビューア、ＰＤＦ出力（ページ画像のＰＤＦ）を行う。
' 印刷はページ画像を、レイアウトの幅・高さの用紙（横向き指定なし）で送る。横向き指定では
' CUPS が２頁目以降を回して切ってしまうため。
' 位置・大きさの単位はインチ。
Imports System.Drawing.Printing

Namespace DataDynamics.ActiveReports

    Public Class ActiveReport
        Public Event DataInitialize As EventHandler
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class

        Public ReadOnly Sections As New SectionCollection
        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Document As New Document

        Private msngMargin As Single

        'レイアウト（rpx）をリソースから読み込む
        Public Sub LoadLayout(ByVal typReport As Type, ByVal strResource As String)
            Dim xmlDoc As New XmlDocument
            Using stm As IO.Stream = typReport.Assembly.GetManifestResourceStream(strResource)
                xmlDoc.Load(stm)
            End Using
            Dim xmlPage As XmlElement = xmlDoc.SelectSingleNode("//PageSettings")
            Document.PageWidth = CSng(Val(xmlPage.GetAttribute("PaperWidth")))
            Document.PageHeight = CSng(Val(xmlPage.GetAttribute("PaperHeight")))
            msngMargin = CSng(Val(xmlPage.GetAttribute("Margin")))
            For Each xmlSec As XmlElement In xmlDoc.SelectNodes("//Section")
                Dim sec As Section = CType(Activator.CreateInstance(Type.GetType("DataDynamics.ActiveReports." & xmlSec.GetAttribute("Type"))), Section)
                sec.Name = xmlSec.GetAttribute("Name")
                sec.Height = CSng(Val(xmlSec.GetAttribute("Height")))
                For Each xmlCtl As XmlElement In xmlSec.SelectNodes("Control")
                    Dim ctl As ARControl = CType(Activator.CreateInstance(Type.GetType("DataDynamics.ActiveReports." & xmlCtl.GetAttribute("Type"))), ARControl)
                    ctl.psbLoad(xmlCtl)
                    sec.Controls.Add(ctl)
                Next
                Sections.Add(sec)
            Next
        End Sub

        '帳票を作成する（データ取得、各行の書式設定、ページ分け）
        Public Sub Run()
            Dim lstRows As New List(Of Section.Image)
            Dim secDetail As Section = Sections.fncOfType(GetType(Detail))
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Do
                Dim eArgs As New FetchEventArgs
                RaiseEvent FetchData(Me, eArgs)
                If eArgs.EOF Then Exit Do
                lstRows.Add(secDetail.fncFormat(Fields))
            Loop
            Dim secHead As Section = Sections.fncOfType(GetType(PageHeader))
            Dim secFoot As Section = Sections.fncOfType(GetType(PageFooter))
            ' Run renders only one PageHeader, one Detail and one PageFooter, and each must exist
            ' in the layout. ActiveReports also lays out report and group headers and footers,
            ' which this stub never draws.
            Dim intPerPage As Integer = Math.Max(1, CInt(Math.Floor((Document.PageHeight - msngMargin * 2 - secHead.Height - secFoot.Height) / secDetail.Height + 0.001)))
            Dim intPages As Integer = Math.Max(1, CInt(Math.Ceiling(lstRows.Count / intPerPage)))
            For intPage As Integer = 1 To intPages
                Dim objPage As New Page
                Dim sngY As Single = msngMargin
                For Each ctl As ARControl In secHead.Controls
                    ' Only the page number and page count are filled in. ActiveReports also
                    ' computes totals and other summaries, which this stub leaves as the control's
                    ' loaded text.
                    If ctl.SummaryType = "PageNumber" Then ctl.Text = intPage.ToString
                    If ctl.SummaryType = "PageCount" Then ctl.Text = intPages.ToString
                Next
                objPage.psbAdd(secHead.fncFormat(Fields), msngMargin, sngY)
                sngY += secHead.Height
                For intRow As Integer = (intPage - 1) * intPerPage To Math.Min(intPage * intPerPage, lstRows.Count) - 1
                    objPage.psbAdd(lstRows(intRow), msngMargin, sngY)
                    If lstRows(intRow).Bookmark <> Nothing Then Document.Bookmarks.Add(New Bookmark(lstRows(intRow).Bookmark, intPage))
                    sngY += secDetail.Height
                Next
                objPage.psbAdd(secFoot.fncFormat(Fields), msngMargin, Document.PageHeight - msngMargin - secFoot.Height)
                Document.Pages.Add(objPage)
            Next
        End Sub
    End Class

    Public Class Field
        Public Value As Object
    End Class

    Public Class FieldCollection
        Private mdicField As New Dictionary(Of String, Field)
        Public Sub Add(ByVal strName As String)
            mdicField(strName) = New Field
        End Sub
        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdicField(strName)
            End Get
        End Property
        Public Function Contains(ByVal strName As String) As Boolean
            Return mdicField.ContainsKey(strName)
        End Function
    End Class

    Public Class SectionCollection
        Inherits List(Of Section)
        Default Public Overloads ReadOnly Property Item(ByVal strName As String) As Section
            Get
                Return Me.Find(Function(s) s.Name = strName)
            End Get
        End Property
        Friend Function fncOfType(ByVal typSection As Type) As Section
            Return Me.Find(Function(s) s.GetType() Is typSection)
        End Function
    End Class

    Public MustInherit Class Section
        Public Name As String
        Public Height As Single
        Public BackColor As Color
        Public ReadOnly Controls As New List(Of ARControl)
        Public Event Format As EventHandler
        Private mstrBookmark As String

        '書式設定後のセクションの内容（描画する項目とブックマーク）
        Public Class Image
            Public Items As New List(Of PageItem)
            Public Bookmark As String
        End Class

        Public Sub AddBookmark(ByVal strLabel As String)
            mstrBookmark = strLabel
        End Sub

        'フィールド値を結び付けた項目へ写し、Format を起こして、その時点の内容を残す
        Friend Function fncFormat(ByVal flds As FieldCollection) As Image
            For Each ctl As ARControl In Controls
                If ctl.DataField <> "" AndAlso flds.Contains(ctl.DataField) Then ctl.Text = CStr(flds(ctl.DataField).Value)
            Next
            mstrBookmark = Nothing
            RaiseEvent Format(Me, EventArgs.Empty)
            Dim img As New Image With {.Bookmark = mstrBookmark}
            If Not BackColor.IsEmpty Then img.Items.Add(New PageItem With {.Kind = 0, .Rect = New RectangleF(0, 0, Controls.Max(Function(c) c.Location.Right), Height), .Color = BackColor})
            For Each ctl As ARControl In Controls
                img.Items.Add(ctl.fncItem())
            Next
            Return img
        End Function
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class Detail
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public MustInherit Class ARControl
        Public Name As String
        Public DataField As String = ""
        Public SummaryType As String = ""
        Public Text As String = ""
        Public Location As RectangleF
        Public Font As Font
        Public Alignment As StringAlignment

        Public Property Value As Object
            Get
                Return Text
            End Get
            Set(ByVal value As Object)
                Text = CStr(value)
            End Set
        End Property

        Friend Sub psbLoad(ByVal xmlCtl As XmlElement)
            Name = xmlCtl.GetAttribute("Name")
            DataField = xmlCtl.GetAttribute("DataField")
            SummaryType = xmlCtl.GetAttribute("SummaryType")
            Text = xmlCtl.GetAttribute("Text")
            Location = New RectangleF(Val(xmlCtl.GetAttribute("Left")), Val(xmlCtl.GetAttribute("Top")), Val(xmlCtl.GetAttribute("Width")), Val(xmlCtl.GetAttribute("Height")))
            Dim sngSize As Single = Val(xmlCtl.GetAttribute("FontSize"))
            ' Every control is drawn in IPAGothic, with only the size and bold taken from the
            ' layout, whereas ActiveReports uses each control's own font.
            Font = New Font("IPAGothic", If(sngSize = 0, 9, sngSize), If(xmlCtl.GetAttribute("Bold") = "True", FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Point)
            Alignment = If(xmlCtl.GetAttribute("Alignment") = "", StringAlignment.Near, [Enum].Parse(GetType(StringAlignment), xmlCtl.GetAttribute("Alignment")))
        End Sub

        Friend Overridable Function fncItem() As PageItem
            Return New PageItem With {.Kind = 1, .Rect = Location, .Text = Text, .Font = Font, .Align = Alignment, .Color = Color.Black}
        End Function
    End Class

    Public Class TextBox
        Inherits ARControl
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class Line
        Inherits ARControl
        Friend Overrides Function fncItem() As PageItem
            Return New PageItem With {.Kind = 2, .Rect = Location, .Color = Color.Black}
        End Function
    End Class

    '描画する項目（0:塗りつぶし 1:文字 2:線）
    Public Class PageItem
        Public Kind As Integer
        Public Rect As RectangleF
        Public Text As String
        Public Font As Font
        Public Align As StringAlignment
        Public Color As Color
        Friend Function fncCopy() As PageItem
            Return CType(MemberwiseClone(), PageItem)
        End Function
    End Class

    Public Class Page
        Public ReadOnly Items As New List(Of PageItem)

        Friend Sub psbAdd(ByVal img As Section.Image, ByVal sngX As Single, ByVal sngY As Single)
            For Each itm As PageItem In img.Items
                Dim itmNew As PageItem = itm.fncCopy()
                itmNew.Rect.Offset(sngX, sngY)
                Items.Add(itmNew)
            Next
        End Sub

        'sngScale は Graphics の１インチあたりの単位数（dpi）
        Friend Sub Draw(ByVal g As Graphics, ByVal sngScale As Single)
            Using fmt As New StringFormat With {.LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.NoWrap}
                For Each itm As PageItem In Items
                    Dim rct As New RectangleF(itm.Rect.X * sngScale, itm.Rect.Y * sngScale, itm.Rect.Width * sngScale, itm.Rect.Height * sngScale)
                    Select Case itm.Kind
                        Case 0
                            Using br As New SolidBrush(itm.Color)
                                g.FillRectangle(br, rct)
                            End Using
                        Case 1
                            rct.Inflate(-0.04F * sngScale, 0)
                            fmt.Alignment = itm.Align
                            Using br As New SolidBrush(itm.Color)
                                g.DrawString(itm.Text, itm.Font, br, rct, fmt)
                            End Using
                        Case 2
                            g.DrawLine(Pens.Black, rct.Left, rct.Top, rct.Right, rct.Bottom)
                    End Select
                Next
            End Using
        End Sub

        'ページ画像（dpi 指定）
        Public Function fncImage(ByVal doc As Document, ByVal intDpi As Integer) As Bitmap
            Dim bmp As New Bitmap(CInt(doc.PageWidth * intDpi), CInt(doc.PageHeight * intDpi))
            bmp.SetResolution(intDpi, intDpi)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                Draw(g, intDpi)
            End Using
            Return bmp
        End Function
    End Class

    Public Class Bookmark
        Public Label As String
        Public PageNumber As Integer
        Public Sub New(ByVal strLabel As String, ByVal intPage As Integer)
            Label = strLabel
            PageNumber = intPage
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Pages As New List(Of Page)
        Public ReadOnly Bookmarks As New List(Of Bookmark)
        Public ReadOnly Printer As New PrinterSettings
        Public PageWidth As Single
        Public PageHeight As Single

        '印刷（showPrintDialog でプリンターダイアログを出す）
        Public Function Print(ByVal showPrintDialog As Boolean, ByVal showStatusDialog As Boolean) As Boolean
            Dim intPage As Integer = 0
            Using pd As New PrintDocument
                pd.PrinterSettings = Printer
                '用紙はレイアウトの幅・高さのまま（先頭の注記のとおり横向き指定は使わない）
                pd.DefaultPageSettings.PaperSize = New PaperSize("A4", CInt(PageWidth * 100), CInt(PageHeight * 100))
                If showPrintDialog Then
                    Using dlg As New PrintDialog With {.Document = pd}
                        If dlg.ShowDialog() <> DialogResult.OK Then Return False
                    End Using
                End If
                If Not showStatusDialog Then pd.PrintController = New StandardPrintController
                '印刷の Graphics（1/100 インチ）へはページ画像で描く（Mono は印刷時の文字配置が崩れるため）
                AddHandler pd.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
                                             Using bmp As Bitmap = Pages(intPage).fncImage(Me, 200)
                                                 e.Graphics.DrawImage(bmp, 0, 0, PageWidth * 100, PageHeight * 100)
                                             End Using
                                             intPage += 1
                                             e.HasMorePages = intPage < Pages.Count
                                         End Sub
                pd.Print()
            End Using
            Return True
        End Function
    End Class
End Namespace

Namespace DataDynamics.ActiveReports.Viewer
    ' ビューア：ページ表示、前頁・次頁、ブックマークのツリー（\ で階層）、印刷
    Public Class Viewer
        Inherits System.Windows.Forms.UserControl

        Private mdoc As Document
        Private mintPage As Integer
        Public ReadOnly tvwBookmark As New TreeView With {.Dock = DockStyle.Left, .Width = 220}
        Private mpnlPage As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
        Private mpicPage As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize}
        Private mlblPage As New ToolStripLabel
        Private mtlsBar As New ToolStrip With {.Dock = DockStyle.Top}

        Public Sub New()
            mpnlPage.Controls.Add(mpicPage)
            mtlsBar.Items.Add("印刷", Nothing, Sub() If mdoc IsNot Nothing Then mdoc.Print(True, True))
            mtlsBar.Items.Add("前頁", Nothing, Sub() ShowPage(mintPage - 1))
            mtlsBar.Items.Add("次頁", Nothing, Sub() ShowPage(mintPage + 1))
            mtlsBar.Items.Add(mlblPage)
            AddHandler tvwBookmark.AfterSelect, Sub(s, e) ShowPage(CInt(e.Node.Tag))
            Controls.Add(mpnlPage)
            Controls.Add(tvwBookmark)
            Controls.Add(mtlsBar)
        End Sub

        Public Property Document As Document
            Get
                Return mdoc
            End Get
            Set(ByVal value As Document)
                mdoc = value
                tvwBookmark.Nodes.Clear()
                For Each bmk As Bookmark In mdoc.Bookmarks
                    Dim nodes As TreeNodeCollection = tvwBookmark.Nodes
                    For Each strLevel As String In bmk.Label.Split("\"c)
                        Dim nod As TreeNode = If(nodes.ContainsKey(strLevel), nodes(strLevel), nodes.Add(strLevel, strLevel))
                        If nod.Tag Is Nothing Then nod.Tag = bmk.PageNumber
                        nodes = nod.Nodes
                    Next
                Next
                ShowPage(1)
            End Set
        End Property

        Private Sub ShowPage(ByVal intPage As Integer)
            If intPage < 1 OrElse intPage > mdoc.Pages.Count Then Return
            mintPage = intPage
            mpicPage.Image = mdoc.Pages(intPage - 1).fncImage(mdoc, 96)
            mlblPage.Text = intPage & " / " & mdoc.Pages.Count
        End Sub
    End Class
End Namespace

Namespace DataDynamics.ActiveReports.Export.Pdf
    ' ＰＤＦ出力：１ページずつページ画像（JPEG）を貼った最小限のＰＤＦを書く
    Public Class PdfExport
        Public Sub Export(ByVal doc As Document, ByVal strFile As String)
            Dim lstOffset As New List(Of Long)
            Dim intPages As Integer = doc.Pages.Count
            Using stm As New IO.FileStream(strFile, IO.FileMode.Create)
                Dim psbWrite As Action(Of String) = Sub(s) stm.Write(Text.Encoding.ASCII.GetBytes(s), 0, s.Length)
                Dim psbObj As Action(Of String) = Sub(s)
                                                      lstOffset.Add(stm.Position)
                                                      psbWrite(lstOffset.Count & " 0 obj" & vbLf & s & vbLf & "endobj" & vbLf)
                                                  End Sub
                Dim intW As Integer = CInt(doc.PageWidth * 72), intH As Integer = CInt(doc.PageHeight * 72)
                psbWrite("%PDF-1.4" & vbLf)
                psbObj("<< /Type /Catalog /Pages 2 0 R >>")
                Dim strKids As String = ""
                For intLP As Integer = 0 To intPages - 1
                    strKids &= (3 + intLP * 3) & " 0 R "
                Next
                psbObj("<< /Type /Pages /Kids [" & strKids & "] /Count " & intPages & " >>")
                For intLP As Integer = 0 To intPages - 1
                    Dim intObj As Integer = 3 + intLP * 3
                    Dim bytJpeg() As Byte
                    ' Each page goes into the PDF as a 150 dpi JPEG, so its text cannot be
                    ' selected or searched. ActiveReports' PDF export, by contrast, writes text
                    ' and lines as PDF content.
                    Using bmp As Bitmap = doc.Pages(intLP).fncImage(doc, 150), stmJpeg As New IO.MemoryStream
                        bmp.Save(stmJpeg, Imaging.ImageFormat.Jpeg)
                        bytJpeg = stmJpeg.ToArray()
                        psbObj("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & intW & " " & intH & "] /Resources << /XObject << /Im0 " & (intObj + 2) & " 0 R >> >> /Contents " & (intObj + 1) & " 0 R >>")
                        Dim strDraw As String = "q " & intW & " 0 0 " & intH & " 0 0 cm /Im0 Do Q"
                        psbObj("<< /Length " & strDraw.Length & " >>" & vbLf & "stream" & vbLf & strDraw & vbLf & "endstream")
                        lstOffset.Add(stm.Position)
                        psbWrite((intObj + 2) & " 0 obj" & vbLf & "<< /Type /XObject /Subtype /Image /Width " & bmp.Width & " /Height " & bmp.Height & _
                                 " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " & bytJpeg.Length & " >>" & vbLf & "stream" & vbLf)
                    End Using
                    stm.Write(bytJpeg, 0, bytJpeg.Length)
                    psbWrite(vbLf & "endstream" & vbLf & "endobj" & vbLf)
                Next
                Dim lngXref As Long = stm.Position
                psbWrite("xref" & vbLf & "0 " & (lstOffset.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each lngOffset As Long In lstOffset
                    psbWrite(lngOffset.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                psbWrite("trailer" & vbLf & "<< /Size " & (lstOffset.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & lngXref & vbLf & "%%EOF" & vbLf)
            End Using
        End Sub
    End Class
End Namespace
