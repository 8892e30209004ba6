Imports System
Imports System.Security.Cryptography
Imports System.IO
Imports System.Security
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports SKCLNET
Imports System.Data.OleDb

''' <summary>
''' Prepares the shared application-data folder and its Access databases, then installs a newer
''' database when the stored one is out of date. Main first grants the built-in Users group write
''' access to the data folder, to the config file beside the executable and to each listed .mdb
''' found there. It then reads the schema version from vnapvs.mdb and current150.mdb through
''' DBVersion and replaces vnapvs.mdb with current150.mdb when the versions differ. A non-empty
''' vnapvs.mdb is kept under a renamed backup, while an empty one is deleted. Any exception prints
''' its text to the console and waits for a key instead of ending the process with an error.
''' </summary>
Module Module1

    Dim WithEvents licFile As New SKCLNET.LFile
    Const ATE_CONFIG_FILE_NAME = "vnapvs.exe.config"
    Const ATE_LICENSE_FILE_NAME = "ATE.lf"
    Dim common_app_folder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    ''' <summary>
    ''' The subfolder sits under the machine-wide CommonApplicationData folder, so every user on the
    ''' computer shares the same path.
    ''' </summary>
    Dim nextgen_data_folder As String = System.IO.Path.Combine(common_app_folder, "Rendalor\VNA PVS")

    ''' <summary>
    ''' Only files from this list that already exist in the data folder get the access rule; missing
    ''' ones are skipped.
    ''' </summary>
    Dim filesToBeMoved() As String = New String() {"StationData.mdb", "vnapvs.mdb", "current.mdb"}


    Public Sub Main()

        Try
            Console.Write("Setting user access for " + nextgen_data_folder + "...")
            SetUserAccessForDir(nextgen_data_folder)
            Console.WriteLine("Done")

            Console.Write("Setting user access for vnapvs.exe.config...")
            SetUserAccessForFile(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ATE_CONFIG_FILE_NAME))
            Console.WriteLine("Done")

            For Each fname As String In filesToBeMoved
                If System.IO.File.Exists(System.IO.Path.Combine(nextgen_data_folder, fname)) Then
                    Console.Write("Setting user access for '" + fname + "'...")
                    SetUserAccessForFile(System.IO.Path.Combine(nextgen_data_folder, fname))
                    Console.WriteLine("Done")
                End If
            Next

            Dim vnapvs_db As String = System.IO.Path.Combine(nextgen_data_folder, "vnapvs.mdb")
            ' current150.mdb is the candidate replacement; after a move it no longer exists under
            ' this name, so a later run takes the equal-version or missing-file path.
            Dim current_db As String = System.IO.Path.Combine(nextgen_data_folder, "current150.mdb")
            If System.IO.File.Exists(vnapvs_db) Then
                Dim vnapvsConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & vnapvs_db)
                Dim vnapvs_version As Integer
                Dim measurement_row_count As Object
                Try
                    vnapvsConnection.Open()
                    vnapvs_version = DBVersion(vnapvsConnection)
                    ' The row count decides below whether vnapvs.mdb holds data worth keeping as a
                    ' backup.
                    Dim cmd As New OleDbCommand("SELECT count(*) FROM Measurements", vnapvsConnection)
                    measurement_row_count = cmd.ExecuteScalar
                Finally
                    vnapvsConnection.Close()
                End Try
                Dim currentConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & current_db)
                Dim current_version As Integer
                Try
                    currentConnection.Open()
                    current_version = DBVersion(currentConnection)
                Finally
                    currentConnection.Close()
                End Try

                ' Equal versions leave both files untouched. Databases without a Version table
                ' both read as 0 and also count as equal.
                If vnapvs_version = current_version Then
                    Exit Sub
                End If

                ' The count comes back as an Object from ExecuteScalar, so this comparison is
                ' resolved at run time.
                If measurement_row_count > 0 Then
                    'Need to save database and replace
                    Dim backup_fname As String = System.IO.Path.GetFileNameWithoutExtension(vnapvs_db) + "_V" + vnapvs_version.ToString + "_" + DateTime.Now.Ticks.ToString + ".mdb"

                    ' RenameFile takes a bare file name, so the backup stays in the data folder,
                    ' e.g. version 3 gives "vnapvs_V3_<ticks>.mdb". The rename must come first
                    ' because MoveFile throws when the destination already exists.
                    My.Computer.FileSystem.RenameFile(vnapvs_db, backup_fname)
                    My.Computer.FileSystem.MoveFile(current_db, vnapvs_db)
                Else
                    'database version updated and empty, so replace
                    My.Computer.FileSystem.DeleteFile(vnapvs_db)
                    System.Threading.Thread.Sleep(300)
                    My.Computer.FileSystem.MoveFile(current_db, vnapvs_db)
                End If
            Else
                ' With no vnapvs.mdb yet, current150.mdb simply takes its name; a missing
                ' current150.mdb throws here and lands in the handler below.
                My.Computer.FileSystem.MoveFile(current_db, vnapvs_db)
            End If
        Catch ex As Exception
            ' Every failure above ends here, so Main always returns normally after the user
            ' presses a key.
            Console.WriteLine(String.Empty)
            Console.WriteLine("Exception caught: " + ex.ToString())
            Console.WriteLine(String.Empty)
            Console.WriteLine("Press any key to continue...")
            Console.Read()
            'Eat exception
        End Try

    End Sub

    ''' <summary>
    ''' Moves a file from the executable's folder into the data folder only when it exists there;
    ''' MoveFile throws if the target is already present.
    ''' </summary>
    Private Sub MoveToProgramData(fname)
        Dim exeFilePath As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fname)
        Dim programDataPath As String = System.IO.Path.Combine(nextgen_data_folder, fname)
        If System.IO.File.Exists(exeFilePath) Then
            My.Computer.FileSystem.MoveFile(exeFilePath, programDataPath)
        End If

    End Sub


    Private Function SetUserAccessForDir(ByVal FolderPath As String) As Boolean
        Dim FolderInfo As DirectorySecurity = IO.Directory.GetAccessControl(FolderPath)
        Dim NTAccount As New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)
        ' Container and object inheritance make the Write rule flow to subfolders and files
        ' created later inside the folder.
        Dim FAR As New FileSystemAccessRule(NTAccount, FileSystemRights.Write, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)
        FolderInfo.AddAccessRule(FAR)
        ' AddAccessRule merges with the folder's existing rules, so calling this twice leaves the
        ' same effective access. The function only returns True; failures surface as exceptions.
        IO.Directory.SetAccessControl(FolderPath, FolderInfo)
        Return True
    End Function
    Private Function SetUserAccessForFile(ByVal FilePath As String) As Boolean
        Dim FileInfo As FileSecurity = IO.File.GetAccessControl(FilePath)
        Dim NTAccount As New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)
        ' Files cannot pass rights to children, so this rule has no inheritance flags.
        Dim FAR As New FileSystemAccessRule(NTAccount, FileSystemRights.Write, AccessControlType.Allow)
        FileInfo.AddAccessRule(FAR)
        IO.File.SetAccessControl(FilePath, FileInfo)
        Return True
    End Function

    ''' <summary>
    ''' Each row pairs a 1-based character position with a value that BuildPassword writes at that
    ''' position as a hex digit.
    ''' </summary>
    Private Function ComputerSpecificPassword() As String
        Dim TempArray(37, 1) As UShort
        TempArray(0, 0) = 10 : TempArray(0, 1) = 0
        TempArray(1, 0) = 5 : TempArray(1, 1) = 0
        TempArray(2, 0) = 7 : TempArray(2, 1) = 0
        TempArray(3, 0) = 26 : TempArray(3, 1) = 0
        TempArray(4, 0) = 22 : TempArray(4, 1) = 0
        TempArray(5, 0) = 1 : TempArray(5, 1) = 0
        TempArray(6, 0) = 24 : TempArray(6, 1) = 0
        TempArray(7, 0) = 23 : TempArray(7, 1) = 0
        TempArray(8, 0) = 20 : TempArray(8, 1) = 0
        TempArray(9, 0) = 16 : TempArray(9, 1) = 0
        TempArray(10, 0) = 19 : TempArray(10, 1) = 0
        TempArray(11, 0) = 33 : TempArray(11, 1) = 0
        TempArray(12, 0) = 28 : TempArray(12, 1) = 0
        TempArray(13, 0) = 31 : TempArray(13, 1) = 0
        TempArray(14, 0) = 17 : TempArray(14, 1) = 0
        TempArray(15, 0) = 30 : TempArray(15, 1) = 0
        TempArray(16, 0) = 4 : TempArray(16, 1) = 0
        TempArray(17, 0) = 11 : TempArray(17, 1) = 0
        TempArray(18, 0) = 32 : TempArray(18, 1) = 0
        TempArray(19, 0) = 37 : TempArray(19, 1) = 0
        TempArray(20, 0) = 18 : TempArray(20, 1) = 0
        TempArray(21, 0) = 35 : TempArray(21, 1) = 0
        TempArray(22, 0) = 12 : TempArray(22, 1) = 0
        TempArray(23, 0) = 14 : TempArray(23, 1) = 0
        TempArray(24, 0) = 6 : TempArray(24, 1) = 0
        TempArray(25, 0) = 34 : TempArray(25, 1) = 0
        TempArray(26, 0) = 13 : TempArray(26, 1) = 0
        TempArray(27, 0) = 2 : TempArray(27, 1) = 0
        TempArray(28, 0) = 27 : TempArray(28, 1) = 0
        TempArray(29, 0) = 29 : TempArray(29, 1) = 0
        TempArray(30, 0) = 21 : TempArray(30, 1) = 0
        TempArray(31, 0) = 9 : TempArray(31, 1) = 0
        TempArray(32, 0) = 36 : TempArray(32, 1) = 0
        TempArray(33, 0) = 8 : TempArray(33, 1) = 0
        TempArray(34, 0) = 25 : TempArray(34, 1) = 0
        TempArray(35, 0) = 3 : TempArray(35, 1) = 0
        TempArray(36, 0) = 38 : TempArray(36, 1) = 0
        TempArray(37, 0) = 15 : TempArray(37, 1) = 0
        Return BuildPassword(TempArray)
    End Function
    Private Function BuildPassword(ByVal pwArray(,) As UShort) As String
        Dim pwString As String = "1234567890123456789012345678901234567890"
        ' UBound with no dimension argument gives the first dimension's bound, here 37, so all 38
        ' rows are applied.
        For i As Integer = 0 To UBound(pwArray)
            Mid(pwString, pwArray(i, 0), 1) = Hex(pwArray(i, 1))
        Next
        ' Lower-casing affects only the hex letters; characters past position 38 are dropped.
        pwString = Left(LCase(pwString), 38)
        ' Fixed positions 1, 10, 15, 20, 25 and 38 are then overwritten with braces and dashes,
        ' replacing whatever the array wrote there.
        Mid(pwString, 10, 1) = "-"
        Mid(pwString, 38, 1) = "}"
        Mid(pwString, 25, 1) = "-"
        Mid(pwString, 15, 1) = "-"
        Mid(pwString, 1, 1) = "{"
        Mid(pwString, 20, 1) = "-"
        Return pwString
    End Function


    Private Function DBVersion(ByVal dbConnection As OleDbConnection) As Integer


        ' In the OLE DB "Tables" schema, column index 2 is TABLE_NAME, which the loop below
        ' matches against "Version".
        Dim DbTables As DataTable = dbConnection.GetSchema("Tables")

        For aRow As Integer = 0 To DbTables.Rows.Count() - 1
            If DbTables.Rows(aRow).Item(2) = "Version" Then
                Dim cmd = New OleDbCommand("SELECT VersionNumber FROM Version", dbConnection)
                ' Only the first row's VersionNumber is read, and it is converted to Integer on
                ' return.
                Return cmd.ExecuteScalar
            End If
        Next
        ' A database with no Version table reports version 0.
        Return 0

    End Function

End Module
