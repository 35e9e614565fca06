Option Strict On
Option Explicit On

Imports System.Net
Imports System.Net.Sockets
Imports VIP102Tool.DataItems

''' <summary>
''' Finds devices and gives them new addresses over UDP. Requests go to the NETOPTIONS control
''' address and port; each device answers to the sending endpoint. Both public calls run on the UI
''' thread, raise their events there, and pump messages while they wait for replies.
''' </summary>
Public Class clsUDPComm
    Implements IDisposable

#Region "Events and Members"

    ''' <summary>
    ''' Short progress texts for the scan dialog.
    ''' </summary>
    Public Event ScanStatusChanged(ByVal sender As Object, ByVal e As ScanEventArgs)
    ''' <summary>
    ''' Raised once per item handed to SetDeviceIPData, after its DataWasSet is final.
    ''' </summary>
    Public Event IPDataItemProcessed(ByVal sender As Object, ByVal e As IPDataItem)

    ''' <summary>
    ''' How long replies are collected after a request, in milliseconds.
    ''' </summary>
    Private Const ReplyWindow As Integer = 2000

    Private Const ScanRequest As String = "VIP102SCAN"
    Private Const ScanReply As String = "VIP102HERE"
    Private Const SetIPRequest As String = "VIP102SETIP"
    Private Const SetIPReply As String = "VIP102IPSET"

    Private mySocket As UdpClient
    Private Canceled As Boolean
    Private Disposed As Boolean

#End Region

#Region "Construction"

    ''' <summary>
    ''' The socket is bound to any free local port; devices answer to it.
    ''' </summary>
    Public Sub New()
        Try
            mySocket = New UdpClient(0)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the socket. Repeated calls do nothing.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Try
            If Not Disposed Then
                Disposed = True
                mySocket.Close()
                mySocket = Nothing
            End If
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Stops SetDeviceIPData from starting further items; the item in progress finishes.
    ''' </summary>
    Public Sub CancelCommand()
        Canceled = True
    End Sub

    ''' <summary>
    ''' Sends one scan request and writes every device that answers into BOXES with its scan state.
    ''' MacNum "" scans all devices; otherwise only that device is kept. With ScanMissing, devices
    ''' already loaded are left as they are. Ignored MACs are dropped. Returns False when the
    ''' request could not be sent or the devices could not be saved.
    ''' </summary>
    Public Function ScanForDevices(ByVal MacNum As String, _
                                   ByVal ScanMissing As Boolean, _
                                   ByVal ScanCount As Integer) _
                               As Boolean
        Dim IgnoreMacs As ArrayList
        Dim Found As Hashtable
        Dim BoxHT As Hashtable
        Dim Fields() As String
        Dim Reply As String
        Dim Timer As clsTimer
        Dim FoundMac As String
        Dim SingleMac As String
        Dim Box As dbBox
        Dim Item As DictionaryEntry
        Try
            If Not dbAccess.GetIgnoreListMacs(IgnoreMacs) Then
                Return False
            End If
            SingleMac = FixMacForTool(MacNum)
            Found = New Hashtable

            If Not SendRequest(ScanRequest & "|" & CStr(ScanCount) & "|" & FixMacForBox(MacNum)) Then
                Return False
            End If
            RaiseEvent ScanStatusChanged(Me, New ScanEventArgs("Waiting for devices to respond..."))

            ' Replies carry the scan count, so late answers to an earlier scan are dropped. A
            ' device answering twice is kept once.
            Timer = New clsTimer
            Timer.StartTimer()
            Do While Timer.Elapsed < ReplyWindow
                Reply = ReceiveReply()
                If Reply.Length = 0 Then
                    Threading.Thread.Sleep(1)
                    System.Windows.Forms.Application.DoEvents()
                Else
                    Fields = Reply.Split("|"c)
                    If Fields.Length = 9 AndAlso Fields(0) = ScanReply AndAlso _
                       Fields(1) = CStr(ScanCount) Then
                        FoundMac = FixMacForTool(Fields(2))
                        If (Not IgnoreMacs.Contains(FoundMac)) AndAlso _
                           (SingleMac.Length = 0 OrElse FoundMac = SingleMac) Then
                            Found(FoundMac) = Fields
                        End If
                    End If
                    ' A single scan is over once its device has answered.
                    If SingleMac.Length > 0 AndAlso Found.Count > 0 Then
                        Exit Do
                    End If
                End If
            Loop

            ' AddEditBoxes overwrites every column, so a known box starts from its stored record
            ' and keeps its name and settings; only the scan fields change.
            BoxHT = New Hashtable
            For Each Item In Found
                FoundMac = CStr(Item.Key)
                Fields = CType(Item.Value, String())
                If Not dbAccess.GetBox(Box, FoundMac) Then
                    Box = New dbBox
                    Box.MacNum = FoundMac
                ElseIf ScanMissing AndAlso Box.ScanState = ScanStates.StateLoaded Then
                    Continue For
                End If
                SetBoxFromReply(Box, Fields)
                BoxHT.Add(FoundMac, Box)
            Next

            RaiseEvent ScanStatusChanged(Me, New ScanEventArgs("Found " & CStr(Found.Count) & " devices"))
            Return dbAccess.AddEditBoxes(BoxHT)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends each item's address, mask and gateway to the device with its MAC and waits for that
    ''' device's acknowledgement, which sets DataWasSet. Items without an address are not sent.
    ''' Returns True only when every item was set.
    ''' </summary>
    Public Function SetDeviceIPData(ByVal Items() As IPDataItem) As Boolean
        Dim Item As IPDataItem
        Dim AllSet As Boolean
        Dim BoxMac As String
        Dim Reply As String
        Dim Fields() As String
        Dim Timer As clsTimer
        Try
            AllSet = True
            Canceled = False
            For Each Item In Items
                If Canceled Then
                    AllSet = False
                    Exit For
                End If
                BoxMac = FixMacForBox(Item.MacNum)
                If Item.IPAddr <> "" AndAlso Item.IPAddr <> "0.0.0.0" Then
                    If SendRequest(SetIPRequest & "|" & BoxMac & "|" & Item.IPAddr & "|" & _
                                   Item.NetMask & "|" & Item.Gateway) Then
                        Timer = New clsTimer
                        Timer.StartTimer()
                        Do While Timer.Elapsed < ReplyWindow AndAlso Not Item.DataWasSet
                            Reply = ReceiveReply()
                            If Reply.Length = 0 Then
                                Threading.Thread.Sleep(1)
                                System.Windows.Forms.Application.DoEvents()
                            Else
                                Fields = Reply.Split("|"c)
                                If Fields.Length >= 2 AndAlso Fields(0) = SetIPReply AndAlso _
                                   FixMacForBox(Fields(1)) = BoxMac Then
                                    Item.DataWasSet = True
                                End If
                            End If
                        Loop
                    End If
                End If
                If Not Item.DataWasSet Then
                    AllSet = False
                End If
                RaiseEvent IPDataItemProcessed(Me, Item)
            Next
            Return AllSet
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Sends one datagram to ControlAddress:NetworkPort. When multicast scanning is on and the
    ''' address is a multicast group, the NETOPTIONS TTL is applied first.
    ''' </summary>
    Private Function SendRequest(ByVal Request As String) As Boolean
        Dim NetOption As dbNetOption
        Dim Target As IPAddress
        Dim Data() As Byte
        Dim FirstByte As Byte
        Try
            If Not dbAccess.GetNetOptions(NetOption) Then
                Return False
            End If
            Target = IPAddress.Parse(NetOption.ControlAddress)
            FirstByte = Target.GetAddressBytes()(0)
            If NetOption.MulticastScan AndAlso FirstByte >= 224 AndAlso FirstByte <= 239 Then
                mySocket.Client.SetSocketOption(SocketOptionLevel.IP, _
                                                SocketOptionName.MulticastTimeToLive, _
                                                CInt(NetOption.TTL))
            End If
            Data = System.Text.Encoding.ASCII.GetBytes(Request)
            mySocket.Send(Data, Data.Length, New IPEndPoint(Target, NetOption.NetworkPort))
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns one waiting datagram as text, or "" when none is waiting.
    ''' </summary>
    Private Function ReceiveReply() As String
        Dim Sender As IPEndPoint
        Try
            If mySocket.Available = 0 Then
                Return ""
            End If
            Sender = New IPEndPoint(IPAddress.Any, 0)
            Return System.Text.Encoding.ASCII.GetString(mySocket.Receive(Sender))
        Catch ex As SocketException
            ' Windows reports an earlier request that reached no listener as a reset on the next
            ' receive; it is not a reply and not an error.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Fills the scan fields of Box from a scan reply:
    ''' HERE|count|MAC|IP|DevType|FirmMajor.FirmMinor|ToolMajor.ToolMinor|StartupRev|Model.
    ''' ScanState is StateToolOld when the device needs a newer tool than this one, StateFirmOld
    ''' when its firmware is older than DEVTYPES requires, else StateVersOK.
    ''' </summary>
    Private Sub SetBoxFromReply(ByVal Box As dbBox, ByVal Fields() As String)
        Dim Firm() As String
        Dim Tool() As String
        Dim ReqMajor As Integer
        Dim ReqMinor As Integer
        Try
            Firm = Fields(5).Split("."c)
            Tool = Fields(6).Split("."c)
            Box.IPAddr = Fields(3)
            Box.DevType = CInt(Fields(4))
            Box.SoftwareMajor = CInt(Firm(0))
            Box.SoftwareMinor = CInt(Firm(1))
            Box.ToolVersMajor = CInt(Tool(0))
            Box.ToolVersMinor = CInt(Tool(1))
            Box.StartupRev = Fields(7)
            Box.Model = Fields(8)

            ReqMajor = dbAccess.GetDeviceTypeReqVersMajor(Box.DevType)
            ReqMinor = dbAccess.GetDeviceTypeReqVersMinor(Box.DevType)
            If (Box.ToolVersMajor > WhoAmIVersMajor) OrElse _
               (Box.ToolVersMajor = WhoAmIVersMajor AndAlso Box.ToolVersMinor > WhoAmIVersMinor) Then
                Box.ScanState = ScanStates.StateToolOld
            ElseIf (Box.SoftwareMajor < ReqMajor) OrElse _
                   (Box.SoftwareMajor = ReqMajor AndAlso Box.SoftwareMinor < ReqMinor) Then
                Box.ScanState = ScanStates.StateFirmOld
            Else
                Box.ScanState = ScanStates.StateVersOK
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

#End Region

End Class
