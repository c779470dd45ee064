' Each test starts the built program as its users do (mono UpdateDatabase.exe, MONO_IOMAP=all) in a
' fresh folder beside the databases that the test writes there, and reads what it leaves.
Public Class ProgramTests

    ''' <summary>
    ''' Each test copies the built program into a random temporary folder with the databases it
    ''' needs, starts it there under mono, and then checks the log, backups and databases it leaves
    ''' behind. NewFolder prepares the folder, Start launches the program with that folder as its
    ''' working directory, and FirstValue reads one field through the ADODB classes. The first test
    ''' polls the dated log until its entries settle or 90 seconds pass, then kills the program. The
    ''' second test answers the startup error box with an outside tool and expects the program to
    ''' exit.
    ''' </summary>
    Private Shared ReadOnly Built As String = AppDomain.CurrentDomain.BaseDirectory

    Private Shared Function NewFolder(ParamArray Databases As String()) As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Folder)
        For Each Name As String In Directory.GetFiles(Built)
            ' Only .exe, .dll and .config files are copied, so the folder holds no database except
            ' those the test asks for.
            If Regex.IsMatch(Name, "\.(exe|dll|config)$") Then File.Copy(Name, Path.Combine(Folder, Path.GetFileName(Name)))
        Next
        ' Each database is a copy of a shipped one: "Kept=Addresses" writes Kept.accdb from Addresses.accdb.
        For Each Database As String In Databases
            ' A name with no "=" gives one part, so "Main" copies Main.accdb onto itself;
            ' "Kept=Addresses" gives Kept as the copy and Addresses as the source.
            Dim Names As String() = Database.Split("="c)
            File.Copy(Path.Combine(Built, Names(Names.Length - 1) & ".accdb"), Path.Combine(Folder, Names(0) & ".accdb"))
        Next
        Return Folder
    End Function

    Private Shared Function Start(ByVal Folder As String) As Process
        Dim Info As New ProcessStartInfo("mono", "UpdateDatabase.exe")
        Info.WorkingDirectory = Folder
        ' UseShellExecute must be False for the EnvironmentVariables setting to reach the started
        ' process.
        Info.UseShellExecute = False
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(Info)
    End Function

    Private Shared Function FirstValue(ByVal Database As String, ByVal Password As String, ByVal Table As String, ByVal Field As String) As Object
        Dim Connection As New ADODB.Connection
        Dim Records As New ADODB.Recordset
        Connection.ConnectionString = "Data Source=" & Database & ";Jet OLEDB:Database Password=" & Password
        Connection.Open()
        Records.Open(Table, Connection, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockPessimistic)
        ' Fields reads row 0 of the table, so an empty or missing table raises an error instead of
        ' returning a value.
        Return Records.Fields(Field).Value
    End Function

    <Fact>
    Public Sub ReadsPasswordListsAndCompactsEveryDatabaseOnTheFirstTick()
        Dim Folder As String = NewFolder("Main", "Addresses", "Kept=Addresses")
        Dim Stamp As String = Now.ToString("yyyyMMdd")
        ' A backup with today's stamp already exists for Kept, so Kept is expected to be logged
        ' without Compact OK and left byte-for-byte unchanged.
        File.WriteAllText(Path.Combine(Folder, "Kept_" & Stamp & ".bck"), "an earlier backup of today")
        File.WriteAllText(Path.Combine(Folder, "Old.mdb"), "")
        File.WriteAllText(Path.Combine(Folder, "Addresses.accdb.old"), "")
        Dim Kept As Byte() = File.ReadAllBytes(Path.Combine(Folder, "Kept.accdb"))
        ' Locked.accdb is Kept's text with its stored password replaced, so it is expected to
        ' fail, keep its name and get no backup.
        File.WriteAllText(Path.Combine(Folder, "Locked.accdb"), File.ReadAllText(Path.Combine(Folder, "Kept.accdb")).Replace("OpenSesame", "Another password"))
        Dim LogFile As String = Path.Combine(Folder, "TheGoodLife_Net_Update_" & Now.ToString("dd_MM_yyyy") & ".txt")
        Dim Log As String = ""
        Using Program As Process = Start(Folder)
            ' The first tick comes 20 s after the start; the run ends with an entry for each database
            ' and Locked.accdb, which fails, back under its name.
            Dim Deadline As Date = Now.AddSeconds(90)
            ' Waiting continues until four .accdb entries appear, Locked.accdb exists, and Compact
            ' OK and Size After counts match. For example, 2 Compact OK lines with 1 Size After
            ' line mean a result is still being written.
            Do While Now < Deadline And Not (Regex.Matches(Log, "\.accdb +- ").Count = 4 And File.Exists(Path.Combine(Folder, "Locked.accdb")) And Regex.Matches(Log, "Compact OK").Count = Regex.Matches(Log, "Size After").Count)
                Threading.Thread.Sleep(1000)
                If File.Exists(LogFile) Then Log = File.ReadAllText(LogFile)
            Loop
            ' The program keeps running after its first tick, so it is killed once the log
            ' settles.
            Program.Kill()
        End Using
        Assert.StartsWith("Reformat/Compact Log from the: " & Now.ToString("dd.MM.yyyy"), Log)
        For Each Name As String In {"Main", "Addresses"}
            Assert.Matches(Regex.Escape(Path.Combine(Folder, Name & ".accdb")) & " +- Compact OK\s+Size Before: +\S+ \w+ +- +Size After: +\S+ \w+", Log)
            Assert.True(File.Exists(Path.Combine(Folder, Name & "_" & Stamp & ".bck")))
        Next
        Assert.Matches(Regex.Escape(Path.Combine(Folder, "Kept.accdb")) & " - (?!Compact OK)\S", Log)
        Assert.Equal(Kept, File.ReadAllBytes(Path.Combine(Folder, "Kept.accdb")))
        Assert.Matches(Regex.Escape(Path.Combine(Folder, "Locked.accdb")) & " - (?!Compact OK)\S", Log)
        Assert.True(File.Exists(Path.Combine(Folder, "Locked.accdb")))
        Assert.False(File.Exists(Path.Combine(Folder, "Locked_" & Stamp & ".bck")))
        Assert.DoesNotContain(".mdb", Log)
        Assert.DoesNotContain(".accdb.old", Log)
        ' Reading Addresses.accdb with the password stored in Main.accdb shows the compacted copy
        ' kept that password.
        Assert.Equal("OpenSesame", FirstValue(Path.Combine(Folder, "Main.accdb"), "DATABASE_PASSWORD", "MyRec", "PaswordDatabase"))
        Assert.Equal("Anna Berg", FirstValue(Path.Combine(Folder, "Addresses.accdb"), "OpenSesame", "Addresses", "Name"))
    End Sub

    <Fact>
    Public Sub WithoutMainDatabaseShowsTheErrorAndEnds()
        Dim Folder As String = NewFolder("Addresses")
        Using Program As Process = Start(Folder)
            ' The message box bears the program's title; answering it must end the program.
            Using Answer As Process = Process.Start("timeout", "30 xdotool search --sync --onlyvisible --name ^UpdateDatabase$ windowfocus --sync key Return")
                Answer.WaitForExit()
                Assert.Equal(0, Answer.ExitCode)
            End Using
            Assert.True(Program.WaitForExit(15000))
        End Using
        Assert.True(File.Exists(Path.Combine(Folder, "Addresses.accdb")))
        Assert.Empty(Directory.GetFiles(Folder, "*.bck"))
        ' Without the main database, no backup or log file may be written.
        Assert.Empty(Directory.GetFiles(Folder, "*.txt"))
    End Sub

End Class
