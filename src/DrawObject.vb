' Image helpers: DrawImage fits an image into a transparent bitmap of fixed size, and
' DrawRectangle turns two drag points into a rectangle.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Public Class DrawObject
    Public Shared Function DrawImage(ByVal img As Image, ByVal w As Integer, ByVal h As Integer) As Image

        Dim canvas As New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(canvas)

            ' 背景を透明にする
            g.FillRectangle(Brushes.Transparent, 0, 0, w, h)
            Dim scaleW As Double, scaleH As Double
            scaleW = w / img.Width
            scaleH = h / img.Height
            ' アスペクト比を変えないで大きさを変える
            Dim scale As Double = Math.Min(scaleW, scaleH)
            Dim w2, h2 As Integer
            w2 = CType(img.Width * scale, Integer)
            h2 = CType(img.Height * scale, Integer)

            ' 中央に描画
            g.DrawImage(img, (w - w2) \ 2, (h - h2) \ 2, w2, h2)

        End Using
        Return canvas
    End Function
    ''' <summary>
    ''' The width and height are the absolute differences between the points, while the location is
    ''' always startpt.
    ''' </summary>
    Public Shared Function DrawRectangle(ByVal startpt As Point, ByVal endpt As Point) As Rectangle
        Dim Y As Integer, X As Integer
        Dim sz As Size, pt As Point, rec As Rectangle
        If startpt.X > endpt.X Then
            X = (startpt.X - endpt.X)
        Else
            X = (endpt.X - startpt.X)
        End If
        If startpt.Y > endpt.Y Then
            Y = (startpt.Y - endpt.Y)
        Else
            Y = (endpt.Y - startpt.Y)
        End If

        pt = startpt
        sz = New Size(X, Y)

        rec = New Rectangle(pt, sz)
        Return rec
    End Function
End Class
