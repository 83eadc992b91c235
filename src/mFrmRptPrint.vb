''' <summary>
''' 帳票出力画面：gintPrintType 1 プレビュー表示、2 即印字、3 ＰＤＦ出力
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    Friend WithEvents vwrRpt As New DataDynamics.ActiveReports.Viewer.Viewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        Me.ClientSize = New Size(1000, 700)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Controls.Add(vwrRpt)
    End Sub

    ''' <summary>
    ''' The print sequence rises on every load, whatever gintPrintType is, before the report runs.
    ''' </summary>
    Private Sub mFrmRptPrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rpt As ReptHINBAN_Out

        '印字連番を進めて帳票を作成
        gobjCommDB.mintPrintSEQ_999 += 1
        rpt = New ReptHINBAN_Out
        rpt.Run()

        ' Only type 1 leaves the form open with the viewer; for 2 and every other value the work
        ' is done inside Load and the form closes.
        If gintPrintType = 1 Then
            '設定画面（プレビュー）
            Me.Text = gstrTXT_head
            vwrRpt.Document = rpt.Document
        Else
            If gintPrintType = 2 Then
                '即印字（プリンター指定がなければ通常使うプリンター）
                If gstrIniプリンター <> "" Then rpt.Document.Printer.PrinterName = gstrIniプリンター
                ' No printer dialog and no progress dialog.
                rpt.Document.Print(False, False)
            Else
                'ＰＤＦ出力
                Call New DataDynamics.ActiveReports.Export.Pdf.PdfExport().Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
            End If
            Me.Close()
        End If
    End Sub
End Class
