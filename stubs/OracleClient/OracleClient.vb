'*****************************************************************************************************************
'* System.Data.OracleClient の代替（スタブ）: Oracle サーバーはここでは用意できないため、
'* 同名のクラスで SQL を SQLite（Mono.Data.Sqlite）に渡して実行する。
'* NVL と外部結合記号 (+) は実行前に SQLite の形（IFNULL / LEFT JOIN ... ON）へ変換する。
'*****************************************************************************************************************
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.OracleClient

    Public Class OracleConnection
        Public Property ConnectionString As String = ""
        Friend mcnn As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strConnect As String)
            ConnectionString = strConnect
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnn Is Nothing Then Return ConnectionState.Closed
                Return mcnn.State
            End Get
        End Property

        '*** Data Source のファイルを開く（無い時はサーバーに繋がらない時と同じくエラー）
        Public Sub Open()
            Dim strFile As String = Regex.Match(ConnectionString, "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value.Trim
            If strFile <> "" Then strFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strFile)
            If strFile = "" OrElse Not File.Exists(strFile) Then
                Throw New Exception("ORA-12154: データベースに接続できません (" & strFile & ")")
            End If
            mcnn = New SqliteConnection("Data Source=" & strFile)
            mcnn.Open()
        End Sub

        Public Sub Close()
            If mcnn IsNot Nothing Then mcnn.Close()
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            ' Before Open has run, mcnn is Nothing, so this throws NullReferenceException, whereas
            ' the real OracleConnection raises InvalidOperationException for a connection that is
            ' not open.
            Return New OracleTransaction(mcnn.BeginTransaction())
        End Function
    End Class

    Public Class OracleTransaction
        Friend mtrn As SqliteTransaction

        Friend Sub New(ByVal trn As SqliteTransaction)
            mtrn = trn
        End Sub

        Public Sub Commit()
            mtrn.Commit()
        End Sub

        Public Sub Rollback()
            mtrn.Rollback()
        End Sub
    End Class

    Public Class OracleParameter
        Public ParameterName As String
        Public Value As Object
    End Class

    Public Class OracleParameterCollection
        Inherits List(Of OracleParameter)

        Public Function AddWithValue(ByVal strName As String, ByVal objValue As Object) As OracleParameter
            Dim prm As New OracleParameter With {.ParameterName = strName, .Value = objValue}
            Add(prm)
            Return prm
        End Function
    End Class

    Public Class OracleCommand
        Public Property CommandText As String
        Public Property Connection As OracleConnection
        Public Property Transaction As OracleTransaction
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection, Optional ByVal trn As OracleTransaction = Nothing)
            CommandText = strSQL
            Connection = cnn
            Transaction = trn
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = fncSqlite()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = fncSqlite()
                Return fncValue(cmd.ExecuteScalar())
            End Using
        End Function

        '*** SQLite のコマンドを作る（SQL 変換、バインド変数 :NAME）
        Friend Function fncSqlite() As SqliteCommand
            Dim cmd As New SqliteCommand(fncSQL_Convert(CommandText), Connection.mcnn)
            If Transaction IsNot Nothing Then cmd.Transaction = Transaction.mtrn
            For Each prm As OracleParameter In Parameters
                Dim obj As Object = prm.Value
                If obj Is Nothing Then obj = DBNull.Value
                ' Unlike the real provider, which binds a Decimal as an Oracle NUMBER, this stub
                ' sends a whole Decimal as Long and any other Decimal as Double, so 12.5D is bound
                ' as the Double 12.5 and fractions keep only Double precision.
                If TypeOf obj Is Decimal Then obj = If(CDec(obj) = Decimal.Truncate(CDec(obj)), CObj(CLng(obj)), CObj(CDbl(obj)))
                cmd.Parameters.AddWithValue(":" & prm.ParameterName.TrimStart(":"c), obj)
            Next
            Return cmd
        End Function

        '*** 数値は Oracle と同じく Decimal で返す
        Friend Shared Function fncValue(ByVal obj As Object) As Object
            If obj IsNot Nothing AndAlso Not TypeOf obj Is String AndAlso IsNumeric(obj) Then Return CDec(obj)
            Return obj
        End Function

#Region "Oracle SQL → SQLite SQL"
        '*** NVL → IFNULL、FROM 表 別名, ... WHERE の (+) 条件 → LEFT JOIN 表 別名 ON 条件
        Friend Shared Function fncSQL_Convert(ByVal strSQL As String) As String
            Const IC As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
            strSQL = Regex.Replace(strSQL, "\bNVL\s*\(", "IFNULL(", IC)
            If Not strSQL.Contains("(+)") Then Return strSQL

            Dim strMask As String = fncMask(strSQL)
            Dim mat As Match = Regex.Match(strMask, "\bFROM\b(.*?)\bWHERE\b(.*?)(\b(GROUP|ORDER|HAVING|UNION)\b.*)?$", IC)
            If Not mat.Success Then Return strSQL
            Dim g1 As Group = mat.Groups(1), g2 As Group = mat.Groups(2)

            '--- 表の一覧（別名 → "表 別名"）
            Dim lst表 As New List(Of String()), p As Integer = g1.Index
            For Each m As Match In Regex.Matches(g1.Value & ",", ",")
                Dim str表 As String = strSQL.Substring(p, g1.Index + m.Index - p).Trim
                Dim str語() As String = Regex.Split(str表, "\s+")
                lst表.Add({str語(str語.Length - 1).ToUpper, str表})
                p = g1.Index + m.Index + 1
            Next

            '--- WHERE をトップレベルの AND で分ける（BETWEEN x AND y は分けない）
            Dim lst条件 As New List(Of String), dic結合 As New Dictionary(Of String, List(Of String))
            p = g2.Index
            For Each m As Match In Regex.Matches(g2.Value & " AND ", "\bAND\b", IC)
                Dim i As Integer = g2.Index + Math.Min(m.Index, g2.Length)
                Dim str条件 As String = strSQL.Substring(p, i - p).Trim
                Dim strM As String = strMask.Substring(p, i - p)
                If Regex.IsMatch(strM, "\bBETWEEN\b", IC) AndAlso Not Regex.IsMatch(strM, "\bBETWEEN\b.*\bAND\b", IC) Then Continue For
                p = i + 3
                Dim m別名 As Match = Regex.Match(str条件, "(\w+)\s*\.\s*\w+\s*\(\+\)")
                If m別名.Success Then
                    Dim str別名 As String = m別名.Groups(1).Value.ToUpper
                    If Not dic結合.ContainsKey(str別名) Then dic結合(str別名) = New List(Of String)
                    dic結合(str別名).Add(str条件.Replace("(+)", ""))
                ElseIf str条件 <> "" Then
                    lst条件.Add(str条件)
                End If
            Next

            '--- FROM 内部結合の表, ... LEFT JOIN 外部結合の表 ON 条件
            Dim strFrom As String = String.Join(", ", lst表.Where(Function(t) Not dic結合.ContainsKey(t(0))).Select(Function(t) t(1)))
            For Each t As String() In lst表.Where(Function(x) dic結合.ContainsKey(x(0)))
                strFrom &= " LEFT JOIN " & t(1) & " ON " & String.Join(" AND ", dic結合(t(0)))
            Next
            Return strSQL.Substring(0, mat.Index) & " FROM " & strFrom &
                If(lst条件.Count > 0, " WHERE " & String.Join(" AND ", lst条件), "") & " " & strSQL.Substring(g2.Index + g2.Length)
        End Function

        '*** 括弧と引用符の中を "_" に置き換えた同じ長さの文字列（トップレベルの語を探すため）
        Private Shared Function fncMask(ByVal strSQL As String) As String
            Dim sb As New Text.StringBuilder(strSQL), intDepth As Integer, blnQuote As Boolean
            For i As Integer = 0 To strSQL.Length - 1
                Dim c As Char = strSQL(i)
                If c = "'"c Then blnQuote = Not blnQuote
                If Not blnQuote AndAlso c = ")"c Then intDepth -= 1
                If blnQuote OrElse intDepth > 0 Then sb(i) = "_"c
                If Not blnQuote AndAlso c = "("c Then intDepth += 1
            Next
            Return sb.ToString
        End Function
#End Region
    End Class

    Public Class OracleDataAdapter
        Private mcmd As OracleCommand

        Public Sub New(ByVal cmd As OracleCommand)
            mcmd = cmd
        End Sub

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            mcmd = New OracleCommand(strSQL, cnn)
        End Sub

        '*** 結果の行を DataTable に追加（NUMBER 列は Decimal、VARCHAR2 列は String）。戻値 追加行数
        Public Function Fill(ByVal dtb As DataTable) As Integer
            Dim lst行 As New List(Of Object())
            Using cmd As SqliteCommand = mcmd.fncSqlite(), rdr As SqliteDataReader = cmd.ExecuteReader()
                Dim n As Integer = rdr.FieldCount
                While rdr.Read()
                    Dim obj(n - 1) As Object
                    For i As Integer = 0 To n - 1
                        obj(i) = OracleCommand.fncValue(rdr.GetValue(i))
                    Next
                    lst行.Add(obj)
                End While
                Dim str列(n - 1) As String
                For i As Integer = 0 To n - 1
                    str列(i) = rdr.GetName(i)
                    If dtb.Columns.Contains(str列(i)) Then Continue For
                    Dim strType As String = rdr.GetDataTypeName(i).ToUpper
                    Dim k As Integer = i
                    Dim typ() As Type = lst行.Where(Function(r) Not IsDBNull(r(k))).Select(Function(r) r(k).GetType).Distinct.ToArray
                    dtb.Columns.Add(str列(i), If(strType.StartsWith("NUMBER"), GetType(Decimal),
                        If(strType.Contains("CHAR"), GetType(String), If(typ.Length = 1, typ(0), GetType(Object)))))
                Next
                For Each obj As Object() In lst行
                    Dim dr As DataRow = dtb.NewRow
                    For i As Integer = 0 To n - 1
                        dr(str列(i)) = obj(i)
                    Next
                    dtb.Rows.Add(dr)
                Next
            End Using
            Return lst行.Count
        End Function
    End Class

End Namespace
