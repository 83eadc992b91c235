Namespace clsSNAME
    ''' <summary>
    ''' 名称マスタ（SNAME）クラス：会社・大分類(MAIN)・小分類(SUB)から名称を取得
    ''' </summary>
    Public Class mclsSNAME
        Public mintKaisya As Integer                            '会社コード
        Public mintMain As Integer                              '大分類（3:季節）
        Public mlngSub As Long                                  '小分類
        Public mstrSname_Name As String                         '名称（なければ空）

        ''' <summary>
        ''' Reads gobjCommDB.mcnnMate on each call, so unlike clsHINBAN and clsMAKER it uses
        ''' whatever connection is current. On no row or on failure it returns False with
        ''' mstrSname_Name empty.
        ''' </summary>
        Public Function fncSname_Check() As Boolean
            Return clsCommDB.pfcSQL_Name(gobjCommDB.mcnnMate, "SELECT NM FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB", mstrSname_Name, _
                                         ":KAISYA", mintKaisya, ":MAIN", mintMain, ":SUB", mlngSub)
        End Function
    End Class
End Namespace
