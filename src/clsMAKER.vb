Imports System.Data.OracleClient
''' <summary>
''' ブランドマスタ（MAKER）クラス
''' </summary>
Public Class clsMAKER
    ''' <summary>
    ''' Same rule as for clsHINBAN: assign this after pfcDBOpen.
    ''' </summary>
    Public mcnnMate As OracleConnection                         'ＤＢコネクション
    Public mobjcommDB As clsCommDB                              '共通クラス
    Public mintKaisya As Integer                                '会社コード
    Public mintCd As Integer                                    'ブランドコード
    Public mstrMaker_Name As String                             'ブランド名称（なければ空）
    Public mDBTable As New DataTable                            'ブランド一覧

    'ブランド名称取得
    Public Function fncMaker_Check() As Boolean
        ' Returns False with mstrMaker_Name empty when the code has no row for the company or the
        ' query fails.
        Return clsCommDB.pfcSQL_Name(mcnnMate, "SELECT NM FROM MAKER WHERE KAISYA = :KAISYA AND CD = :CD", mstrMaker_Name, _
                                     ":KAISYA", mintKaisya, ":CD", mintCd)
    End Function

    '会社のブランド一覧（CD, NM, コンボ表示用 CDNM）をコード順に取得
    Public Function fncSQL_DataTable_DataGridIndex_Get(ByVal dtb As DataTable) As Boolean
        ' A CD of 5 with NM "X" gives a CDNM of "5 X"; rows are added to dtb, so pass it empty.
        Return clsCommDB.pfcSQL_Fill(mcnnMate, "SELECT CD , NM , CD || ' ' || NM AS CDNM FROM MAKER WHERE KAISYA = :KAISYA ORDER BY CD", dtb, _
                                     ":KAISYA", mintKaisya)
    End Function
End Class
