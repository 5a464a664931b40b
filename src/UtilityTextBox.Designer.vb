<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UtilityTextBox
    Inherits System.Windows.Forms.TextBox

    Private components As System.ComponentModel.IContainer

    ''' <summary> 
    ''' 使用されているリソースをすべてクリーンアップします。
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region "Windows フォーム デザイナ生成コード"

    ''' <summary> 
    ''' デザイナ サポートに必要なメソッドです。このメソッドの内容をコード エディタで変更
    ''' しないでください。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'UtilityTextBox
        '
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
