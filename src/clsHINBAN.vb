Imports System.Data.OracleClient
''' <summary>
''' 品番マスタ（HINBAN）クラス
''' </summary>
Public Class clsHINBAN
    ''' <summary>
    ''' Must be assigned after pfcDBOpen, which creates a new connection object.
    ''' </summary>
    Public mcnnMate As OracleConnection                         'ＤＢコネクション
    Public mobjcommDB As clsCommDB                              '共通クラス
    Public mintKAISYA As Integer                                '会社コード
    Public mintMAKER As Integer                                 'ブランドコード
    Public mstrHINBAN As String                                 '品番
    Public mstrHINBAN_NM As String                              '品番名称（なければ空）
    Public mDBTable As New DataTable                            '取得結果

    '品番名称取得
    Public Function Fnc品番_Check() As Boolean
        ' A row must match all three keys; when none does, or the query fails, the function
        ' returns False with mstrHINBAN_NM empty.
        Return clsCommDB.pfcSQL_Name(mcnnMate, "SELECT NM FROM HINBAN WHERE KAISYA = :KAISYA AND MAKER = :MAKER AND HINBAN = :HINBAN", mstrHINBAN_NM, _
                                     ":KAISYA", mintKAISYA, ":MAKER", mintMAKER, ":HINBAN", mstrHINBAN)
    End Function

    '画面で組み立てたＳＱＬをそのまま実行し、結果を mDBTable へ
    Public Function fncSQL_DataTable_EXEC(ByVal strSQL As String) As Boolean
        ' A fresh table each call, because Fill adds rows to an existing table and rows from an
        ' earlier query would remain.
        mDBTable = New DataTable
        Return clsCommDB.pfcSQL_Fill(mcnnMate, strSQL, mDBTable)
    End Function

    'コンボボックス用の品番一覧（SUB, NM, SUBNM）
    Public Function fncSQLHINBANout_cobDataSource(ByVal dtb As DataTable) As Boolean
        ' Covers every brand of the company. SUBNM joins code and name, so code "A1" with name "X"
        ' shows as "A1 X"; dtb is appended to, so pass it empty.
        Return clsCommDB.pfcSQL_Fill(mcnnMate, "SELECT HINBAN AS SUB , NM , HINBAN || ' ' || NM AS SUBNM FROM HINBAN WHERE KAISYA = :KAISYA ORDER BY HINBAN", dtb, _
                                     ":KAISYA", mintKAISYA)
    End Function
End Class
