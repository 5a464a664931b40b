' Carries a Key and Name plus free-text comments for four floor-plan slots and twenty-one photo
' slots. Every string starts as String.Empty, so a fresh instance never returns Nothing from these
' properties. The class implements IDisposable with the standard pattern, but Dispose releases
' nothing; it only marks the instance as disposed and suppresses finalization.
Option Strict On
Option Explicit On

Public Class CommentParam
    Implements IDisposable


#Region "Dispose処理"
    ''' <summary>
    ''' Set by the first Dispose call so that later calls skip the cleanup branch.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The disposing branch is empty, so a call from Dispose() and a call from a finalizer
        ' behave the same here.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        ' The class declares no finalizer; the call keeps the pattern intact for a derived class
        ' that adds one.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Key and Name start empty rather than Nothing, so callers can compare them without a null
    ''' check.
    ''' </summary>
    Public Property Key As String = String.Empty
    Public Property Name As String = String.Empty

    ''' <summary>
    ''' The floor-plan comments are numbered 1 to 4, one property per slot, with no indexer.
    ''' </summary>
    Public Property Madori1Comment As String = String.Empty
    Public Property Madori2Comment As String = String.Empty
    Public Property Madori3Comment As String = String.Empty
    Public Property Madori4Comment As String = String.Empty

    ''' <summary>
    ''' The photo comments run from 1 to 21 and follow the same one-property-per-slot layout.
    ''' </summary>
    Public Property Photo1Comment As String = String.Empty
    Public Property Photo2Comment As String = String.Empty
    Public Property Photo3Comment As String = String.Empty
    Public Property Photo4Comment As String = String.Empty
    Public Property Photo5Comment As String = String.Empty
    Public Property Photo6Comment As String = String.Empty
    Public Property Photo7Comment As String = String.Empty
    Public Property Photo8Comment As String = String.Empty
    Public Property Photo9Comment As String = String.Empty
    Public Property Photo10Comment As String = String.Empty
    Public Property Photo11Comment As String = String.Empty
    Public Property Photo12Comment As String = String.Empty
    Public Property Photo13Comment As String = String.Empty
    Public Property Photo14Comment As String = String.Empty
    Public Property Photo15Comment As String = String.Empty
    Public Property Photo16Comment As String = String.Empty
    Public Property Photo17Comment As String = String.Empty
    Public Property Photo18Comment As String = String.Empty
    Public Property Photo19Comment As String = String.Empty
    Public Property Photo20Comment As String = String.Empty
    Public Property Photo21Comment As String = String.Empty

End Class
