' Stand-in for RoomDraw3, the outside floor-plan drawing program that PlanRoomDraw starts as
' "RoomDraw3.exe /RL" in its install folder. It does not draw: it reads RDtoAD.ini (Shift_JIS: the
' plan name, the plan folder, the image folder) and writes what the program then picks up, the plan
' file <plan folder>\<plan name>.zch and a plain floor-plan bitmap <image folder>\<plan name>.BMP.
' "RoomDraw3.exe /register" writes the two registry values through which PlanRoomDraw finds it.
Imports System.IO
Imports Microsoft.Win32

Module RoomDraw3

    Function Main(args As String()) As Integer
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        If args.Length > 0 AndAlso args(0) = "/register" Then
            Registry.CurrentUser.CreateSubKey("SOFTWARE\PHOTRON\AUTORUN\ROOMDRAW3").SetValue("SETUP", Path.Combine(folder, "RoomDraw3.exe"))
            Registry.CurrentUser.CreateSubKey("SOFTWARE\PHOTRON\ROOMDRAW3\ENVIRONMENT").SetValue("Plot Dir", folder)
            Return 0
        End If

        Dim lines As String() = File.ReadAllLines(Path.Combine(folder, "RDtoAD.ini"), Text.Encoding.GetEncoding("shift_jis"))
        Dim planName As String = lines(0)
        Dim planFolder As String = lines(1).Replace("\"c, Path.DirectorySeparatorChar)
        Dim imageFolder As String = lines(2).Replace("\"c, Path.DirectorySeparatorChar)

        Directory.CreateDirectory(planFolder)
        File.WriteAllText(Path.Combine(planFolder, planName & ".zch"), "RoomDraw3 plan " & planName & " " & Date.Now.ToString("s"))

        Directory.CreateDirectory(imageFolder)
        Using plan As New Bitmap(640, 480, Imaging.PixelFormat.Format24bppRgb)
            Using g As Graphics = Graphics.FromImage(plan), pen As New Pen(Color.Black, 4)
                g.Clear(Color.White)
                g.DrawRectangle(pen, 40, 40, 560, 400)
                g.DrawLine(pen, 320, 40, 320, 300)
                g.DrawLine(pen, 40, 300, 600, 300)
                g.DrawString(planName, SystemFonts.DefaultFont, Brushes.Black, 50, 450)
            End Using
            plan.Save(Path.Combine(imageFolder, planName & ".BMP"), Imaging.ImageFormat.Bmp)
        End Using
        Return 0
    End Function

End Module
