' Holds the settings for one program start as plain auto-properties. CommandLineControl fills
' StockNumber, IsStockOnlyAuthrority, SelectNumber, UniqueName, IsUseStockCode and
' IsReadBukkenMastMode; it never writes the others.
Option Strict On
Option Explicit On

Public Class CommandLineInfo

    Public Property StockNumber As String
    Public Property StockCode As String
    Public Property StockName As String
    Public Property Address1 As String
    Public Property Address2 As String
    Public Property IsGoogleMap As Boolean
    Public Property CallFormNumber As String
    Public Property IsStockOnlyAuthrority As Boolean
    Public Property SelectNumber As String
    Public Property UniqueName As String
    Public Property Symbol As String '通話制御OCX用
    Public Property IsUseStockCode As Boolean
    Public Property StockPublic As String        '物件公開ID
    Public Property IsPublicMember As Boolean
    ''' <summary>土台物件リスト自動作成フラグ(0:実行しない/1:実行する）</summary>
    Public Property IsReadBukkenMastMode As Integer

End Class
