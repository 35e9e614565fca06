' Manages the per-device data folders under DataFiles beside the application path, and the table
' of data file names used inside them. ClearFileCache deletes every folder whose name looks like a
' hyphen-separated MAC address. CreateDeviceDataDir returns one device's folder, creating it if
' needed. InitFileNames must run before FileNames is read, since the array entries start as
' Nothing.
Imports System.IO

Module modDataFiles

    Public Const DataDir As String = "DataFiles"
    Public Const DefaultsDir As String = "Defaults\VIPDevices"
    Public Const FactoryTemp As String = "factory.tmp"

    ' Array of file names with encoded path information
    ' to search for
    Public FileNames(15 - 1) As String

    Public Function ClearFileCache() As Boolean
        Dim Dirs() As String
        Dim BasePath As String
        Dim Result As Boolean
        Dim sDir As String
        Dim i As Integer

        Try
            Result = True

            ' Path to files is relative to this path
            BasePath = AppPath & DataDir
            ' AppPath is joined without a separator, so it must already end in a backslash. A
            ' missing DataFiles folder counts as nothing to clear and returns True.
            If Directory.Exists(BasePath) Then
                ' Search for MAC-address directories here
                For i = 1 To 2
                    If i = 1 Then
                        ' Each ? matches one character, so these patterns select folder names made
                        ' of six or seven two-character groups joined by hyphens, like
                        ' xx-xx-xx-xx-xx-xx.
                        Dirs = System.IO.Directory.GetDirectories(BasePath, "??-??-??-??-??-??")
                    Else
                        Dirs = System.IO.Directory.GetDirectories(BasePath, "??-??-??-??-??-??-??")
                    End If
                    If Dirs.Length > 0 Then
                        For Each sDir In Dirs
                            Try
                                ' The True argument deletes each folder together with all the
                                ' files and subfolders inside it.
                                System.IO.Directory.Delete(sDir, True)
                            Catch ex1 As Exception
                                ErrorLog.WriteException(ex1)
                                ' A folder that cannot be deleted sets the result to False, but
                                ' the loop still tries the remaining folders.
                                Result = False
                            End Try
                        Next
                    End If
                Next
            End If

            Return Result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    Public Function CreateDeviceDataDir(ByVal MacNum As String) As String

        Dim DDir As String

        Try

            ' The returned path ends with a backslash, so callers can append a file name directly.
            ' An empty string means the folder could not be created.
            DDir = AppPath & DataDir & "\" & MacNum & "\"
            If Directory.Exists(DDir) Then
                Return DDir
            Else
                Directory.CreateDirectory(DDir)
                ' Existence is checked again after creation, and an empty string is returned if
                ' the folder still does not exist.
                If Directory.Exists(DDir) Then
                    Return DDir
                Else
                    Return ""
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return ""
        End Try
    End Function

    Public Function InitFileNames() As Boolean

        Try
            ' Initialize file path arrays
            FileNames(0) = "factory.ini"
            FileNames(1) = "tooldata.ini"
            ' Entries containing {0} are format templates, so String.Format(FileNames(2), 3) gives
            ' chan3.ini.
            FileNames(2) = "chan{0}.ini"
            FileNames(3) = "input{0}.ini"
            FileNames(4) = "relay{0}.ini"
            FileNames(5) = "groups.ini"
            FileNames(6) = "cache.ini"
            FileNames(7) = "network.ini"
            FileNames(8) = "system.ini"
            FileNames(9) = "ringing.ini"
            FileNames(10) = "translate.ini"
            FileNames(11) = "comments.ini"
            FileNames(12) = "vip848.ini" ' VIP848 board config
            FileNames(13) = "vip848_sys.ini" ' VIP848 system params
            FileNames(14) = "vip848_groups.ini" ' VIP848 groups

            InitFileNames = True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            InitFileNames = False
        End Try

    End Function

End Module

' End of modDataFiles.vb
