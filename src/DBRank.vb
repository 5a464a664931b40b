' Reads and writes rows of the 画像ランクマスタ table through the SQL helpers of DBWrapper. Each row is
' identified by 番号 together with 切替フラグ. Every method builds its SQL text by concatenation and
' passes it to AdapterFill, ExecuteScalar or ExecuteNonQuery. A failure comes back as Nothing, -1
' or False instead of an exception. Write methods open a transaction on the instance's connection,
' commit on success and roll back on failure. AddRankList puts all its inserts under one
' transaction through AddRankEach, and GetMaxRankNumber and GetMaxSortNumber supply the next
' values for a new row.
Imports System.Text
Imports System.Data
Imports System.Data.OleDb

''' <summary>
''' ランクマスタを扱うクラォアス
''' </summary>
''' <remarks></remarks>
''' <history>
''' 2017/05/11　新規作成
''' </history>
Public Class DBRank
    Inherits DBWrapper

    ''' <summary>
    ''' NEW　☆★☆★☆★
    ''' </summary>
    ''' <param name="conn">接続インスタンス</param>
    ''' <param name="tran">トランザクションインスタンス</param>
    ''' <remarks></remarks>
    Public Sub New(Optional ByVal conn As OleDbConnection = Nothing, Optional ByVal tran As OleDbTransaction = Nothing)
        ' Passing Nothing for conn makes the base class open and own a new connection; a
        ' connection and transaction that are passed in are shared with the caller.
        MyBase.New(conn, tran)
    End Sub

    ''' <summary>
    ''' インスタンス破棄
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DBClose()
        ' AllClose disposes any transaction and closes the connection, even one that was passed to
        ' the constructor, so a shared connection cannot be used after this call.
        MyBase.AllClose()
    End Sub

    ''' <summary>
    ''' ランクマスタデータを取得します。（検索用）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2017/07/22 優しい画像コメント対応
    ''' 2017/09/12 デフォルト引数追加
    ''' </history>
    Public Function GetRankSrch(ByVal number As Long, Optional sValue As String = "") As DataTable

        Dim sql As StringBuilder = New StringBuilder
        Dim dtRtn As DataTable = New DataTable

        'SQL文設定
        sql.AppendLine("SELECT")
        sql.AppendLine("  番号, ")
        sql.AppendLine("  切替フラグ, ")
        sql.AppendLine("  ランク名称, ")
        sql.AppendLine("  表示順位 ")
        sql.AppendLine("FROM")
        sql.AppendLine("  画像ランクマスタ ")
        sql.AppendLine("WHERE")
        ' number is a Long, so it is appended as a bare numeric literal; only rows with this 切替フラグ
        ' are returned.
        sql.AppendLine("  切替フラグ = " & number)

        ' An empty sValue, which is the default, skips the name filter and returns every rank for
        ' the flag. Otherwise the name must match exactly, with each single quote doubled so the
        ' value stays inside the SQL string literal.
        If sValue <> String.Empty Then
            sql.AppendLine("  AND ランク名称 = '" & Replace(sValue, "'", "''") & "'")
        End If

        ' Rows come back in ascending 表示順位, the order the list is shown in.
        sql.AppendLine(" ORDER BY 表示順位 ASC")

        Try
            'SQL実行
            dtRtn = MyBase.AdapterFill(sql.ToString)
            Return dtRtn
        Catch ex As Exception
            ' AdapterFill logs and rethrows, so a query failure arrives here; callers get Nothing
            ' rather than an empty table and must test for it.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' ランクマスタデータを取得します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2017.07.12  セッションマスタを元に作成
    ''' </history>
    Public Function GetRankMst(changeFlagNumber As Long) As DataTable

        Dim sql As StringBuilder = New StringBuilder
        Dim dtRtn As DataTable = New DataTable

        'SQL文設定
        sql.AppendLine("SELECT")
        sql.AppendLine("  番号, ")
        sql.AppendLine("  切替フラグ, ")
        sql.AppendLine("  ランク名称, ")
        sql.AppendLine("  表示順位 ")
        sql.AppendLine("FROM")
        sql.AppendLine("  画像ランクマスタ ")
        sql.AppendLine("WHERE")
        ' Same columns and order as GetRankSrch with no name filter, that is, every rank for the
        ' given 切替フラグ.
        sql.AppendLine("  切替フラグ = " & changeFlagNumber & "")
        sql.AppendLine("ORDER BY 表示順位 ASC")


        Try
            'SQL実行
            dtRtn = MyBase.AdapterFill(sql.ToString)
            Return dtRtn
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' ランクマスタに新規追加
    ''' </summary>
    ''' <param name="info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2017.7.20
    ''' </history>
    Public Function AddRankMst(info As MstRankInfo) As Boolean

        Dim sql As StringBuilder = New StringBuilder

        'SQL文設定
        sql.AppendLine("INSERT ")
        sql.AppendLine("INTO 画像ランクマスタ(番号, 切替フラグ, ランク名称, 表示順位) ")
        ' Numbers go in as bare literals and RankName is quoted with its single quotes doubled,
        ' e.g. it's becomes 'it''s'.
        sql.AppendLine("VALUES (" & info.RankNumber & ", " & info.ChangeFlagNumber & ", '" & Replace(info.RankName, "'", "''") & "', " & info.SortNumber & ")")

        Try
            '登録SQL実行
            MyBase.BeginTransaction()
            MyBase.ExecuteNonQuery(sql.ToString)
            MyBase.Comit()
            Return True

        Catch ex As Exception
            ' RollBack logs and rethrows its own failure; when that happens the exception escapes
            ' and False is not returned.
            MyBase.RollBack()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' ランクマスタの更新を行う
    ''' </summary>
    ''' <param name="info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2017/07/20  ランクマスタ更新処理追加
    ''' </history>
    Public Function UpdateRankMst(info As MstRankInfo) As Boolean

        Dim sql As StringBuilder = New StringBuilder

        sql.AppendLine("UPDATE 画像ランクマスタ ")
        sql.AppendLine("SET")
        sql.AppendLine("  番号 = " & info.RankNumber & ",")
        sql.AppendLine("  切替フラグ = " & info.ChangeFlagNumber & ",")
        sql.AppendLine("  ランク名称 = '" & Replace(info.RankName, "'", "''") & "',")
        sql.AppendLine("  表示順位 = " & info.SortNumber & " ")
        sql.AppendLine("WHERE")
        ' 番号 and 切替フラグ appear in both SET and WHERE with the same values, so they select the row
        ' and stay unchanged; only ランク名称 and 表示順位 change. If no row matches, nothing is updated
        ' and True is still returned.
        sql.AppendLine("  番号 = " & info.RankNumber & " AND")
        sql.AppendLine("  切替フラグ = " & info.ChangeFlagNumber)

        Try
            '登録SQL実行
            MyBase.BeginTransaction()
            MyBase.ExecuteNonQuery(sql.ToString)
            MyBase.Comit()
            Return True

        Catch ex As Exception
            MyBase.RollBack()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' ランクマスタ削除
    ''' </summary>
    ''' <param name="rankNumber">番号</param>
    ''' <param name="changeFlagNumber">切替フラグ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteRankMst(rankNumber As Long, changeFlagNumber As Long) As Boolean

        Dim sql As StringBuilder = New StringBuilder()
        ' Deletes the rows matching both key parts; when none match, the statement still succeeds
        ' and True is returned.
        sql.AppendLine("DELETE FROM 画像ランクマスタ WHERE 番号 =" & rankNumber & " AND 切替フラグ =" & changeFlagNumber & "")

        Try
            '登録SQL実行
            MyBase.BeginTransaction()
            MyBase.ExecuteNonQuery(sql.ToString)
            MyBase.Comit()
            Return True

        Catch ex As Exception
            MyBase.RollBack()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' MAXランク番号を算出する
    ''' </summary>
    ''' <param name="changeFlagNumber">切替フラグ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMaxRankNumber(changeFlagNumber As Long) As Long

        Dim sql As New StringBuilder
        sql.AppendLine("SELECT")
        ' SWITCH is the Access SQL conditional. With no rows for the flag, MAX is NULL and the
        ' result is 1; otherwise it is MAX+1, e.g. existing 番号 1, 2 and 5 give 6. Numbering is
        ' counted separately for each 切替フラグ.
        sql.AppendLine("  SWITCH(MAX(番号) IS NULL,1,True, MAX(番号) +1) AS RANK_NUMBER")
        sql.AppendLine("FROM")
        sql.AppendLine("  画像ランクマスタ ")
        sql.AppendLine("WHERE")
        sql.AppendLine("  切替フラグ = " & changeFlagNumber)

        Try
            'SQL実行
            Dim rtn As Long
            ' ExecuteScalar returns an Integer, which widens to Long here; -1 in the catch marks
            ' any failure.
            rtn = MyBase.ExecuteScalar(sql.ToString)
            Return rtn
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' MAX表示順位を算出する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMaxSortNumber(changeFlagNumber As Long) As Long

        Dim sql As New StringBuilder
        sql.AppendLine("SELECT")
        ' Same rule applied to 表示順位: an empty flag group gives 1, otherwise one past the largest
        ' value, so a new row sorts to the bottom.
        sql.AppendLine("  SWITCH(MAX(表示順位) IS NULL,1,True, MAX(表示順位) +1) AS SORT_NUMBER")
        sql.AppendLine("FROM")
        sql.AppendLine("  画像ランクマスタ ")
        sql.AppendLine("WHERE")
        sql.AppendLine("  切替フラグ = " & changeFlagNumber)

        Try
            'SQL実行
            Dim rtn As Long
            rtn = MyBase.ExecuteScalar(sql.ToString)
            Return rtn
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' 表示順位の更新を行う
    ''' </summary>
    ''' <param name="hTable">キー　---> 番号　、　値 ---> 表示順位　　の連想配列</param>
    ''' <param name="changeFlagNumber">切替フラグ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateDisplayOrder(hTable As Hashtable, changeFlagNumber As Integer) As Boolean

        Try
            ' One transaction covers every row, so the display order is either fully rewritten or,
            ' if any update throws, fully rolled back.
            MyBase.BeginTransaction()
            For Each key In hTable.Keys

                Dim sql As StringBuilder = New StringBuilder

                'SQL文設定
                sql.AppendLine("UPDATE 画像ランクマスタ SET	")
                ' Each Hashtable entry maps 番号 to its new 表示順位. Both are converted with CLng, so a
                ' non-numeric key or value throws and triggers the rollback. Example: {3: 1, 1: 2}
                ' moves rank 3 to the top and rank 1 to second.
                sql.AppendLine("	表示順位 = " & CLng(hTable(key)) & "")
                sql.AppendLine("WHERE	")
                sql.AppendLine("	番号 = " & CLng(key.ToString) & " AND")
                ' Limits each update to the current flag group, because GetMaxRankNumber assigns
                ' 番号 separately per flag.
                sql.AppendLine("	切替フラグ = " & changeFlagNumber)
                MyBase.ExecuteNonQuery(sql.ToString)

            Next

            MyBase.Comit()
            Return True

        Catch ex As Exception
            MyBase.RollBack()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' ランクマスタ一覧を登録する
    ''' </summary>
    ''' <param name="list"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddRankList(list As List(Of MstRankInfo)) As Boolean

        Try
            ' Every AddRankEach insert picks up this transaction through the base class; an empty
            ' list commits nothing and returns True.
            MyBase.BeginTransaction()

            For Each item In list
                ' Pauses 10 milliseconds before each insert, so a list of n items takes at least n
                ' times 10 ms.
                System.Threading.Thread.Sleep(10)
                AddRankEach(item)
            Next

            MyBase.Comit()
            Return True

        Catch ex As Exception
            ' Any insert failure rolls back every row of the list inserted so far.
            MyBase.RollBack()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' ランクマスタを新規追加する
    ''' </summary>
    ''' <param name="info">マスタ情報クラス</param>
    ''' <remarks></remarks>
    Private Sub AddRankEach(info As MstRankInfo)

        Dim sql As StringBuilder = New StringBuilder

        'SQL文設定
        sql.AppendLine("INSERT ")
        sql.AppendLine("INTO 画像ランクマスタ(番号, 切替フラグ, ランク名称, 表示順位) ")
        ' Builds the same INSERT as AddRankMst but neither begins nor commits a transaction; it
        ' relies on the one opened by the caller.
        sql.AppendLine("VALUES (" & info.RankNumber & ", " & info.ChangeFlagNumber & ", '" & Replace(info.RankName, "'", "''") & "', " & info.SortNumber & ")")

        Try
            '登録SQL実行
            MyBase.ExecuteNonQuery(sql.ToString)

        Catch ex As Exception
            ' Rethrowing lets the catch in AddRankList perform the rollback for the whole list.
            Throw
        End Try

    End Sub

End Class
