' Stand-in for the suite's ComTeacher library (teacher-side data classes), over the plain XML store.
Imports ComDB
Imports ComLib.DB
Imports ComShare.GL
Imports ComSys

Namespace ComTeacher

#Region "TC（学校の予定・印刷設定）"

    Public Class TC
        Public L_TC_YOTEI As LIST_TC_YOTEI
        Public L_TC_PRINT_DEFAULT As New LIST_TC_PRINT_DEFAULT

        Public Sub New(db As clsDB)
            L_TC_YOTEI = New LIST_TC_YOTEI(db, "ZENKO")
            L_TC_PRINT_DEFAULT.Reload(db)
        End Sub
    End Class

    ''' <summary>行事予定（NenFlgは対象学年の数字を並べたもの。例 "123456"）</summary>
    Public Class TC_YOTEI
        Public Property datDate As Date
        Public Property Yotei As String
        Public Property KyujitsuFlg As Integer
        Public Property NenFlg As String
    End Class

    Public Class LIST_TC_YOTEI
        Inherits List(Of TC_YOTEI)

        Public Sub New(db As clsDB, kbn As String)
            AddRange(db.Load(Of TC_YOTEI)("TC_YOTEI"))
        End Sub

        ''' <summary>その日の予定</summary>
        Public Function FIndZenko(d As Date) As LIST_TC_ZENKO_YOTEI
            Dim L As New LIST_TC_ZENKO_YOTEI
            L.AddRange(FindAll(Function(y) y.datDate.Date = d.Date))
            Return L
        End Function
    End Class

    ''' <summary>1日分の予定</summary>
    Public Class LIST_TC_ZENKO_YOTEI
        Inherits List(Of TC_YOTEI)

        Public Function HaveYotei(nen As Integer) As Boolean
            Return Exists(Function(y) ("" & y.NenFlg).Contains(nen.ToString))
        End Function

        ''' <summary>学年の予定を「・」でつないだ1件（休日が1つでもあれば休日）</summary>
        Public Function 連結(nen As Integer) As TC_YOTEI
            Dim L = FindAll(Function(y) ("" & y.NenFlg).Contains(nen.ToString))
            Return New TC_YOTEI With {.datDate = L(0).datDate, .NenFlg = nen.ToString,
                .Yotei = String.Join("・", L.Select(Function(y) y.Yotei)),
                .KyujitsuFlg = If(L.Exists(Function(y) y.KyujitsuFlg = 1), 1, 0)}
        End Function
    End Class

    Public Class TC_PRINT_DEFAULT
        Public Property FormName As String
    End Class

    ''' <summary>年間指導計画の学年ごとの印刷設定</summary>
    Public Class TC_年間指導計画印刷情報
        Public Property Nen As Integer
        ''' <summary>0..4</summary>
        Public Property 印刷形式 As Integer
        Public Property 道徳印刷 As Boolean
        Public Property 印刷日 As Boolean
        Public Property 合計出力 As Boolean
        Public Property 色付けパターン As Integer
        ''' <summary>0 分類項目、1 道徳内容項目</summary>
        Public Property 色付け種類 As Integer
        ''' <summary>色付けするID（0 なし）</summary>
        Public Property 色付け1 As Integer
        Public Property 色付け2 As Integer
        Public Property 色付け3 As Integer
        Public Property 色付け4 As Integer

        Public Sub Update(db As clsDB)
            db.Save("TC_年間指導計画印刷情報", {Me}, Function(r) CInt(r("Nen")) <> Nen)
        End Sub
    End Class

    Public Class LIST_TC_PRINT_DEFAULT
        Inherits List(Of TC_PRINT_DEFAULT)

        Private _印刷情報 As New List(Of TC_年間指導計画印刷情報)

        Public Sub Reload(db As clsDB)
            Clear()
            AddRange(db.Load(Of TC_PRINT_DEFAULT)("TC_PRINT_DEFAULT"))
            _印刷情報 = db.Load(Of TC_年間指導計画印刷情報)("TC_年間指導計画印刷情報")
        End Sub

        Public Function FindData(formName As String) As TC_PRINT_DEFAULT
            Return Find(Function(p) p.FormName = formName)
        End Function

        ''' <summary>学年の印刷設定（無ければ既定値で作る）</summary>
        Public Function 年間指導計画印刷情報(tc As TC, nen As Integer) As TC_年間指導計画印刷情報
            Dim P = _印刷情報.Find(Function(x) x.Nen = nen)
            If P Is Nothing Then
                P = New TC_年間指導計画印刷情報 With {.Nen = nen, .印刷日 = True, .合計出力 = True}
                _印刷情報.Add(P)
            End If
            Return P
        End Function
    End Class

#End Region

#Region "TCN（単元・分類・道徳・学期）"

    Public Class TCN
        Public TC As TC
        Public L_TC_KYOUKASHO_TANGEN As New LIST_TC_KYOUKASHO_TANGEN
        Public L_TC_KYOKASHO_BUNRUI_KOMOKU As New LIST_TC_KYOKASHO_BUNRUI_KOMOKU
        Public L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU As New LIST_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU
        Public L_TC_BUNRUI_KOMOKU As New LIST_TC_BUNRUI_KOMOKU
        Public L_TC_DOTOKU_NAIYO_KOMOKU As New LIST_TC_DOTOKU_NAIYO_KOMOKU
        Public L_TC_PERIOD As New LIST_TC_PERIOD
        Public L_TC_PERIOD_WEEK As New LIST_TC_PERIOD_WEEK

        ''' <summary>すべて読み直す</summary>
        Public Sub ProcNew(menu As ComShare.CS.clsCst.メニューNO, db As clsDB, sy As SY, tc As TC, kbn As String, n As Integer, b1 As Boolean, b2 As Boolean)
            Me.TC = tc
            L_TC_KYOUKASHO_TANGEN.Reload(db, kbn, String.Empty)
            L_TC_KYOKASHO_BUNRUI_KOMOKU.Reload(db)
            L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU.Reload(db)
            L_TC_BUNRUI_KOMOKU.Clear()
            L_TC_BUNRUI_KOMOKU.AddRange(db.Load(Of TC_BUNRUI_KOMOKU)("TC_BUNRUI_KOMOKU").OrderBy(Function(b) b.HyojiJun))
            L_TC_DOTOKU_NAIYO_KOMOKU.Clear()
            L_TC_DOTOKU_NAIYO_KOMOKU.AddRange(db.Load(Of TC_DOTOKU_NAIYO_KOMOKU)("TC_DOTOKU_NAIYO_KOMOKU"))
            L_TC_PERIOD.Reload(kbn)
            L_TC_PERIOD_WEEK.ReSelectList(db, kbn)
        End Sub

        ''' <summary>年度（G_Nendo）のその月にかかる学期</summary>
        Public Function GetGaki(tc As TC, month As Integer) As List(Of SY_GAKI)
            Dim F As New Date(clsGlobal.G_Nendo + If(month <= 3, 1, 0), month, 1)
            Dim T As Date = F.AddMonths(1).AddDays(-1)
            Return L_TC_PERIOD.LIST.Where(Function(p) p.FromDate <= T AndAlso p.ToDate >= F).OrderBy(Function(p) p.Gaki).Select(Function(p) New SY_GAKI With {.Gaki = p.Gaki}).ToList
        End Function
    End Class

    ''' <summary>教科書単元（学校の単元表、年度ごと）。SubjectSeqNoは科目連番変換の値</summary>
    Public Class TC_KYOUKASHO_TANGEN
        Public Property Nendo As Integer
        Public Property Nen As Integer
        Public Property SubjectCd As Integer
        Public Property SubjectSeqNo As Integer
        Public Property KyoukashoTangenCd As Integer
        Public Property BunkatuNo As Integer
        Public Property TangenNm As String
        Public Property Jisuu As Decimal
        Public Property JisakuFlg As Integer
        Public Property SakujoFlg As Integer
        Public Property HyojiJun As Integer
    End Class

    ''' <summary>G_Nendoの単元（学年・科目番号・表示順に並べて持つ）</summary>
    Public Class LIST_TC_KYOUKASHO_TANGEN
        Inherits List(Of TC_KYOUKASHO_TANGEN)

        Private Const C_TABLE As String = "TC_KYOUKASHO_TANGEN"
        Private _lastCd As Integer

        Private Sub 並べ替え()
            Dim L = Me.OrderBy(Function(t) t.Nen).ThenBy(Function(t) t.SubjectSeqNo).ThenBy(Function(t) t.HyojiJun).ToList
            Clear()
            AddRange(L)
        End Sub

        Private Shared Function 今年度(r As DataRow, nen As Integer) As Boolean
            Return CInt(r("Nendo")) = clsGlobal.G_Nendo AndAlso CInt(r("Nen")) = nen
        End Function

        ''' <summary>学年・科目の単元（表示順）。seqが-1なら科目番号を問わない</summary>
        Public Function FindList(nen As Integer, seq As Integer, subjectCd As Integer) As List(Of TC_KYOUKASHO_TANGEN)
            Return FindAll(Function(t) t.Nen = nen AndAlso t.SubjectCd = subjectCd AndAlso (seq = -1 OrElse t.SubjectSeqNo = seq)).OrderBy(Function(t) t.HyojiJun).ToList
        End Function

        Public Sub ClearByNen(nen As Integer)
            RemoveAll(Function(t) t.Nen = nen)
        End Sub

        Public Sub DeleteData(db As clsDB, kbn As String, nen As Integer, subjectCd As Integer, subjectNo As Integer)
            db.Delete(C_TABLE, Function(r) 今年度(r, nen) AndAlso CInt(r("SubjectCd")) = subjectCd AndAlso CInt(r("SubjectSeqNo")) = subjectNo)
        End Sub

        Public Sub DeleteData(db As clsDB, kbn As String, nen As Integer)
            db.Delete(C_TABLE, Function(r) 今年度(r, nen))
        End Sub

        ''' <summary>学年の単元を書き込む（その学年の今年度の行は置き換え）</summary>
        Public Sub InsertAll(db As clsDB, kbn As String, nen As Integer)
            並べ替え()
            Dim L = FindAll(Function(t) t.Nen = nen)
            L.ForEach(Sub(t) t.Nendo = clsGlobal.G_Nendo)
            db.Save(C_TABLE, L, Function(r) Not 今年度(r, nen))
        End Sub

        Public Sub Reload(db As clsDB, kbn As String, str As String)
            Clear()
            AddRange(SelectNendo(db, clsGlobal.G_Nendo))
            並べ替え()
        End Sub

        ''' <summary>指定年度の単元（前年度の読込用）</summary>
        Public Function SelectNendo(db As clsDB, nendo As Integer) As List(Of TC_KYOUKASHO_TANGEN)
            Return db.Load(Of TC_KYOUKASHO_TANGEN)(C_TABLE).FindAll(Function(t) t.Nendo = nendo)
        End Function

        ''' <summary>自作単元の新しいコード</summary>
        Public Function NewTangenCd() As Integer
            _lastCd = Math.Max(_lastCd, Me.Select(Function(t) t.KyoukashoTangenCd).DefaultIfEmpty(0).Max) + 1
            Return _lastCd
        End Function
    End Class

    ''' <summary>学年ごとに書き込む表（単元と分類・内容項目の結び付き）</summary>
    Public Class LIST_NEN(Of T As New)
        Inherits List(Of T)

        Private ReadOnly _table As String

        Public Sub New(table As String)
            _table = table
        End Sub

        Public Sub Reload(db As clsDB)
            Clear()
            AddRange(db.Load(Of T)(_table))
        End Sub

        Public Sub ClearByNen(nen As Integer)
            RemoveAll(Function(x) CObj(x).Nen = nen)
        End Sub

        ''' <summary>学年の行を書き込む（その学年の行は置き換え）</summary>
        Public Sub InsertAll(db As clsDB, kbn As String, nen As Integer, str As String)
            db.Save(_table, FindAll(Function(x) CObj(x).Nen = nen), Function(r) CInt(r("Nen")) <> nen)
        End Sub
    End Class

    ''' <summary>単元と分類項目の結び付き</summary>
    Public Class TC_KYOKASHO_BUNRUI_KOMOKU
        Public Property Nen As Integer
        Public Property KyoukashoTangenCd As Integer
        Public Property BunkatuNo As Integer
        Public Property BunruiId As Integer
    End Class

    Public Class LIST_TC_KYOKASHO_BUNRUI_KOMOKU
        Inherits LIST_NEN(Of TC_KYOKASHO_BUNRUI_KOMOKU)

        Public Sub New()
            MyBase.New("TC_KYOKASHO_BUNRUI_KOMOKU")
        End Sub

        Public Function GetBunruiId(cd As Integer, no As Integer) As List(Of Integer)
            Return FindAll(Function(b) b.KyoukashoTangenCd = cd AndAlso b.BunkatuNo = no).Select(Function(b) b.BunruiId).ToList
        End Function
    End Class

    ''' <summary>単元と道徳内容項目の結び付き</summary>
    Public Class TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU
        Public Property Nen As Integer
        Public Property KyoukashoTangenCd As Integer
        Public Property BunkatuNo As Integer
        Public Property DotokuId As Integer
    End Class

    Public Class LIST_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU
        Inherits LIST_NEN(Of TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU)

        Public Sub New()
            MyBase.New("TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU")
        End Sub

        Public Function GetDotokuiId(cd As Integer, no As Integer) As List(Of Integer)
            Return FindAll(Function(b) b.KyoukashoTangenCd = cd AndAlso b.BunkatuNo = no).Select(Function(b) b.DotokuId).ToList
        End Function
    End Class

    ''' <summary>分類項目（カテゴリー）</summary>
    Public Class TC_BUNRUI_KOMOKU
        Public Property BunruiId As Integer
        Public Property BunruiNm As String
        Public Property HyojiJun As Integer
    End Class

    Public Class LIST_TC_BUNRUI_KOMOKU
        Inherits List(Of TC_BUNRUI_KOMOKU)

        Public Sub Update(db As clsDB, kbn As String)
            db.Save("TC_BUNRUI_KOMOKU", Me, Function(r) False)
            ' 無くなった分類と単元の結び付きも消す（データベースの削除と同じ）
            db.Delete("TC_KYOKASHO_BUNRUI_KOMOKU", Function(r) Not Exists(Function(b) b.BunruiId = CInt(r("BunruiId"))))
        End Sub

        ''' <summary>新しいID：手元とデータの両方で使われていないもの（データベースの採番と同じ）</summary>
        Public Function NewId(db As clsDB) As Integer
            Dim id As Integer = 0
            For Each B As TC_BUNRUI_KOMOKU In Me.Concat(db.Load(Of TC_BUNRUI_KOMOKU)("TC_BUNRUI_KOMOKU"))
                id = Math.Max(id, B.BunruiId)
            Next
            Return id + 1
        End Function
    End Class

    ''' <summary>道徳の内容項目</summary>
    Public Class TC_DOTOKU_NAIYO_KOMOKU
        Public Property DotokuId As Integer
        Public Property Nen As Integer
        ''' <summary>例 "A(1)"</summary>
        Public Property Nerai As String
        Public Property Name As String
    End Class

    Public Class LIST_TC_DOTOKU_NAIYO_KOMOKU
        Inherits List(Of TC_DOTOKU_NAIYO_KOMOKU)

        Public Function FindListByNen(nen As Integer) As List(Of TC_DOTOKU_NAIYO_KOMOKU)
            Return FindAll(Function(d) d.Nen = nen)
        End Function
    End Class

    ''' <summary>学期（1行が1学期。Gakisei 1 = 3学期制、2 = 2学期制）</summary>
    Public Class TC_PERIOD
        Public Property Gakisei As Integer
        Public Property Gaki As Integer
        Public Property FromDate As Date
        Public Property ToDate As Date
    End Class

    Public Class LIST_TC_PERIOD
        Public LIST As New List(Of TC_PERIOD)

        Public Sub Reload(kbn As String)
            LIST = DBGlobal.G_DB.Load(Of TC_PERIOD)("TC_PERIOD").OrderBy(Function(p) p.Gaki).ToList
        End Sub
    End Class

    ''' <summary>学期中の週（各週の月曜日）</summary>
    Public Class LIST_TC_PERIOD_WEEK
        Inherits List(Of Date)

        Public Sub ReSelectList(db As clsDB, kbn As String)
            Clear()
            For Each p In db.Load(Of TC_PERIOD)("TC_PERIOD")
                Dim d As Date = p.FromDate.AddDays(-((p.FromDate.DayOfWeek + 6) Mod 7))
                Do While d <= p.ToDate
                    Add(d)
                    d = d.AddDays(7)
                Loop
            Next
        End Sub
    End Class

#End Region

End Namespace
