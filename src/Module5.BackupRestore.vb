' Backs up and restores the application's database for whichever engine DatabaseType selects: SQL
' Server through SMO, Access through the JRO compaction engine, and MySQL through MySqlBackup.
' Database_BackUp and Database_Restore each take a file path and show an error box if an exception
' is caught. They return True only in that case, so False means success or, for a backup, that the
' target file already existed. For Access, both close AccessConnection before touching the file
' and reopen it through GeneralConnection afterwards, even after a failure. Backup_Dealy calls
' Database_BackUp at most once a day per location and prunes old backups on Flash_Driver.
Imports MySql.Data.MySqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common

Partial Module Module5

#Region "Database BackUP"
    ''' <summary>
    ''' SS is the full path of the backup file to create, and the result is an error flag rather
    ''' than a success flag.
    ''' </summary>
    Public Function Database_BackUp(ByVal SS As String) As Boolean
        Database_BackUp = False
        ' An existing file is never overwritten; the call returns False without making a backup.
        If IO.File.Exists(SS) Then Exit Function
        If DatabaseType = DBType.SqlServer Then
            ' A fresh SMO server connection is built from SrvrConnectionString on each call
            ' instead of reusing an open connection.
            Dim SqlConnection As New Microsoft.Data.SqlClient.SqlConnection(SrvrConnectionString) : Dim ServerConnection _
            As New Microsoft.SqlServer.Management.Common.ServerConnection(SqlConnection) : Dim ThisServer _
            As New Microsoft.SqlServer.Management.Smo.Server(ServerConnection)
            Dim bbu As New Microsoft.SqlServer.Management.Smo.Backup
            ' Sets up a full, non-incremental database backup with checksums enabled, labelled
            ' with the database name and today's date.
            bbu.Action = Microsoft.SqlServer.Management.Smo.BackupActionType.Database : bbu.Database = DataName : bbu.BackupSetDescription _
            = "Database " & DataName & " Backup " & Date.Today.ToShortDateString : bbu.BackupSetName = DataName & _
            "_backup" : bbu.Incremental = False : bbu.Checksum = True : bbu.LogTruncation = Microsoft.SqlServer.Management.Smo.BackupTruncateLogType.Truncate
            Dim bdi As New BackupDeviceItem(SS, DeviceType.File) : bbu.Devices.Add(bdi)
            Try : bbu.SqlBackup(ThisServer) : Catch ex As Exception
                MessageBox.Show(LMessage(13) & vbNewLine & "Exception message :" & vbNewLine & vbTab & ex.Message, STitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error) : Database_BackUp = True
            End Try
        ElseIf DatabaseType = DBType.Access Then
            Try
                Dim JET As Object = CreateObject("JRO.JetEngine")
                ' The Jet file is closed before it is compacted, so the live connection is dropped
                ' here and reopened below; compacting DataName into SS produces the backup copy.
                AccessConnection.Close()
                JET.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName, _
                                    "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & SS)
                GeneralConnection(DataName, False)
            Catch ex As Exception
                MessageBox.Show(LMessage(13) & vbNewLine & "Exception message :" & vbNewLine & vbTab & ex.Message, STitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error) : GeneralConnection(DataName, False) : Database_BackUp = True
            End Try
        ElseIf DatabaseType = DBType.MySQL Then
            Try
                Using cmdBackup As New MySqlCommand()
                    ' The command gets its connection only after MySqlBackup wraps it, and the
                    ' export runs over the shared MySQLConnection as it stands, without opening it
                    ' here.
                    Using mb As New MySqlBackup(cmdBackup) : cmdBackup.Connection = MySQLConnection : mb.ExportToFile(SS) : End Using
                End Using
            Catch ex As Exception
                MessageBox.Show(LMessage(13) & vbNewLine & "Exception message :" & vbNewLine & vbTab & ex.Message, STitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error) : Database_BackUp = True
            End Try
        End If
    End Function
    ''' <summary>
    ''' Replaces the live database with the contents of backup file SS; like Database_BackUp, it
    ''' returns True only when an exception was caught.
    ''' </summary>
    Public Function Database_Restore(ByVal SS As String) As Boolean
        Database_Restore = False
        If DatabaseType = DBType.SqlServer Then
            Dim SqlConnection As New Microsoft.Data.SqlClient.SqlConnection(SrvrConnectionString) : Dim ServerConnection As New Microsoft.SqlServer.Management.Common.ServerConnection(SqlConnection) : Dim ThisServer As New Microsoft.SqlServer.Management.Smo.Server(ServerConnection)
            ' ReplaceDatabase lets the restore overwrite the existing database of the same name,
            ' and ContinueAfterError lets it go on past checksum errors.
            Dim rb As New Microsoft.SqlServer.Management.Smo.Restore : rb.Action = Microsoft.SqlServer.Management.Smo.RestoreActionType.Database : rb.Checksum = True : rb.ContinueAfterError = True : rb.Database = DataName : rb.Devices.Add(New Microsoft.SqlServer.Management.Smo.BackupDeviceItem(SS, Microsoft.SqlServer.Management.Smo.DeviceType.File)) : rb.ReplaceDatabase = True : rb.Partial = False
            Try
                ' The backup is verified first; if verification returns False, nothing is touched
                ' and the function still returns False.
                If rb.SqlVerify(ThisServer) = True Then
                    ' Other sessions on the database are killed and the database is detached
                    ' before restoring, so no open connection holds it during the restore.
                    ThisServer.KillAllProcesses(DataName) : ThisServer.DetachDatabase(DataName, True) : rb.SqlRestore(ThisServer)
                End If
            Catch ex As Exception
                MessageBox.Show(LMessage(14) & vbNewLine & "Exception message :" & vbNewLine & vbTab & ex.Message, STitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error) : Database_Restore = True
            End Try
        ElseIf DatabaseType = DBType.Access Then
            Try
                Dim JET As Object = CreateObject("JRO.JetEngine") : AccessConnection.Close()
                ' CompactDatabase will not write over an existing file, so the backup is compacted
                ' into a new file beside the live database, which is replaced only once that worked.
                If IO.File.Exists(DataName & ".tmp") Then IO.File.Delete(DataName & ".tmp")
                JET.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & SS, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName & ".tmp")
                ' The live file is removed only after compaction into the temporary file has
                ' succeeded, so a failed compaction leaves the current database in place.
                If IO.File.Exists(DataName) Then IO.File.Delete(DataName)
                IO.File.Move(DataName & ".tmp", DataName)
                GeneralConnection(DataName, False)
            Catch ex As Exception
                MessageBox.Show(LMessage(14) & vbNewLine & "Exception message :" & vbNewLine & vbTab & ex.Message, STitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                GeneralConnection(DataName, False) : Database_Restore = True
            End Try
        ElseIf DatabaseType = DBType.MySQL Then
            Try
                Using cmdBackup As New MySqlCommand()
                    Using mb As New MySqlBackup(cmdBackup) : cmdBackup.Connection = MySQLConnection : mb.ImportFromFile(SS) : End Using
                End Using
            Catch ex As Exception
                MessageBox.Show(LMessage(14) & vbNewLine & "Exception message :" & vbNewLine & vbTab & ex.Message, STitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error) : Database_Restore = True
            End Try
        End If
    End Function
    ''' <summary>
    ''' Runs only when Users_Check(2) is True. On Error Resume Next makes any failing step fall
    ''' through to the next, so the cursor is still reset at the end.
    ''' </summary>
    Public Sub Backup_Dealy()
        On Error Resume Next

        If Users_Check(2) = True Then
            ' Flash-drive backups dated before this cutoff, fifteen days ago, are deleted below; a
            ' backup exactly fifteen days old is kept.
            Dim F_Dat As Date = DateAdd("D", -15, Now.Date)
            Dim Dat_Cur As String
            Dim Dat_Lim As String
            FrmMain.Cursor = Cursors.WaitCursor
            Dim NameF As String = Safe_Datafile(DataName)
            ' Gives names of the form NameF_ddMMyyyy.BAK; the existence checks below allow at most
            ' one backup per day in each location.
            Dim DName As String = Format(Now.Day, "00") & Format(Now.Month, "00") & Format(Now.Year, "0000")
            If Not IO.File.Exists(Application.StartupPath & "\BackUp\" & NameF & "_" & DName & ".BAK") Then Database_BackUp(Application.StartupPath & "\BackUp\" & NameF & "_" & DName & ".BAK")
            If Flash_Driver <> "" Then
                If Not IO.File.Exists(Flash_Driver & "\" & NameF & "_" & DName & ".BAK") Then
                    If MsgBox(LMessage(15), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
                        Database_BackUp(Flash_Driver & "\" & NameF & "_" & DName & ".BAK")
                    End If
                End If
                ' Setting Path fills the list box with the file names in Flash_Driver, which is
                ' how that folder is enumerated.
                FrmMain.FileListBox1.Path = Flash_Driver : Dim Dat_Ttem As String
                For Each Dat_Cur In FrmMain.FileListBox1.Items
                    If Mid(Dat_Cur, 1, Len(NameF)) = NameF Then
                        ' Rebuilds the date in the name as yyyyMMdd. With NameF "Shop", a file
                        ' "Shop_ddMMyyyy.BAK" has its underscore at position 5, so the day is read
                        ' from position 6, the month from 8 and the year from 10.
                        Dat_Ttem = Mid(Dat_Cur, Len(NameF) + 6, 4) & Mid(Dat_Cur, Len(NameF) + 4, 2) & Mid(Dat_Cur, Len(NameF) + 2, 2)
                        Dat_Lim = Format(F_Dat.Year, "0000") & Format(F_Dat.Month, "00") & Format(F_Dat.Day, "00")
                        ' Both strings are fixed-width yyyyMMdd, so string comparison orders them
                        ' the same way as the dates they hold.
                        If Dat_Ttem < Dat_Lim Then IO.File.Delete(Flash_Driver & "\" & Dat_Cur)
                    End If
                Next
            End If
            FrmMain.Cursor = Cursors.Default
        End If
    End Sub
#End Region

End Module
