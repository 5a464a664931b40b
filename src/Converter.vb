''' <summary>
''' Shared helpers that round doubles to a given number of decimal places in three directions, and
''' that format byte counts, distances and millisecond durations as strings with units. ToUnitByte
''' calls ToRoundDown with zero digits to check that a quotient reaches one whole unit before it
''' picks that unit. The nested RgbColor structure holds three colour channels and converts between
''' Color values, packed integers and OLE colour integers.
''' </summary>
Public Class Converter
    ''' <summary>
    ''' Rounds half away from zero: positive values add 0.5 and take the floor, and all other values
    ''' subtract 0.5 and take the ceiling. For example, 1.25 with one digit gives 12.5+0.5=13, so
    ''' 1.3, and -1.25 gives -1.3. Zero takes the else branch and stays 0.
    ''' </summary>
    Public Shared Function ToRound(ByVal value As Double, ByVal digits As UInt16) As Double
        Dim base As Double = 10 ^ digits
        If value > 0 Then
            Return Math.Floor(value * base + 0.5) / base
        Else
            Return Math.Ceiling(value * base - 0.5) / base
        End If
    End Function
    ''' <summary>
    ''' Truncates toward zero, so 1.29 with one digit becomes 1.2 and -1.29 becomes -1.2.
    ''' </summary>
    Public Shared Function ToRoundDown(ByVal value As Double, ByVal digits As UInt16) As Double
        Dim base As Double = 10 ^ digits
        If value > 0 Then
            Return Math.Floor(value * base) / base
        Else
            Return Math.Ceiling(value * base) / base
        End If
    End Function
    ''' <summary>
    ''' Rounds away from zero, so 1.21 with one digit gives ceiling(12.1)=13, which is 1.3, and
    ''' -1.21 gives floor(-12.1)=-13, which is -1.3.
    ''' </summary>
    Public Shared Function ToRoundUp(ByVal value As Double, ByVal digits As UInt16) As Double
        Dim base As Double = 10 ^ digits
        If value > 0 Then
            Return Math.Ceiling(value * base) / base
        Else
            Return Math.Floor(value * base) / base
        End If
    End Function
    Public Structure RgbColor
        Public Red As Short
        Public Green As Short
        Public Blue As Short
        Public Sub New(ByVal r As Short, ByVal g As Short, ByVal b As Short)
            Red = r
            Green = g
            Blue = b
        End Sub
        Public Sub New(ByVal c As System.Drawing.Color)
            ' The masks take the third, second and lowest bytes of the ARGB value. Alpha is
            ' dropped, and each channel stays in 0 to 255 even when ToArgb is negative.
            Red = (c.ToArgb() And &HFF0000) \ 65536
            Green = (c.ToArgb() And &HFF00) \ 256
            Blue = c.ToArgb() And &HFF
        End Sub
        Public Sub New(ByVal o As Integer)
            Red = (o And &HFF0000) \ 65536
            Green = (o And &HFF00) \ 256
            Blue = o And &HFF
        End Sub
        Public Function ToColor() As System.Drawing.Color
            Return System.Drawing.ColorTranslator.FromOle(ToOle())
        End Function
        Public Function ToOle() As Integer
            ' RGB puts red in the lowest byte, which is the OLE order that ColorTranslator.FromOle
            ' reads in ToColor.
            Return RGB(Red, Green, Blue)
        End Function
    End Structure
    ''' <summary>
    ''' 単位付き(KB,MB,GB...)へ変換
    ''' </summary>
    ''' <param name="value">処理量</param>
    ''' <returns>単位付きサイズ</returns>
    Public Shared Function ToUnitByte(ByVal value As Decimal) As String
        ' Tries the units from TB downward and uses the first one whose whole quotient is at least
        ' one, so 1536 gives 1.5 and is shown as "1.5 KB". Below 1024 the count is rounded to an
        ' integer and shown with the byte suffix.
        If ToRoundDown(value / CDec(1024 ^ 4), 0) > 0 Then
            Return (value / CDec(1024 ^ 4)).ToString("###,##0.##") & " TB"
        ElseIf ToRoundDown(value / CDec(1024 ^ 3), 0) > 0 Then
            Return (value / CDec(1024 ^ 3)).ToString("###,##0.##") & " GB"
        ElseIf ToRoundDown(value / CDec(1024 ^ 2), 0) > 0 Then
            Return (value / CDec(1024 ^ 2)).ToString("###,##0.##") & " MB"
        ElseIf ToRoundDown(value / CDec(1024 ^ 1), 0) > 0 Then
            Return (value / CDec(1024 ^ 1)).ToString("###,##0.##") & " KB"
        Else
            Return Convert.ToInt32(value).ToString("###,##0") & " ﾊﾞｲﾄ"
        End If
    End Function
    Public Shared Function ToUnitDistance(ByVal value As Decimal) As String
        ' Values of 1000 or more are shown in km, so 1500 gives "1.5km"; smaller values stay in
        ' metres with at most one decimal place.
        If ToRoundDown(value / 1000, 0) > 0 Then
            Return (value / 1000).ToString("#,###.#") & "km"
        Else
            Return value.ToString("#,###.#") & "m"
        End If
    End Function
    Public Shared Function ToUnitTime(ByVal milisecond As Long) As String
        Dim sec As Double = milisecond / 1000
        If sec <= 60 Then
            Return (String.Format("{0} 秒", CLng(sec).ToString("#0")))
        Else
            ' Durations up to 60 seconds show only seconds. For 90500 ms, sec is 90.5, and \ and
            ' CLng convert it to 90 by banker's rounding, giving 1 minute 30 seconds. Above 60
            ' minutes the seconds are dropped, so 3700000 ms is 61 minutes and is shown as 1 hour
            ' 1 minute.
            Dim min As Long = sec \ 60
            Dim secStr As Long = CLng(sec) Mod 60
            If min <= 60 Then
                If secStr > 0 Then
                    Return (String.Format("{0} 分 {1} 秒", min.ToString("#0"), secStr.ToString("#0")))
                Else
                    Return (String.Format("{0} 分", min.ToString("#0")))
                End If
            Else
                Dim hour As Long
                hour = min \ 60
                min = min Mod 60
                If min > 0 Then
                    Return (String.Format("{0} 時間 {1} 分", hour.ToString("#0"), min.ToString("#0")))
                Else
                    Return (String.Format("{0} 時間", hour.ToString("#0")))
                End If
            End If
        End If
    End Function
End Class
