Imports System.data
Imports System.Data.OleDb

''' <summary>
''' データベース関連クラス
''' </summary>
''' <remarks>最初はここにデータベース関連の処理を作成</remarks>
Public Class DBControll

End Class
