' Stand-in for the suite's ComLib.DB library (database connection), over the plain XML store.
Imports System.Data
Imports System.Globalization

Namespace ComLib.DB

    ''' <summary>
    ''' XMLファイル1つをデータベースとして扱う。DSが中身、ファイルへはCommitで書き込む。
    ''' 表は行の要素、列はその属性（値はすべて文字列）。
    ''' </summary>
    Public Class clsDB

        Public DS As DataSet
        Private _path As String
        Private _snap As DataSet

        Public Sub Connect()
            Connect(ComDB.DBGlobal.P_DataFile, False)
        End Sub

        ' 同じファイルに接続済みなら何もしない（DisConnectなしの再接続も可）
        Public Sub Connect(path As String, blnReadOnly As Boolean)
            If DS IsNot Nothing AndAlso path = _path Then Return
            _path = path
            DS = New DataSet
            DS.ReadXml(path)
        End Sub

        Public Sub DisConnect(blnClose As Boolean)
            _snap = Nothing
        End Sub

        Public Sub BeginTransaction()
            _snap = DS.Copy()
        End Sub

        Public Sub Commit()
            DS.WriteXml(_path)
            _snap = Nothing
        End Sub

        ' BeginTransaction時点の内容に戻す（ファイルはそのまま）
        Public Sub RollBack()
            If _snap IsNot Nothing Then DS = _snap
            _snap = Nothing
        End Sub

        ''' <summary>表の全行を読む（列名と同じ名前のプロパティに変換して設定）</summary>
        Public Function Load(Of T As New)(table As String) As List(Of T)
            Dim L As New List(Of T)
            If Not DS.Tables.Contains(table) Then Return L
            Dim tb As DataTable = DS.Tables(table)
            For Each r As DataRow In tb.Rows
                Dim o As New T
                For Each p As Reflection.PropertyInfo In GetType(T).GetProperties()
                    If p.CanWrite AndAlso tb.Columns.Contains(p.Name) AndAlso r(p.Name).ToString <> "" Then
                        p.SetValue(o, Convert.ChangeType(r(p.Name), p.PropertyType, CultureInfo.InvariantCulture))
                    End If
                Next
                L.Add(o)
            Next
            Return L
        End Function

        ''' <summary>keepがFalseの行を消してから、itemsを行として追加する</summary>
        Public Sub Save(Of T)(table As String, items As IEnumerable(Of T), keep As Func(Of DataRow, Boolean))
            If Not DS.Tables.Contains(table) Then DS.Tables.Add(table)
            Dim tb As DataTable = DS.Tables(table)
            For Each r As DataRow In tb.Select()
                If Not keep(r) Then r.Delete()
            Next
            Dim props = GetType(T).GetProperties().Where(Function(p) Type.GetTypeCode(p.PropertyType) <> TypeCode.Object).ToList
            For Each o As T In items.ToList
                Dim r As DataRow = tb.NewRow
                For Each p As Reflection.PropertyInfo In props
                    If Not tb.Columns.Contains(p.Name) Then tb.Columns.Add(p.Name).ColumnMapping = MappingType.Attribute
                    Dim v As Object = p.GetValue(o)
                    r(p.Name) = If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd"), Convert.ToString(v, CultureInfo.InvariantCulture))
                Next
                tb.Rows.Add(r)
            Next
            tb.AcceptChanges()
        End Sub

        ''' <summary>matchがTrueの行を消す</summary>
        Public Sub Delete(table As String, match As Func(Of DataRow, Boolean))
            Save(table, New Object() {}, Function(r) Not match(r))
        End Sub

    End Class

End Namespace
