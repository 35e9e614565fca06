''' <summary>
''' Flushes dynamic entries from the Windows ARP cache through the IP Helper API. ClearARPTable
''' reads the whole neighbour table into a byte buffer, rebuilds each row as a MIB_IPNETROW, and
''' passes the qualifying rows to DeleteIpNetEntry. Failures are logged, not raised.
''' </summary>
Public Module modARP

    Private Const NOERROR As Integer = 0
    Private Const MAXLEN_PHYSADDR As Integer = 8

    ''' <summary>
    ''' Managed mirror of one 24-byte table row. The fixed MarshalAs size keeps the 8-byte address
    ''' inline, so DeleteIpNetEntry receives the native layout.
    ''' </summary>
    Private Structure MIB_IPNETROW
        Public dwIndex As Integer
        Public dwPhysAddrLen As Integer
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
            SizeConst:=MAXLEN_PHYSADDR)> _
        Public bPhysAddr() As Byte
        Public dwAddr As Integer
        Public dwType As Integer

        Public Sub Initialize()
            ReDim bPhysAddr(MAXLEN_PHYSADDR - 1)
        End Sub
    End Structure

    Private Declare Function DeleteIpNetEntry Lib "Iphlpapi.dll" ( _
        ByRef pArpEntry As MIB_IPNETROW) As Integer
    Private Declare Function GetIpNetTable Lib "Iphlpapi.dll" Alias "GetIpNetTable" ( _
        ByRef pIpNetTable As Byte, ByRef pdwSize As Integer, _
        ByVal bOrder As Integer) As Integer

    Public Sub ClearARPTable()
        Dim lRet As Integer
        Dim lSize As Integer

        Try
            Dim bBuff() As Byte
            ' The first call passes no buffer, so it only reports the required size in lSize.
            lRet = GetIpNetTable(0, lSize, False)

            If lSize <= 0 Then Exit Sub

            ReDim bBuff(lSize - 1)
            lRet = GetIpNetTable(bBuff(0), lSize, False)

            If lRet <> NOERROR Then Exit Sub

            ' The buffer begins with the row count, and row i starts at byte 4 + 24 * i. For i = 1
            ' the row starts at byte 28 and its type is at byte 48.
            Dim iCount As Integer = BitConverter.ToInt32(bBuff, 0)
            If iCount <= 0 Then Exit Sub

            Dim i As Integer
            Dim mirARPEntry As MIB_IPNETROW
            For i = 0 To iCount - 1
                ' This allocates the 8-byte array that the BlockCopy below writes into. Without it
                ' the copy would have no destination.
                mirARPEntry.Initialize()
                mirARPEntry.dwIndex = BitConverter.ToInt32(bBuff, 4 + 24 * i)
                mirARPEntry.dwPhysAddrLen = BitConverter.ToInt32(bBuff, 8 + 24 * i)
                System.Buffer.BlockCopy(bBuff, 12 + 24 * i, mirARPEntry.bPhysAddr, 0, 8)
                mirARPEntry.dwAddr = BitConverter.ToInt32(bBuff, 20 + 24 * i)
                mirARPEntry.dwType = BitConverter.ToInt32(bBuff, 24 + 24 * i)

                ' Remove dynamic entries only
                If mirARPEntry.dwType = 3 Then
                    lRet = DeleteIpNetEntry(mirARPEntry)
                End If
            Next i
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

End Module

' End of modARP.vb
