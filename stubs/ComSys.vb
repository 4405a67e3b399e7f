' Stand-in for the suite's ComSys library (system masters: subjects, textbook publishers, terms), over the plain XML store.
Imports ComLib.DB

Namespace ComSys

    Public Class SY
        Public L_SY_KAMOKU As New LIST_SY_KAMOKU
        Public L_SY_SYUUAN_JUNKYO As New LIST_SY_SYUUAN_JUNKYO

        Public Sub New(db As clsDB)
            L_SY_KAMOKU.AddRange(db.Load(Of SY_KAMOKU)("SY_KAMOKU"))
            L_SY_SYUUAN_JUNKYO.AddRange(db.Load(Of SY_SYUUAN_JUNKYO)("SY_SYUUAN_JUNKYO"))
        End Sub
    End Class

    ''' <summary>科目マスタ（表示色）</summary>
    Public Class SY_KAMOKU
        Public Property SubjectCd As Integer
        Public Property SubjectNm As String
        Public Property BACKCOLOR_R As Integer
        Public Property BACKCOLOR_G As Integer
        Public Property BACKCOLOR_B As Integer
        Public Property FORECOLOR_R As Integer
        Public Property FORECOLOR_G As Integer
        Public Property FORECOLOR_B As Integer
    End Class

    Public Class LIST_SY_KAMOKU
        Inherits List(Of SY_KAMOKU)
        Public Function FindData(subjectCd As Integer) As SY_KAMOKU
            Return Find(Function(k) k.SubjectCd = subjectCd)
        End Function
    End Class

    ''' <summary>準拠（教科書会社）</summary>
    Public Class SY_SYUUAN_JUNKYO
        Public Property JunkyoCd As String
        Public Property JunkyoSeiNm As String
    End Class

    Public Class LIST_SY_SYUUAN_JUNKYO
        Inherits List(Of SY_SYUUAN_JUNKYO)
        Public Function FindData(junkyoCd As String) As SY_SYUUAN_JUNKYO
            Return Find(Function(k) k.JunkyoCd = junkyoCd)
        End Function
    End Class

    ''' <summary>学期</summary>
    Public Class SY_GAKI
        Public Property Gaki As Integer
    End Class

End Namespace
