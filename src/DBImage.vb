Imports System.Text
Imports System.data
Imports System.Data.OleDb

''' <summary>
''' Builds SQL text for the 画像マスタ table, and for a master table the caller names, then runs it
''' through the base-class members AdapterFill, ExecuteScalar and ExecuteNonQuery. Every read,
''' update and delete filters on DefineCommon._DreamBukkenNo, which MyApplication's startup handler
''' fills from the command line, so that value must be set before any method here runs. The insert
''' instead takes its property number from the MstImageInfo it is given. Reads return Nothing when
''' an exception is caught, and the scalar lookups return -1. Each write runs in its own
''' transaction: it commits on success, and on any exception it rolls back and returns False instead
''' of throwing.
''' </summary>
Public Class DBImage
    Inherits DBWrapper

    ''' <summary>
    ''' 基本クラスに接続とトランザクションを設定
    ''' </summary>
    ''' <param name="conn">接続クラス</param>
    ''' <param name="tran">トランザクションクラス</param>
    ''' <remarks>接続とトランザクションを指定してInsertを行う</remarks>
    Public Sub New(Optional ByVal conn As System.Data.OleDb.OleDbConnection = Nothing, _
                   Optional ByVal tran As System.Data.OleDb.OleDbTransaction = Nothing)
        ' Both arguments are forwarded unchanged, so a caller can share an existing connection and
        ' transaction or leave both as Nothing.
        MyBase.New(conn, tran)
    End Sub


    Public Sub DBClose()
        ' Call this when the caller has finished with the object; AllClose is the only cleanup
        ' step this class exposes.
        AllClose()
    End Sub

    ''' <summary>
    ''' 物件マスタ情報
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDreamMst(tbl As String) As DataTable
        Dim sb As New StringBuilder
        Dim data As New DataTable

        sb.AppendLine("SELECT")
        sb.AppendLine("  物件番号, ")
        sb.AppendLine("  物件分類, ")
        sb.AppendLine("  公開オプション, ")
        sb.AppendLine("  HP公開, ")
        sb.AppendLine("  種別 ")
        sb.AppendLine("FROM")
        ' The table name is placed into the SQL exactly as passed, so it must be a valid table
        ' name that has the five listed columns.
        sb.AppendLine("  " & tbl & " ")
        sb.AppendLine("WHERE")
        sb.AppendLine("  物件番号 = " & DefineCommon._DreamBukkenNo & "")
        Try
            ' A caught exception gives Nothing rather than an empty table, so callers must test
            ' for Nothing before reading rows.
            data = AdapterFill(sb.ToString())
            Return data
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' マスタ情報
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetImageMst(nSyu As Long, Optional order As String = "ASC") As DataTable
        Dim sb As New StringBuilder
        Dim Data As New DataTable

        sb.AppendLine("SELECT")
        sb.AppendLine("  ID, ")
        sb.AppendLine("  物件番号, ")
        sb.AppendLine("  種類, ")
        sb.AppendLine("  表示順, ")
        sb.AppendLine("  公開, ")
        sb.AppendLine("  画像公開, ")
        sb.AppendLine("  コメント, ")
        sb.AppendLine("  簡易コメント ")
        sb.AppendLine("FROM")
        sb.AppendLine("  画像マスタ ")
        sb.AppendLine("WHERE")
        sb.AppendLine("  物件番号 = " & DefineCommon._DreamBukkenNo & " AND ")
        sb.AppendLine("  種類 = " & nSyu & " ")
        ' The order text is appended directly after the sort column: the default "ASC" lists 表示順
        ' 1,2,3, and passing "DESC" gives 3,2,1.
        sb.AppendLine("ORDER BY 表示順 " & order)
        Try
            Data = AdapterFill(sb.ToString())
            Return Data
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 選択データ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectImageData(nSyu As Long, order As Long) As DataTable
        Dim sb As New StringBuilder
        Dim Data As New DataTable

        sb.AppendLine("SELECT")
        sb.AppendLine("  ID, ")
        sb.AppendLine("  物件番号, ")
        sb.AppendLine("  種類, ")
        sb.AppendLine("  表示順, ")
        sb.AppendLine("  公開, ")
        sb.AppendLine("  画像公開, ")
        sb.AppendLine("  コメント, ")
        sb.AppendLine("  簡易コメント ")
        sb.AppendLine("FROM")
        sb.AppendLine("  画像マスタ ")
        sb.AppendLine("WHERE")
        sb.AppendLine("  物件番号 = " & DefineCommon._DreamBukkenNo & " AND ")
        sb.AppendLine("  種類 = " & nSyu & " AND ")
        ' With a unique 表示順 per property and kind this returns at most one row; an order that does
        ' not exist gives an empty table, not Nothing.
        sb.AppendLine("  表示順 = " & order & "")
        Try
            Data = AdapterFill(sb.ToString())
            Return Data
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 画像情報のマスタ更新(削除時に使用)
    ''' </summary>
    ''' <param name="Order"></param>
    ''' <param name="nSyu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateImageOrder(Order As Long, nSyu As Integer) As Boolean
        Dim sb As New StringBuilder

        sb.AppendLine("UPDATE 画像マスタ ")
        sb.AppendLine("SET")
        ' Adds Order to 表示順 on every row of this property and kind, not only the rows after a
        ' removed image; for example, Order = -1 turns orders 1,2,3 into 0,1,2.
        sb.AppendLine("  表示順 = 表示順 + " & Order & " ")
        sb.AppendLine("WHERE")
        sb.AppendLine("  物件番号 = " & DefineCommon._DreamBukkenNo & " AND")
        sb.AppendLine("  種類 = " & nSyu)
        Try
            ' Begin, execute and commit run as one unit, so a failed statement is rolled back and
            ' reported as False.
            BeginTransaction()
            ExecuteNonQuery(sb.ToString())
            Comit()
            Return True
        Catch ex As Exception
            RollBack()
            Return False
        End Try
    End Function


    ''' <summary>
    ''' イメージ種別毎のNoを取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMaxImageNumber(nSyu As Long) As Long
        Dim sb As New StringBuilder

        sb.AppendLine("SELECT")
        ' SWITCH returns 1 when no rows match, because MAX is then NULL, and otherwise MAX+1; for
        ' example, orders 1,2,5 give 6.
        sb.AppendLine("  SWITCH(MAX(表示順) IS NULL,1,True, MAX(表示順) +1) AS IMAGE_NUMBER")
        sb.AppendLine("FROM")
        sb.AppendLine("  画像マスタ ")
        sb.AppendLine("WHERE")
        sb.AppendLine("  物件番号 = " & DefineCommon._DreamBukkenNo & " AND")
        sb.AppendLine("  種類 = " & nSyu)
        Try
            Dim retDb As Long
            ' The scalar result is converted to Long on assignment; a failure anywhere returns -1,
            ' which cannot collide with a real result of 1 or more.
            retDb = ExecuteScalar(sb.ToString())
            Return retDb
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' イメージの枚数を取得
    ''' </summary>
    ''' <param name="nSyu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetImageCount(nSyu As Long) As Long
        Dim sb As New StringBuilder

        sb.AppendLine("SELECT")
        ' COUNT(*) returns 0 for no matching rows, so a result of -1 can only mean the query
        ' failed.
        sb.AppendLine("  COUNT(*) ")
        sb.AppendLine("FROM")
        sb.AppendLine("  画像マスタ ")
        sb.AppendLine("WHERE")
        sb.AppendLine("  物件番号 = " & DefineCommon._DreamBukkenNo & " AND")
        sb.AppendLine("  種類 = " & nSyu)
        Try
            Dim retDb As Long
            retDb = ExecuteScalar(sb.ToString())
            Return retDb
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' 最大表示順のデータを取得
    ''' </summary>
    ''' <param name="nSyu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMaxImageOrder(nSyu As Long) As Long
        Dim sb As New StringBuilder

        sb.AppendLine("SELECT")
        ' Same as GetMaxImageNumber, but with no +1 and with 0 for an empty set: orders 1,2,5 give
        ' 5, and no rows give 0.
        sb.AppendLine("  SWITCH(MAX(表示順) IS NULL,0,True, MAX(表示順)) AS IMAGE_NUMBER")
        sb.AppendLine("FROM")
        sb.AppendLine("  画像マスタ ")
        sb.AppendLine("WHERE")
        sb.AppendLine("  物件番号 = " & DefineCommon._DreamBukkenNo & " AND")
        sb.AppendLine("  種類 = " & nSyu)
        Try
            Dim retDb As Long
            retDb = ExecuteScalar(sb.ToString())
            Return retDb
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' 画像情報の登録
    ''' </summary>
    ''' <param name="info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddImageMst(info As MstImageInfo) As Boolean
        Dim sb As New StringBuilder

        With info
            sb.AppendLine("INSERT ")
            sb.AppendLine("INTO 画像マスタ(物件番号, 種類, 表示順, 公開, 画像公開, コメント, 簡易コメント) ")
            ' Numeric fields go into the SQL unquoted, while both comments are wrapped in quotes
            ' with each ' doubled, so O'Neil becomes 'O''Neil'. ID is not written.
            sb.AppendLine("VALUES (" & .ImageMastBukkenNo & ", " & .ImageMastSyurui & ", " & .ImageMastOrder & ", " & .ImageMastHpOpen & ", " & .ImageMastMember & ", '" & Replace(.ImageMastComment, "'", "''") & "', '" & Replace(.ImageMastEasyComment, "'", "''") & "')")
            Try
                BeginTransaction()
                ExecuteNonQuery(sb.ToString())
                Comit()
                sb = Nothing
                Return True
            Catch ex As Exception
                RollBack()
                sb = Nothing
                Return False
            End Try
        End With

    End Function

    ''' <summary>
    ''' 画像情報のマスタ更新
    ''' </summary>
    ''' <param name="info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateImageData(info As MstImageInfo) As Boolean
        Dim sb As New StringBuilder

        sb.AppendLine("UPDATE 画像マスタ ")
        sb.AppendLine("SET")
        ' The row is found by ID and the current property number, yet 物件番号 is rewritten from info,
        ' so a differing ImageMastBukkenNo moves the row to that number.
        sb.AppendLine("  物件番号 = " & info.ImageMastBukkenNo & ",")
        sb.AppendLine("  種類 = " & info.ImageMastSyurui & ",")
        sb.AppendLine("  表示順 = " & info.ImageMastOrder & ",")
        sb.AppendLine("  公開 = " & info.ImageMastHpOpen & ",")
        sb.AppendLine("  画像公開 = " & info.ImageMastMember & ",")
        sb.AppendLine("  コメント = '" & Replace(info.ImageMastComment, "'", "''") & "',")
        sb.AppendLine("  簡易コメント = '" & Replace(info.ImageMastEasyComment, "'", "''") & "' ")
        sb.AppendLine("WHERE")
        sb.AppendLine("  物件番号 = " & DefineCommon._DreamBukkenNo & " AND")
        sb.AppendLine("  ID = " & info.ImageMastID)
        Try
            BeginTransaction()
            ExecuteNonQuery(sb.ToString())
            Comit()
            Return True
        Catch ex As Exception
            RollBack()
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 画像情報のマスタ更新
    ''' </summary>
    ''' <param name="info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateImageOrderData(info As MstImageInfo, nOrder As Long) As Boolean
        Dim sb As New StringBuilder

        sb.AppendLine("UPDATE 画像マスタ ")
        sb.AppendLine("SET")
        sb.AppendLine("  物件番号 = " & info.ImageMastBukkenNo & ",")
        sb.AppendLine("  種類 = " & info.ImageMastSyurui & ",")
        ' Identical to UpdateImageData except that 表示順 comes from nOrder, so a row can be
        ' renumbered without changing info.ImageMastOrder.
        sb.AppendLine("  表示順 = " & nOrder & ",")
        sb.AppendLine("  公開 = " & info.ImageMastHpOpen & ",")
        sb.AppendLine("  画像公開 = " & info.ImageMastMember & ",")
        sb.AppendLine("  コメント = '" & Replace(info.ImageMastComment, "'", "''") & "',")
        sb.AppendLine("  簡易コメント = '" & Replace(info.ImageMastEasyComment, "'", "''") & "' ")
        sb.AppendLine("WHERE")
        sb.AppendLine("  物件番号 = " & DefineCommon._DreamBukkenNo & " AND")
        sb.AppendLine("  ID = " & info.ImageMastID)
        Try
            BeginTransaction()
            ExecuteNonQuery(sb.ToString())
            Comit()
            Return True
        Catch ex As Exception
            RollBack()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 画像の削除
    ''' </summary>
    ''' <param name="info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteImageData(info As MstImageInfo) As Boolean
        Dim sb As New StringBuilder

        sb.AppendLine("DELETE FROM 画像マスタ ")
        sb.AppendLine("WHERE")
        sb.AppendLine("  物件番号 = " & DefineCommon._DreamBukkenNo & " AND")
        ' Only ID and the current property number select the row; the remaining orders of that
        ' kind are left unchanged.
        sb.AppendLine("  ID = " & info.ImageMastID)
        Try
            BeginTransaction()
            ExecuteNonQuery(sb.ToString())
            Comit()
            Return True
        Catch ex As Exception
            RollBack()
            Return False
        End Try
    End Function

End Class
