' Stand-in for the suite's ComShare library (shared globals, constants, utilities).
Namespace ComShare.GL

    Public Class clsGlobal
        ''' <summary>年度</summary>
        Public Shared G_Nendo As Integer
        Public Shared C_TCN As ComTeacher.TCN
        Public Shared C_CL As ComClass.CL
        ''' <summary>開発用ボタンを出す</summary>
        Public Shared G_ちょこざい As Boolean
    End Class

    Public Class Path
        ''' <summary>教科書マスタ（FIX）の場所</summary>
        Public Shared P_FixPass As String
    End Class

End Namespace

Namespace ComShare.CS

    Public Class clsCst
        Public Enum メニューNO
            年間指導計画 = 39
        End Enum
    End Class

End Namespace

Namespace ComShare

    Public Class clsUtil
        ''' <summary>科目の連番を時数・単元の科目番号に変換する（基本科目は連番のまま、それ以外は科目コード*100+連番）</summary>
        Public Shared Function 科目連番変換(subjectCd As Integer, seqNo As Integer, baseFlg As Integer) As Integer
            If baseFlg = 1 Then Return seqNo
            Return subjectCd * 100 + seqNo
        End Function
    End Class

End Namespace
