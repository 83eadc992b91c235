Imports System.Data.OracleClient
Imports System.Xml.Serialization
''' <summary>
''' 共通クラス：初期設定ファイル、ＤＢ接続、システム日付、メッセージ、ＣＳＶ書出し、ログ出力
''' </summary>
Public Class clsCommDB

    ''' <summary>
    ''' Joined to mstrPATH, which callers must set before pfc共通開始, psb共通終了 or psbログ出力 run.
    ''' </summary>
    Public Const mstrXML_FILE As String = "Setting.xml"         '初期設定ファイル名

    Public mstrPATH As String                                   '実行ファイルパス
    ''' <summary>
    ''' Replaced as a whole by pfc共通開始 and saved by psb共通終了; until a read succeeds, every field is
    ''' Nothing.
    ''' </summary>
    Public Xml初期設定 As New clsXml初期設定                     '初期設定の内容
    ''' <summary>
    ''' pfcDBOpen replaces this object, so classes that keep their own copy of the connection, such
    ''' as clsHINBAN and clsMAKER, must take it after that call.
    ''' </summary>
    Public mcnnMate As New OracleConnection                     'ＤＢコネクション
    ''' <summary>
    ''' Filled by pfcGetSysdate from the database server clock, not the local machine.
    ''' </summary>
    Public mintSYSDATE As Integer                               'システム日付(yyyymmdd)
    Public mintSYSDATE_Time As Integer                          'システム時刻(hhmmss)
    Public mstrMsg_1 As String                                  'メッセージ
    ''' <summary>
    ''' Raised by one in mFrmRptPrint each time the report form loads.
    ''' </summary>
    Public mintPrintSEQ_999 As Integer                          '印字連番

    'ＣＳＶ書出し（ＰＤＦ書出しも共用）
    Public mstrCSV_Write_Title As String                        'ダイアログタイトル
    Public mstrCSV_Write_Path As String                         '初期フォルダ → 選択されたフォルダ
    Public mstrCSV_Write_Name As String                         '初期ファイル名
    Public mstrCSV_Write_Filter As String                       'フィルター
    Public mstrCSV_Write_Filter_Chk As String                   '拡張子チェック(.CSV/.PDF)
    Public mstrCSV_Write_File_Name As String                    '選択されたファイル
    Public mintCSV_Write_Status As Integer                      '0:選択 1:キャンセル 2:拡張子違い 9:エラー

    '初期設定ファイルのフルパス
    Private ReadOnly Property pstrXmlFile As String
        Get
            Return IO.Path.Combine(mstrPATH, mstrXML_FILE)
        End Get
    End Property

    'XML初期値読込み
    Public Function pfc共通開始(ByVal objForm As Object) As Boolean
        ' Deserialize finishes before the assignment, so a missing or malformed file returns False
        ' and leaves the earlier settings in place.
        Try
            Using stmXml As New IO.FileStream(pstrXmlFile, IO.FileMode.Open, IO.FileAccess.Read)
                Xml初期設定 = CType(New XmlSerializer(GetType(clsXml初期設定)).Deserialize(stmXml), clsXml初期設定)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'XML初期値書込み
    Public Sub psb共通終了()
        ' FileMode.Create empties an existing file first; there is no Try, so a write error
        ' reaches the caller.
        Using stmXml As New IO.FileStream(pstrXmlFile, IO.FileMode.Create)
            Call New XmlSerializer(GetType(clsXml初期設定)).Serialize(stmXml, Xml初期設定)
        End Using
    End Sub

    'DBコネクション　OPEN
    Public Function pfcDBOpen() As Boolean
        Try
            ' The connection string comes from the settings file, so pfc共通開始 must have succeeded
            ' first.
            mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'システム日付取得
    Public Function pfcGetSysdate() As Boolean
        Dim dtbDate As New DataTable
        If Not pfcSQL_Fill(mcnnMate, "SELECT TO_CHAR(SYSDATE,'YYYYMMDD') AS YMD , TO_CHAR(SYSDATE,'HH24MISS') AS HMS FROM DUAL", dtbDate) Then Return False
        ' DUAL gives one row, so Rows(0) exists once the query succeeded. The text converts
        ' implicitly to Integer, so a time before 10:00 loses its leading zero and has five
        ' digits.
        mintSYSDATE = dtbDate.Rows(0)("YMD")
        mintSYSDATE_Time = dtbDate.Rows(0)("HMS")
        Return True
    End Function

    'メッセージ取得（intFrom～intTo の最初のメッセージを mstrMsg_1 へ）
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        ' Returns False with mstrMsg_1 empty when no number in the range has a message; of several
        ' matches, only the lowest MSGNO is kept.
        Return pfcSQL_Name(mcnnMate, "SELECT MSG FROM MESSAGE WHERE MSGNO BETWEEN :MSGF AND :MSGT ORDER BY MSGNO", mstrMsg_1, ":MSGF", intFrom, ":MSGT", intTo)
    End Function

    'ＳＱＬを実行して結果を dtb へ（objPrm は 名前, 値 の順に並べる）
    Public Shared Function pfcSQL_Fill(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal dtb As DataTable, ByVal ParamArray objPrm() As Object) As Boolean
        Try
            Using cmd As New OracleCommand(strSQL, cnn), adp As New OracleDataAdapter(cmd)
                For intLP As Integer = 0 To objPrm.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(objPrm(intLP), objPrm(intLP + 1))
                Next
                adp.Fill(dtb)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'ＳＱＬの最初の行の最初の列を strName へ（なければ空で False）
    Public Shared Function pfcSQL_Name(ByVal cnn As OracleConnection, ByVal strSQL As String, ByRef strName As String, ByVal ParamArray objPrm() As Object) As Boolean
        Dim dtb As New DataTable
        strName = ""
        If Not pfcSQL_Fill(cnn, strSQL, dtb, objPrm) OrElse dtb.Rows.Count = 0 Then Return False
        ' A NULL in the first column gives an empty string and still returns True.
        strName = dtb.Rows(0)(0).ToString
        Return True
    End Function

    'ＣＳＶ（ＰＤＦ）書出し先の選択
    Public Function pfcCSV_Write_Main() As Boolean
        Try
            Using dlg As New SaveFileDialog
                With dlg
                    .Title = mstrCSV_Write_Title
                    .InitialDirectory = mstrCSV_Write_Path
                    .FileName = mstrCSV_Write_Name
                    .Filter = mstrCSV_Write_Filter
                    If .ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Return False
                    End If
                    mstrCSV_Write_File_Name = .FileName
                End With
            End Using
            ' Case is ignored: with mstrCSV_Write_Filter_Chk set to ".CSV", "list.csv" passes and
            ' "list.txt" sets status 2. If the check string is Nothing, ToUpper throws and the
            ' Catch sets 9.
            If IO.Path.GetExtension(mstrCSV_Write_File_Name).ToUpper <> mstrCSV_Write_Filter_Chk.ToUpper Then
                mintCSV_Write_Status = 2
                Return False
            End If
            ' Kept so the next dialog opens in the folder just chosen.
            mstrCSV_Write_Path = IO.Path.GetDirectoryName(mstrCSV_Write_File_Name)
            mintCSV_Write_Status = 0
            Return True
        Catch ex As Exception
            mintCSV_Write_Status = 9
            Return False
        End Try
    End Function

    'ＣＳＶ１行書込み（blnAppend = False でファイルを新しく始める）
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
        Try
            ' Writes to the file chosen by pfcCSV_Write_Main; blnAppend False replaces any earlier
            ' content, and True adds the line at the end.
            Using sw As New IO.StreamWriter(mstrCSV_Write_File_Name, blnAppend, Text.Encoding.GetEncoding("Shift_JIS"))
                sw.WriteLine(strText)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'ログ出力（日時付きで１行追加）
    Public Sub psbログ出力(ByVal strText As String)
        ' The path is mstrPATH, then XmlLOG_PATH, then XmlLOG; each line is the timestamp, a comma
        ' and the text. There is no Try, so a file error reaches the caller.
        Dim strLog As String = IO.Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH, Xml初期設定.XmlLOG)
        IO.File.AppendAllText(strLog, Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strText & vbCrLf, Text.Encoding.GetEncoding("Shift_JIS"))
    End Sub
End Class

''' <summary>
''' 初期設定ファイル（Setting.xml）の項目
''' </summary>
<XmlRoot("初期設定")>
Public Class clsXml初期設定
    ''' <summary>
    ''' Every field is a string serialized as an element of the same name under the 初期設定 root; an
    ''' element missing from the file leaves its field Nothing.
    ''' </summary>
    Public Xml会社 As String
    Public Xml店舗 As String
    Public Xml名称 As String
    Public Xml端末 As String
    Public Xml端末名称 As String
    Public Xml担当者 As String
    Public Xml複数起動 As String
    Public Xmlオラクル As String
    Public XmlCSV_READ_PATH As String
    Public XmlCSV_READ_PATHLast As String
    Public XmlCSV_READ_Last As String
    Public XmlCSV_WRITE_PATH As String
    Public XmlCSV_WRITE_PATHLast As String
    Public XmlCSV_WRITE_Last As String
    Public XmlEXCEL_PATH As String
    Public XmlPDF_PATH As String
    Public XmlLOG_PATH As String
    Public XmlLOG As String
    Public Xml端末Level As String
    Public Xml担当Level As String
    Public XmlメンテMode As String
    Public Xml実行チェック As String
    Public XmlSuperPassWord As String
    Public XmlPrintNo As String
    Public Xml検索 As String
    Public Xml処理店舗 As String
    Public Xmlプリンター As String
    Public Xml合計検証 As String
End Class
