' Writes the monitor CSV file and uploads it by FTP. CreateMonitorFile builds the file in two
' sections in a fixed order: a [VERSION] block, then a [BOXES] block with one line per box read
' through dbAccess. It stops after the first section that fails. SendMonitorFile pushes a local
' file to a host with the EnterpriseDT FTP client, always under the name in MonitorFile, and
' reports the outcome as one of the MON_ result codes instead of throwing.
Imports System.IO

Module modMonitorFile
    Public Const MON_FILE_VERS As Integer = 1

    ''' <summary>
    ''' Result codes of SendMonitorFile; codes 3 to 6 each name the FTP step that failed.
    ''' </summary>
    Public Const MON_SEND_FAIL As Integer = 0
    Public Const MON_SEND_SUCCESS As Integer = 1
    Public Const MON_FILE_MISSING As Integer = 2
    Public Const MON_CONNECT_FAIL As Integer = 3
    Public Const MON_LOGIN_FAIL As Integer = 4
    Public Const MON_CHMODE_FAIL As Integer = 5
    Public Const MON_CHDIR_FAIL As Integer = 6

    ''' <summary>
    ''' Remote file name for every upload, whatever the local file is called.
    ''' </summary>
    Public Const MonitorFile As String = "vipdata.csv"

    Private Const FTPTimeout As Integer = 10000     '(10 seconds)

    ''' <summary>
    ''' Has the same signature as SendMonitorFile, so an instance can wrap that function and be
    ''' invoked like any delegate.
    ''' </summary>
    Public Delegate Function SendMonitorFileDelegate(ByVal FileName As String, _
         ByVal Host As String, ByVal RemotePath As String, _
         ByVal UserName As String, ByVal Passwd As String, ByVal FTPMode As Integer, _
         ByRef ErrorString As String) As Integer

    ''' <summary>
    ''' Overwrites FileName if it exists. Returns True only when both sections were written; if the
    ''' version section fails, the boxes section is skipped.
    ''' </summary>
    Public Function CreateMonitorFile(ByVal FileName As String) As Boolean
        Dim Writer As StreamWriter = Nothing
        Dim HadError As Boolean

        Try
            HadError = False

            'create the file:
            Writer = File.CreateText(FileName)

            'write the different sections:
            If (HadError = False) Then
                If (WriteVersionSection(Writer) = False) Then HadError = True
            End If

            If (HadError = False) Then
                If (WriteBoxesSection(Writer) = False) Then HadError = True
            End If

            'clean up:
            Writer.Close()
            ' Clearing the reference after Close keeps the Finally block from closing the writer a
            ' second time; after an exception, Finally does the closing.
            Writer = Nothing

            'are we ok?
            Return (HadError = False)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        Finally
            If (Writer Is Nothing = False) Then
                Writer.Close()
                Writer = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Status records which step is running, so the Catch block can turn any exception into the
    ''' matching result code. For example, an exception in ChDir leaves Status 4 and returns
    ''' MON_CHDIR_FAIL, and one in Put leaves Status 5 and returns MON_SEND_FAIL. ErrorString
    ''' receives the exception message.
    ''' </summary>
    Public Function SendMonitorFile(ByVal FileName As String, _
                     ByVal Host As String, ByVal RemotePath As String, _
                     ByVal UserName As String, ByVal Passwd As String, ByVal FTPMode As Integer, _
                     ByRef ErrorString As String) As Integer

        Dim Status As Integer
        Dim FTP As EnterpriseDT.Net.Ftp.FTPClient = Nothing
        Dim RetVal As Integer

        Try
            RetVal = MON_SEND_FAIL
            ErrorString = ""
            Status = 0

            'verify we have a file to send:
            If (File.Exists(FileName) = False) Then
                RetVal = MON_FILE_MISSING
            Else
                'create the ftp object:
                Status = 1
                FTP = New EnterpriseDT.Net.Ftp.FTPClient()

                'connect to the device:
                FTP.RemoteHost = Host
                FTP.Timeout = FTPTimeout
                FTP.Connect()

                'login:
                Status = 2
                FTP.Login(UserName, Passwd)

                'set the mode:
                Status = 3
                ' Any FTPMode other than ACTIVE, including unknown values, selects passive mode;
                ' the mode is set before Put opens the data connection.
                If (FTPMode = EnterpriseDT.Net.Ftp.FTPConnectMode.ACTIVE) Then
                    FTP.ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.ACTIVE
                Else
                    FTP.ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.PASV
                End If

                'change directory:
                Status = 4
                ' An empty RemotePath keeps the login directory; a Nothing RemotePath throws here
                ' and is reported as MON_CHDIR_FAIL.
                If (RemotePath.Length > 0) Then
                    FTP.ChDir(RemotePath)
                End If

                'put the file:
                Status = 5
                FTP.Put(FileName, MonitorFile)

                RetVal = MON_SEND_SUCCESS
            End If

            Return RetVal

        Catch ex As Exception
            ' Login failures are kept out of the error log, but their message still goes to
            ' ErrorString.
            If (Status <> 2) Then ErrorLog.WriteException(ex)
            ErrorString = ex.Message
            If (RetVal <> MON_SEND_SUCCESS) Then
                Select Case Status
                    Case 0 : RetVal = MON_FILE_MISSING
                    Case 1 : RetVal = MON_CONNECT_FAIL
                    Case 2 : RetVal = MON_LOGIN_FAIL
                    Case 3 : RetVal = MON_CHMODE_FAIL
                    Case 4 : RetVal = MON_CHDIR_FAIL
                    Case Else : RetVal = MON_SEND_FAIL
                End Select
            End If
            Return RetVal

        Finally
            ' Quit runs only on a live connection; its errors are logged and swallowed, so they
            ' cannot replace the result already returned.
            If (FTP Is Nothing = False) Then
                If (FTP.Connected = True) Then
                    Try
                        FTP.Quit()
                    Catch ex As Exception
                        ErrorLog.WriteException(ex)
                    End Try
                End If
                FTP = Nothing
            End If
        End Try

    End Function


    ''' <summary>
    ''' Writes the [BOXES] header, then one comma-separated line per box with ten fields in a fixed
    ''' order: MAC, IP, name, device type, model, formatted version, StartupRev, channels, inputs,
    ''' relays. Returns False if the box query fails, with the header already written; zero boxes
    ''' still returns True.
    ''' </summary>
    Private Function WriteBoxesSection(ByVal sw As StreamWriter) As Boolean
        Dim Boxes() As VIP102Tool.DataItems.dbBox
        Dim NumBoxes As Integer, Index As Integer
        Dim RetVal As Boolean

        Try
            RetVal = False

            sw.WriteLine("[BOXES]")
            If (dbAccess.GetBoxes(Boxes, NumBoxes, New VIP102Tool.DataItems.BoxConditions) = True) Then
                If (NumBoxes > 0) Then
                    Dim Line As New System.Text.StringBuilder(100)
                    For Index = 0 To NumBoxes - 1
                        ' One builder is reused for every box and is emptied at the start of each
                        ' line.
                        Line.Remove(0, Line.Length)
                        Line.Append(Boxes(Index).MacNum)        'mac address
                        Line.Append(",")
                        Line.Append(Boxes(Index).IPAddr)        'ipaddress
                        Line.Append(",")
                        Line.Append(Boxes(Index).BoxName)       'name
                        Line.Append(",")
                        Line.Append(Boxes(Index).DevType)       'devicetype
                        Line.Append(",")
                        Line.Append(Boxes(Index).Model)         'model
                        Line.Append(",")
                        ' The version goes through FixBoxVersion, so a minor of 5 is written as
                        ' "05".
                        Line.Append(modDeviceInfo.FixBoxVersion( _
                                    Boxes(Index).SoftwareMajor, Boxes(Index).SoftwareMinor))    'ver
                        Line.Append(",")
                        Line.Append(Boxes(Index).StartupRev)
                        Line.Append(",")
                        Line.Append(Boxes(Index).Channels)      'channels
                        Line.Append(",")
                        Line.Append(Boxes(Index).Inputs)        'inputs
                        Line.Append(",")
                        Line.Append(Boxes(Index).Relays)        'relays
                        sw.WriteLine(Line.ToString)
                    Next
                End If
                RetVal = True
            End If
            sw.Flush()

            Return RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes four lines: the header, MON_FILE_VERS, the tool's WhoAmIVersion value and a fixed 7.
    ''' </summary>
    Private Function WriteVersionSection(ByVal sw As StreamWriter) As Boolean

        Try
            sw.WriteLine("[VERSION]")
            sw.WriteLine(CStr(MON_FILE_VERS))
            sw.WriteLine(modVIP102.WhoAmIVersion)
            sw.WriteLine(CStr(7))
            Return True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

End Module
