' Stand-in for the suite's ComClass library (class-side data: subjects, standard hours, textbooks), over the plain XML store.
Imports ComDB
Imports ComShare
Imports ComShare.GL

Namespace ComClass

    Public Class CL
        Public L_JD_MSUBJECT As New LIST_JD_MSUBJECT("JD_MSUBJECT")
        ''' <summary>科目マスタ（Nen = 0）</summary>
        Public L_JD_MSUBJECT_MASTER As New LIST_JD_MSUBJECT("JD_MSUBJECT_MASTER")
        Public L_JD_JISUU As New LIST_JD_JISUU
        Public L_JD_SYUUAN_JUNKYO As New LIST_JD_SYUUAN_JUNKYO

        ''' <summary>データファイル（G_DB）から読み直す</summary>
        Public Sub LoadData(kbn As String, str As String, menu As ComShare.CS.clsCst.メニューNO)
            Dim db = DBGlobal.G_DB
            L_JD_MSUBJECT.Reload(db)
            L_JD_MSUBJECT_MASTER.Reload(db)
            L_JD_JISUU.Clear()
            L_JD_JISUU.AddRange(db.Load(Of JD_JISUU)("JD_JISUU"))
            L_JD_SYUUAN_JUNKYO.Clear()
            L_JD_SYUUAN_JUNKYO.AddRange(db.Load(Of JD_SYUUAN_JUNKYO)("JD_SYUUAN_JUNKYO"))
        End Sub

        ''' <summary>学年の時数のうち、科目が無くなったものを除く</summary>
        Public Sub CleanupJisuu(nen As Integer)
            Dim seqs = L_JD_MSUBJECT.Where(Function(s) s.Nen = nen).Select(Function(s) clsUtil.科目連番変換(s.SubjectCd, s.SubjectSeqNo, s.BaseFlg)).ToList
            L_JD_JISUU.RemoveAll(Function(j) j.Nen = nen AndAlso Not seqs.Contains(j.SubjectSeqNo))
        End Sub
    End Class

    ''' <summary>学年の科目（OyaSubjectCd 0 が上位科目、それ以外はその下位科目）</summary>
    Public Class JD_MSUBJECT
        Public Property Nen As Integer
        Public Property SubjectCd As Integer
        Public Property SubjectSeqNo As Integer
        Public Property BaseFlg As Integer
        Public Property SubjectNm As String
        Public Property KeiHyojiFlg As Integer
        Public Property OyaSubjectCd As Integer
        Public Property SubKamoku As New List(Of JD_MSUBJECT)

        Public Function GetSubKamokuCount() As Integer
            Return SubKamoku.Count
        End Function
    End Class

    Public Class LIST_JD_MSUBJECT
        Inherits List(Of JD_MSUBJECT)

        Private ReadOnly _table As String

        Public Sub New(table As String)
            _table = table
        End Sub

        Public Sub Reload(db As ComLib.DB.clsDB)
            Clear()
            AddRange(db.Load(Of JD_MSUBJECT)(_table))
        End Sub

        ''' <summary>学年の上位科目（連番順）。下位科目はSubKamokuに入れ直す</summary>
        Public Function FindListByNen(nen As Integer) As List(Of JD_MSUBJECT)
            Dim L = FindAll(Function(s) s.Nen = nen AndAlso s.OyaSubjectCd = 0).OrderBy(Function(s) s.SubjectSeqNo).ToList
            For Each s In L
                s.SubKamoku = FindAll(Function(c) c.Nen = nen AndAlso c.OyaSubjectCd = s.SubjectCd)
            Next
            Return L
        End Function

        ''' <summary>学年の下位科目コード → 上位科目コード</summary>
        Public Function SubjectDictionary(nen As Integer) As Dictionary(Of Integer, Integer)
            Return FindAll(Function(s) s.Nen = nen AndAlso s.OyaSubjectCd <> 0).ToDictionary(Function(s) s.SubjectCd, Function(s) s.OyaSubjectCd)
        End Function

        Public Sub Save()
            DBGlobal.G_DB.Save(_table, Me, Function(r) False)
        End Sub
    End Class

    ''' <summary>月別の標準時数（SubjectSeqNoは科目連番変換の値）</summary>
    Public Class JD_JISUU
        Public Property Nen As Integer
        Public Property SubjectSeqNo As Integer
        Public Property Tuki1 As Decimal
        Public Property Tuki2 As Decimal
        Public Property Tuki3 As Decimal
        Public Property Tuki4 As Decimal
        Public Property Tuki5 As Decimal
        Public Property Tuki6 As Decimal
        Public Property Tuki7 As Decimal
        Public Property Tuki8 As Decimal
        Public Property Tuki9 As Decimal
        Public Property Tuki10 As Decimal
        Public Property Tuki11 As Decimal
        Public Property Tuki12 As Decimal

        Public Function GetTukiJisuu(month As Integer) As Decimal
            Return CDec(CallByName(Me, "Tuki" & month, CallType.Get))
        End Function

        Public Sub SetTukiJisuu(month As Integer, value As Decimal)
            CallByName(Me, "Tuki" & month, CallType.Let, value)
        End Sub
    End Class

    Public Class LIST_JD_JISUU
        Inherits List(Of JD_JISUU)

        ''' <summary>年度の月の並び</summary>
        Public Shared ReadOnly 月順 As Integer() = {4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2, 3}

        ''' <summary>学年・科目の時数（無ければ0時数の行を作る）</summary>
        Public Function FindData(nen As Integer, seq As Integer) As JD_JISUU
            Dim J = Find(Function(x) x.Nen = nen AndAlso x.SubjectSeqNo = seq)
            If J Is Nothing Then
                J = New JD_JISUU With {.Nen = nen, .SubjectSeqNo = seq}
                Add(J)
            End If
            Return J
        End Function

        Public Function GetTukiJisuu(nen As Integer, seq As Integer, month As Integer) As Decimal
            Dim J = Find(Function(x) x.Nen = nen AndAlso x.SubjectSeqNo = seq)
            Return If(J Is Nothing, 0D, J.GetTukiJisuu(month))
        End Function

        ''' <summary>fromMonthからtoMonthまで（年度の順、4,3で1年間）の合計</summary>
        Public Function GetTukiJisuu(nen As Integer, seq As Integer, fromMonth As Integer, toMonth As Integer) As Decimal
            Dim i1 = Array.IndexOf(月順, fromMonth)
            Dim i2 = Array.IndexOf(月順, toMonth)
            Return 月順.Skip(i1).Take(i2 - i1 + 1).Sum(Function(m) GetTukiJisuu(nen, seq, m))
        End Function

        ''' <summary>学期の時数：その学期に始まる月（GetGakiの最初の学期）の時数の合計</summary>
        Public Function GetGakiJisuu(nen As Integer, kmk As JD_MSUBJECT, gaki As Integer) As Decimal
            Dim seq = clsUtil.科目連番変換(kmk.SubjectCd, kmk.SubjectSeqNo, kmk.BaseFlg)
            Dim TCN = clsGlobal.C_TCN
            Return 月順.Where(Function(m) TCN.GetGaki(TCN.TC, m).Select(Function(g) g.Gaki).FirstOrDefault() = gaki).Sum(Function(m) GetTukiJisuu(nen, seq, m))
        End Function

        Public Sub Save()
            DBGlobal.G_DB.Save("JD_JISUU", Me, Function(r) False)
        End Sub
    End Class

    ''' <summary>学年・科目の準拠</summary>
    Public Class JD_SYUUAN_JUNKYO
        Public Property Nen As Integer
        Public Property SubjectCd As Integer
        Public Property JunkyoCd As String
    End Class

    Public Class LIST_JD_SYUUAN_JUNKYO
        Inherits List(Of JD_SYUUAN_JUNKYO)
        Public Function Pickup(nen As Integer, subjectCd As Integer) As JD_SYUUAN_JUNKYO
            Return Find(Function(j) j.Nen = nen AndAlso j.SubjectCd = subjectCd)
        End Function
    End Class

End Namespace
