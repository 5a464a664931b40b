' Parses the process's command-line arguments into the shared CommandLineInfo held in cmbInfo.
' InitCommandLine must run first: it replaces cmbInfo with a fresh instance, then calls
' GetCommandLine and passes its True/False result back unchanged.
Option Strict On
Option Explicit On


Public Class CommandLineControl

    ''' <summary>
    ''' Nothing until InitCommandLine runs; each call replaces the previous instance, so earlier
    ''' values are dropped.
    ''' </summary>
    Public Shared cmbInfo As CommandLineInfo

    ''' <summary>
    ''' CommandLineInfo初期化
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function InitCommandLine() As Boolean

        cmbInfo = New CommandLineInfo

        Dim result As Boolean = GetCommandLine()
        Return result
    End Function

    ''' <summary>
    ''' コマンドライン情報取得処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetCommandLine() As Boolean

        Dim length As Integer = 4 'パラメータ文字列は常に4桁
        Dim point As Integer = 4
        Dim argtype As String
        Dim argvalue As String

        Try
            ' コマンドライン引数分だけ繰り返す
            Dim arg As String
            For Each arg In My.Application.CommandLineArgs
                ' Each argument is split at a fixed position: "/sn:12345" gives key "/sn:" and
                ' value "12345". An argument shorter than four characters makes Substring throw.
                argtype = arg.Substring(0, length)
                argvalue = arg.Substring(point)

                'デバッグ
                Logger.LogWrite(argtype & argvalue, Logger.MessageType.Debug, Nothing)

                ' Only the key is lowercased, so "/SN:" matches while the value keeps its case;
                ' unknown keys are skipped silently.
                Select Case argtype.ToLower
                    Case "/sn:" '物件№
                        cmbInfo.StockNumber = argvalue
                    Case "/so:" '物件№のみ検索
                        ' Only the exact value "1" gives True; "0", "true" or an empty value all
                        ' give False.
                        cmbInfo.IsStockOnlyAuthrority = CBool(IIf(argvalue = "1", True, False))
                    Case "/nm:" '会員№
                        cmbInfo.SelectNumber = CStr(IIf(argvalue = "", "", argvalue))
                    Case "/un:" 'ユニーク名
                        cmbInfo.UniqueName = argvalue
                    Case "/us:" '物件コード使用有無
                        cmbInfo.IsUseStockCode = CBool(IIf(argvalue = "1", True, False))
                    Case "/rd:" '土台物件リスト自動作成フラグ
                        ' CInt throws on an empty or non-numeric value, which ends parsing through
                        ' the Catch below.
                        cmbInfo.IsReadBukkenMastMode = CInt(argvalue)
                End Select
            Next

            Return True
        Catch ex As Exception
            ' Properties set before the failing argument keep their values, so cmbInfo may be
            ' partly filled when False is returned.
            Return False
        End Try

    End Function

End Class
