''' <summary>
''' Moves one row of a DataTable to the top, up one place, down one place or to the bottom, and
''' returns a reordered copy built by importing rows into a clone of the schema. When the row is
''' already at the edge in the requested direction, the original table instance is returned instead.
''' Dispose releases nothing and only records that it ran.
''' </summary>
Public Class SortTable
    Implements IDisposable

    Private disposedValue As Boolean
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    'このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    Public Function DataSort(ByVal dtOld As DataTable, ByVal sorttype As SortType, ByVal rowIndex As Integer) As DataTable
        Dim dtNew As DataTable
        ' Clone copies the columns and constraints but no rows, so an empty input returns this
        ' empty clone.
        dtNew = dtOld.Clone
        ' foc counts the position of each row visited in the loops below.
        Dim foc As Integer
        Dim NotSort As Boolean
        If Not dtOld.Rows.Count = 0 Then
            ' A rowIndex outside the rows throws here.
            Dim drOld As DataRow = dtOld.Rows(rowIndex)
            Select Case sorttype
                Case SortType.Top
                    If Not rowIndex = 0 Then
                        dtNew.ImportRow(drOld)
                        For Each drNew As DataRow In dtOld.Rows
                            If Not rowIndex = foc Then
                                dtNew.ImportRow(drNew)
                            End If
                            foc += 1
                        Next
                    Else ' no sort
                        NotSort = True
                    End If
                Case SortType.Up
                    ' Swaps the row with the one above it. For A,B,C and rowIndex 2, position 1
                    ' receives C and position 2 receives B, giving A,C,B.
                    If Not rowIndex = 0 Then
                        Dim drOldLast As DataRow = dtOld.Rows(rowIndex - 1)
                        For Each drNew As DataRow In dtOld.Rows
                            If (rowIndex - 1) = foc Then
                                dtNew.ImportRow(drOld)
                            ElseIf rowIndex = foc Then
                                dtNew.ImportRow(drOldLast)
                            Else
                                dtNew.ImportRow(drNew)
                            End If
                            foc += 1
                        Next
                    Else
                        NotSort = True
                    End If
                Case SortType.Down
                    ' Swaps the row with the one below it, so A,B,C with rowIndex 0 becomes B,A,C.
                    If Not rowIndex = dtOld.Rows.Count - 1 Then
                        Dim drOldAfter As DataRow = dtOld.Rows(rowIndex + 1)
                        For Each drNew As DataRow In dtOld.Rows
                            If (rowIndex + 1) = foc Then
                                dtNew.ImportRow(drOld)
                            ElseIf rowIndex = foc Then
                                dtNew.ImportRow(drOldAfter)
                            Else
                                dtNew.ImportRow(drNew)
                            End If
                            foc += 1
                        Next
                    Else ' no sort
                        NotSort = True
                    End If
                Case SortType.Bottom
                    ' Copies every other row in order and then appends the selected row last.
                    If Not rowIndex = dtOld.Rows.Count - 1 Then
                        For Each drNew As DataRow In dtOld.Rows
                            If Not rowIndex = foc Then
                                dtNew.ImportRow(drNew)
                            End If
                            foc += 1
                        Next
                        dtNew.ImportRow(drOld)
                    Else
                        NotSort = True
                    End If
            End Select
        End If
        ' The NotSort path returns dtOld itself, so the caller can receive the same instance it
        ' passed in.
        If NotSort Then
            Return dtOld
        Else
            Return dtNew
        End If
    End Function

    Public Enum SortType
        Top
        Up
        Down
        Bottom
    End Enum

End Class
