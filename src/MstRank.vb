' Wraps DBRank calls for the land rank master so that UI code can call them without handling
' exceptions. Each method creates its own DBRank, delegates the work, and in Finally calls DBClose
' and then Dispose, so the connection is released on success and failure alike. An exception is
' rethrown to an outer Catch that shows it in a "DBエラー" message box and returns a neutral value:
' Nothing, False or 0. No DBRank is kept between calls.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient


Public Class MstRank

    ''' <summary>
    ''' 土地ランクマスタを取得
    ''' </summary>
    ''' <param name="changeFlagNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRankMst(ByVal changeFlagNumber As Long) As DataTable
        Try
            Dim db As New DBRank(Nothing, Nothing)
            Try
                Dim dtb As DataTable
                dtb = db.GetRankMst(changeFlagNumber)
                Return dtb
            Catch ex As Exception
                ' Rethrown so the outer Catch reports it; the Finally below still closes and
                ' disposes db first.
                Throw ex
            Finally
                db.DBClose()
                db.Dispose()
                db = Nothing
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DBエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Callers get Nothing on failure and must check for it before binding the table.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    '''  土地ランクマスタの情報をInsert
    ''' </summary>
    ''' <param name="info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddRankMst(ByVal info As MstRankInfo) As Boolean
        Try
            Dim db As New DBRank(Nothing, Nothing)
            Try
                '最大のRankNumberの取得
                info.RankNumber = db.GetMaxRankNumber(info.ChangeFlagNumber)
                '最大のSortNumberの取得
                info.SortNumber = db.GetMaxSortNumber(info.ChangeFlagNumber)

                ' RankNumber and SortNumber were just overwritten with the values DBRank reported
                ' for this ChangeFlagNumber. Any values the caller put in info are therefore
                ' ignored, and info comes back changed.
                Dim b As Boolean = db.AddRankMst(info)
                Return b
            Catch ex As Exception
                Throw ex
            Finally
                db.DBClose()
                db.Dispose()
                db = Nothing
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DBエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' False covers both a failed insert reported by DBRank and any exception, so the two
            ' cannot be told apart here.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 土地ランクマスタの情報をUpdate
    ''' </summary>
    ''' <param name="info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateRankMst(ByVal info As MstRankInfo) As Boolean
        Try
            Dim db As New DBRank(Nothing, Nothing)
            Try
                Dim b As Boolean = db.UpdateRankMst(info)
                Return b
            Catch ex As Exception
                Throw ex
            Finally
                db.DBClose()
                db.Dispose()
                db = Nothing
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DBエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 該当のキーの土地ランクマスタレコードを削除する
    ''' </summary>
    ''' <param name="rankNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteRankMst(ByVal rankNumber As Long, ByVal changeFlagNumber As Long) As Boolean
        Try
            Dim db As New DBRank(Nothing, Nothing)
            Try
                Dim b As Boolean = db.DeleteRankMst(rankNumber, changeFlagNumber)
                Return b
            Catch ex As Exception
                Throw ex
            Finally
                db.DBClose()
                db.Dispose()
                db = Nothing
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DBエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 最大の土地ランク番号を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMaxRankNumber(ByVal changeFlagNumber As Long) As Long
        Try
            Dim db As New DBRank(Nothing, Nothing)
            Try
                Dim l As Long = db.GetMaxRankNumber(changeFlagNumber)
                Return l
            Catch ex As Exception
                Throw ex
            Finally
                db.DBClose()
                db.Dispose()
                db = Nothing
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DBエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A 0 after an error looks the same as a real 0 from the database.
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' 表示順の一番大きい数字を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMaxSortNumber(ByVal changeFlagNumber As Long) As Long
        Try
            Dim db As New DBRank(Nothing, Nothing)
            Try
                Dim l As Long = db.GetMaxSortNumber(changeFlagNumber)
                Return l
            Catch ex As Exception
                Throw ex
            Finally
                db.DBClose()
                db.Dispose()
                db = Nothing
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DBエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Same as GetMaxRankNumber: 0 stands for failure as well as for a genuine result.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' 表示順をアップデートする
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateDisplayOrder(ByVal dgv As DataGridView, changeFlagNumber As Integer) As Boolean
        Dim b As Boolean = False
        Try
            Dim db As New DBRank(Nothing, Nothing)
            Dim ht As New Hashtable
            Dim sortNumber As Integer = 1

            Try
                'ハッシュテーブルを生成
                For Each dgvr As DataGridViewRow In dgv.Rows
                    ' Maps each row's "番号" cell to its 1-based position in the grid. Rows with 番号
                    ' 5, 2 and 9 give {5→1, 2→2, 9→3}. A duplicate or Nothing key makes
                    ' Hashtable.Add throw, which surfaces as a DB error and sends nothing to
                    ' DBRank.
                    ht.Add(dgvr.Cells("番号").Value, sortNumber)
                    sortNumber += 1
                Next

                ' The whole order goes to DBRank in one call, so it is applied from the complete
                ' map and never row by row from here.
                b = db.UpdateDisplayOrder(ht, changeFlagNumber)

                Return b
            Catch ex As Exception
                Throw ex
            Finally
                db.DBClose()
                db.Dispose()
                db = Nothing
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DBエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Hands the whole list to DBRank in one call. Unlike AddRankMst, it does not fetch maximum
    ''' numbers first, so RankNumber and SortNumber go through as the caller set them.
    ''' </summary>
    Public Function AddRankList(ByVal list As List(Of MstRankInfo)) As Boolean
        Try
            Dim db As New DBRank(Nothing, Nothing)
            Try
                Dim b As Boolean = db.AddRankList(list)
                Return b
            Catch ex As Exception
                Throw ex
            Finally
                db.DBClose()
                db.Dispose()
                db = Nothing
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DBエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

End Class
