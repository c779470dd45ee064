' Compacts every Access .accdb database found in the program's folder and writes the results to a
' dated text log. The form's Load handler reads the password for the other databases from
' Main.accdb and fills the list with .accdb files. It then starts the timer, whose first tick runs
' UpdateDatabase. UpdateDatabase opens log file #1 and the JRO engine, then hands each listed path
' to DatabaseCompact, which writes to that open file. The log can be opened afterwards with the
' Show button.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Scripting
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic

Friend Class frmUpdateDatabase
	Inherits System.Windows.Forms.Form
	
	Dim ConMain As ADODB.Connection
	Dim rsMyRec As ADODB.Recordset
	''' <summary>
	''' Late-bound JRO.JetEngine, created in UpdateDatabase and released in its Finally block;
	''' DatabaseCompact relies on it being set.
	''' </summary>
	Dim oJRO As Object
	Dim i As Short
	Dim strLogFile As String
	''' <summary>
	''' Password for every database except Main.accdb, read from the MyRec table when the form
	''' loads.
	''' </summary>
	Dim strPassWord As String
	Dim sSizeNew As String
	Dim sSizeOld As String
    Dim tmpName As String
	
    ''' <summary>
    ''' Adds each file in the application folder whose extension is exactly "accdb" (case-sensitive
    ''' comparison) to the list that UpdateDatabase works through.
    ''' </summary>
    Private Sub LoadDatabase()
        Dim Counter As Integer
        Dim aFile() As String
        Try
            aFile = Directory.GetFiles(My.Application.Info.DirectoryPath)
            For Counter = 0 To UBound(aFile)
                If GetFileExtension(aFile(Counter)) = "accdb" Then
                    lstDatabaseStart.Items.Add(aFile(Counter))
                End If
            Next Counter
        Catch ex As Exception
            Beep()
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Looks for a dot 2 to 6 characters from the end and returns what follows it, so extensions of
    ''' 1 to 5 characters are found; for example "Shop.accdb" fails at widths 2 to 5, matches
    ''' ".accdb" at width 6 and returns "accdb". A name with no such dot gives "Unknown".
    ''' </summary>
    Private Function GetFileExtension(ByVal Filename As String) As String
        Const DOT As String = "."
        Dim strTmpExt As String
        Try
            strTmpExt = VB.Right(Filename, 2)
            If VB.Left(strTmpExt, 1) = DOT Then
                GetFileExtension = VB.Right(Filename, 1)
                Exit Function
            End If
            strTmpExt = VB.Right(Filename, 3)
            If VB.Left(strTmpExt, 1) = DOT Then
                GetFileExtension = VB.Right(Filename, 2)
                Exit Function
            End If
            strTmpExt = VB.Right(Filename, 4)
            If VB.Left(strTmpExt, 1) = DOT Then
                GetFileExtension = VB.Right(Filename, 3)
                Exit Function
            End If
            strTmpExt = VB.Right(Filename, 5)
            If VB.Left(strTmpExt, 1) = DOT Then
                GetFileExtension = VB.Right(Filename, 4)
                Exit Function
            End If
            strTmpExt = VB.Right(Filename, 6)
            If VB.Left(strTmpExt, 1) = DOT Then
                GetFileExtension = VB.Right(Filename, 5)
                Exit Function
            End If
            GetFileExtension = "Unknown"
            Exit Function
        Catch
            MsgBox(Err.Description)
        End Try
    End Function
	
	
    ''' <summary>
    ''' Expects file #1 to be open for output. Because the path is ByRef, the caller's variable
    ''' loses its extension. For "C:\App\Shop.accdb" the original becomes "Shop_yyyymmdd.bck" and is
    ''' kept as the dated backup. It is compacted into "Shop.bck", which is then renamed to
    ''' "Shop.accdb".
    ''' </summary>
    Function DatabaseCompact(ByRef sDatabasePath As String) As Integer
        Dim l_lngFileNameLength As Long
        Dim sngStartTime As Single
        Dim strTempFileName As String
        Dim strFileName As String
        Dim strMustChangeFileName As String
        Dim strSize As String
        l_lngFileNameLength = InStrRev(sDatabasePath, ".")
        sDatabasePath = VB.Left(sDatabasePath, l_lngFileNameLength - 1)
        strTempFileName = sDatabasePath & "_" & VB6.Format(Now, "yyyymmdd") & ".bck"
        strFileName = sDatabasePath & ".accdb"
        strMustChangeFileName = sDatabasePath & ".bck"
        strSize = GetFileSize(strFileName)
        Try
            ' If a backup with today's date already exists, this throws and the file is logged as
            ' an error without being changed. If compaction fails after this rename, the backup is
            ' renamed back.
            Rename(strFileName, strTempFileName)
            ' Main.accdb has its own fixed password; every other database uses the one read from
            ' MyRec.
            If strFileName = Path.Combine(My.Application.Info.DirectoryPath, "Main.accdb") Then
                oJRO.CompactDatabase("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strTempFileName & ";Jet OLEDB:Database Password=DATABASE_PASSWORD", "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strMustChangeFileName & ";Jet OLEDB:Engine Type=5;Jet OLEDB:Database Password=DATABASE_PASSWORD")
            Else
                oJRO.CompactDatabase("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strTempFileName & ";Jet OLEDB:Database Password=" & strPassWord, "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strMustChangeFileName & ";Jet OLEDB:Engine Type=5;Jet OLEDB:Database Password=" & strPassWord)
            End If
            ' The size is read again from the dated backup, which now holds the uncompacted
            ' original, for the "before" figure in the log.
            strSize = GetFileSize(strTempFileName)
            Rename(strMustChangeFileName, strFileName)
            System.Windows.Forms.Application.DoEvents()
            PrintLine(1, strFileName, " - Compact OK")
            sSizeNew = GetFileSize(strFileName)
            System.Windows.Forms.Application.DoEvents()
            PrintLine(1, "Size Before: ", strSize, "  -  Size After: ", sSizeNew)

            PrintLine(1)
            DatabaseCompact = 0
            Exit Function
        Catch
            PrintLine(1, strFileName & " - " & Err.Description)
            PrintLine(1)
            ' Only restores the backup when the .accdb name is free, so a compacted file that
            ' already reached its final name is not overwritten.
            If Not IO.File.Exists(strFileName) Then Rename(strTempFileName, strFileName)
            Err.Clear()
        End Try
    End Function
	''' <summary>
	''' Formats using 1024-based units. For example, 1,500,000 bytes is at least 1048576, so it is
	''' shown as 1500000 / 1048576, i.e. "1.43 MB".
	''' </summary>
	Private Function GetFileSize(ByRef strFile As String) As String
		Dim fs As New Scripting.FileSystemObject
		Dim f As Scripting.File
        Dim lngSize As Integer
        
        f = fs.GetFile(strFile)
        lngSize = f.Size
		
        If lngSize < 1024 Then
            GetFileSize = VB6.Format(lngSize, "") & " bytes"
        Else
            If lngSize < 1048576 Then
                GetFileSize = VB6.Format(lngSize / 1024, "0.00") & " KB"
            Else
                If lngSize < 1073741824 Then
                    GetFileSize = VB6.Format(lngSize / 1048576, "0.00") & " MB"
                Else
                    GetFileSize = VB6.Format(lngSize / 1073741824, "0.00") & " GB"
                End If
            End If
        End If
	End Function
    Private Sub UpdateDatabase()
        Dim intStartSize As Short
        Dim lngDBStatus As Long
        Dim strDatabaseName As String
        Dim nProgress As Integer
        Try
            tmpName = My.Application.Info.DirectoryPath & "\temp.mdb"
            ' One log name per day; OpenMode.Output truncates it, so a second run on the same day
            ' replaces the earlier log.
            strLogFile = My.Application.Info.DirectoryPath & "\TheGoodLife_Net_Update_" & Format(Now, "dd_MM_yyyy") & ".txt"
            FileOpen(1, strLogFile, OpenMode.Output)
            PrintLine(1, "Reformat/Compact Log from the: " & VB6.Format(Now, "dd.mm.yyyy"))
            PrintLine(1)
            oJRO = CreateObject("JRO.JetEngine")
            nProgress = 0
            ' Disabled at once so the timer's later ticks do not start a second pass.
            Timer1.Enabled = False
            If lstDatabaseStart.Items.Count = 0 Then
                Beep()
                PrintLine(1, "Could not find any database!")
                PrintLine(1)
                Exit Sub
            End If
            ProgressBar1.Value = nProgress
            ' Each file advances the bar by 100 divided by the file count, rounded by CShort. With
            ' 3 files each step is 33, giving 33, 66, 99.
            intStartSize = CShort(100 / lstDatabaseStart.Items.Count)
            For i = 0 To lstDatabaseStart.Items.Count - 1
                lstDatabaseStart.SelectedIndex = i
                strDatabaseName = lstDatabaseStart.SelectedItem
                lngDBStatus = DatabaseCompact(strDatabaseName)
                nProgress = nProgress + intStartSize
                ' With many files the rounded steps can push the running total past 100. Such
                ' values are skipped so the ProgressBar never receives a value above its maximum.
                If nProgress <= 100 Then
                    ProgressBar1.Value = nProgress
                End If
            Next
            Label2.Visible = True
            btnShow.Visible = True
        Catch
            Beep()
            PrintLine(1, "Error: " & Err.Description)
            PrintLine(1)
        Finally
            ' Closes the log and drops the engine on every path, including the early exit when no
            ' database was found.
            FileClose(1)
            oJRO = Nothing
        End Try
    End Sub
	
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        'start work here
        UpdateDatabase()
    End Sub
	
    Private Sub frmUpdateDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sql As String
        Try
            ConMain = New ADODB.Connection
            sql = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & My.Application.Info.DirectoryPath & "\Main.accdb;Jet OLEDB:Database Password=DATABASE_PASSWORD;"
            ConMain.ConnectionString = sql
            ConMain.Open()
            rsMyRec = New ADODB.Recordset
            ' The password comes from the first record of MyRec; the connection is closed right
            ' after, before any compaction renames files.
            rsMyRec.Open("MyRec", ConMain, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockPessimistic)
            strPassWord = rsMyRec.Fields("PaswordDatabase").Value
            rsMyRec.Close()
            ConMain.Close()
            btnShow.Visible = False
            LoadDatabase()
            ' The timer defers the compaction until after Load returns, so the form can appear
            ' before the work starts.
            Timer1.Enabled = True
        Catch
            Beep()
            MsgBox(Err.Description)
            Me.Close()
        End Try
    End Sub
	
    Private Sub btnShow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnShow.Click
        Try
            Dim myProcess As New Process
            ' Hands the log path to Process.Start; any failure, such as a missing file, shows the
            ' same message.
            myProcess.StartInfo.FileName = strLogFile
            myProcess.Start()
        Catch
            Err.Clear()
            MsgBox("Sorry - can not find the logfile!")
        End Try
    End Sub
End Class
