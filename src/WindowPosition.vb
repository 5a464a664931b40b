' Saves and restores form positions in an XML file at SystemProperty.WinPosPath. InitDataSet loads
' the file into a shared DataSet and must run before the other methods, which use that DataSet
' directly. Each form has a table named after its Name, holding one row with Left, Top, Width,
' Height and WindowState. WriteWindowPosition updates or creates that row and rewrites the whole
' file, and ReadWindowPosition applies the row to the form; both log errors instead of throwing
' them.
Imports System.Windows.Forms
Imports System.Data
Imports System.IO
Public Class WindowPosition
    Private Shared dsWindow As DataSet
    ''' <summary>
    ''' Returns True or throws. When there is no file it starts with an empty DataSet, and the first
    ''' write then creates the file.
    ''' </summary>
    Public Shared Function InitDataSet() As Boolean
        Dim isRet As Boolean = False
        Try
            If File.Exists(SystemProperty.WinPosPath) Then
                dsWindow = New DataSet("WindowPosition")
                dsWindow.ReadXml(SystemProperty.WinPosPath)
            Else
                dsWindow = New DataSet("WindowPosition")
            End If
            isRet = True
        Catch ex As Exception
            Throw ex
        End Try
        Return isRet
    End Function
    Public Shared Sub ReadWindowPosition(ByRef f As Form)
        Try
            If dsWindow.Tables.Contains(f.Name) Then
                ' Only Normal and Maximized are restored. A Maximized entry changes only the
                ' window state and leaves the location and size unchanged.
                Select Case CType(dsWindow.Tables(f.Name).Rows(0)("WindowState"), Integer)
                    Case FormWindowState.Normal
                        f.Left = dsWindow.Tables(f.Name).Rows(0)("Left")
                        f.Top = dsWindow.Tables(f.Name).Rows(0)("Top")
                        ' Like with no wildcards compares the whole name, so the form named
                        ' MainMaster keeps its own size and is only moved.
                        If Not f.Name Like "MainMaster" Then
                            f.Width = dsWindow.Tables(f.Name).Rows(0)("Width")
                            f.Height = dsWindow.Tables(f.Name).Rows(0)("Height")
                        End If
                        f.WindowState = FormWindowState.Normal
                    Case FormWindowState.Maximized
                        f.WindowState = FormWindowState.Maximized
                End Select
            End If
        Catch ex As Exception
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
        End Try
    End Sub
    Public Shared Sub WriteWindowPosition(ByVal f As Form)
        Try
            ' Minimized forms are skipped so that the stored location stays usable. Left, Top,
            ' Width and Height are written for both Normal and Maximized forms.
            If f.WindowState <> FormWindowState.Minimized Then
                If dsWindow.Tables.Contains(f.Name) Then
                    dsWindow.Tables(f.Name).Rows(0)("Left") = f.Left
                    dsWindow.Tables(f.Name).Rows(0)("Top") = f.Top
                    dsWindow.Tables(f.Name).Rows(0)("Width") = f.Width
                    dsWindow.Tables(f.Name).Rows(0)("Height") = f.Height
                    Select Case f.WindowState
                        Case FormWindowState.Normal
                            dsWindow.Tables(f.Name).Rows(0)("WindowState") = CInt(FormWindowState.Normal)
                        Case FormWindowState.Maximized
                            dsWindow.Tables(f.Name).Rows(0)("WindowState") = CInt(FormWindowState.Maximized)
                    End Select
                Else
                    CreateTable(f)
                End If
                dsWindow.WriteXml(SystemProperty.WinPosPath)
            End If
        Catch ex As Exception
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
        End Try
    End Sub
    Private Shared Sub CreateTable(ByVal f As Form)
        Dim dt As DataTable = dsWindow.Tables.Add(f.Name)
        Dim stateVal As Integer
        Select Case f.WindowState
            Case FormWindowState.Normal
                ' Any other state leaves stateVal at 0, which equals FormWindowState.Normal; the
                ' caller already skips Minimized.
                stateVal = FormWindowState.Normal
            Case FormWindowState.Maximized
                stateVal = FormWindowState.Maximized
        End Select
        dt.Columns.Add("Left", GetType(Integer))
        dt.Columns.Add("Top", GetType(Integer))
        dt.Columns.Add("Width", GetType(Integer))
        dt.Columns.Add("Height", GetType(Integer))
        dt.Columns.Add("WindowState", GetType(Integer))
        dt.Rows.Add(f.Left, f.Top, f.Width, f.Height, stateVal)
    End Sub
End Class
