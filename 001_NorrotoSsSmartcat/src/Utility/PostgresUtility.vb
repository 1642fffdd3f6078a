Option Strict On
Option Explicit On
Option Infer On

Imports System.IO
Imports System.Text
Imports Norroto.Ss.Smartcat.MyApplication

Namespace Utility
Public Class PostgresUtility

    ''' <summary>
    ''' Writes a fresh pgpass.conf for psql's -w mode. An existing file is first moved to a
    ''' timestamped backup. The return value is the backup path, or "" when there was nothing to
    ''' back up, and it must be passed to DeletePgpass afterwards.
    ''' </summary>
    Public Shared Function OutputPgpass(ByVal sharedInfo As SharedInformation) As String
        Dim pgbackupPath As String = ""
        Dim pgpassPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\postgresql"

        If IO.Directory.Exists(pgpassPath) = False Then
            IO.Directory.CreateDirectory(pgpassPath)
        End If

        Dim tmpFilename As String = pgpassPath & "\pgpass.conf"
        If IO.File.Exists(tmpFilename) Then
            pgbackupPath = tmpFilename & "." & Now.ToString("yyyyMMddHHmmssfff")
            IO.File.Move(tmpFilename, pgbackupPath)
        End If

        Using sw As New StreamWriter(tmpFilename, False, System.Text.Encoding.GetEncoding("shift_jis"))
            ' The single line has the form host:port:database:user:password, which is the field
            ' order psql expects in a password file.
            sw.WriteLine(String.Join(":", New String() {sharedInfo.DbAddress, sharedInfo.DbPort, sharedInfo.DbName, sharedInfo.DbUserName, sharedInfo.DbPassWord}))
        End Using

        Return pgbackupPath
    End Function

    ''' <summary>
    ''' Deletes the temporary pgpass.conf and moves the backup, if one exists, back into its place.
    ''' An empty backupPath only deletes the file.
    ''' </summary>
    Public Shared Sub DeletePgpass(ByVal backupPath As String)
        Dim pgpaasPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\postgresql\pgpass.conf"

        If IO.File.Exists(pgpaasPath) Then
            IO.File.Delete(pgpaasPath)
        End If
        If Len(backupPath) > 0 Then
            If IO.File.Exists(backupPath) Then
                IO.File.Move(backupPath, pgpaasPath)
            End If
        End If
    End Sub
End Class
End Namespace
