Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A program folder for one test: B_db\B8ProDB.mdb made from stubs/database/B8ProDB.sql as the
''' build makes it, and B_system. SystemProperty.AppPath points at it.
''' </summary>
Public Module TestData
    Public ReadOnly Property RepoRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))

    Public Function NewProgramFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ImageMasterTest" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "B_db"))
        Directory.CreateDirectory(Path.Combine(folder, "B_system"))
        Dim info As New ProcessStartInfo("sqlite3", """" & Path.Combine(folder, "B_db", "B8ProDB.mdb") & """")
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        Using p As Process = Process.Start(info)
            p.StandardInput.Write(File.ReadAllText(Path.Combine(RepoRoot, "stubs", "database", "B8ProDB.sql")))
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
        ImageMaster.SystemProperty.AppPath = folder
        ImageMaster.DefineCommon._DreamBukkenNo = "1001"
        Return folder
    End Function
End Module
