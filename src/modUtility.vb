' Shared helpers for a Windows Forms application: character tests used both to filter keystrokes
' and to check strings, converters that move IP, subnet and MAC text between display form and
' zero-padded or dash form, validators for IP, multicast, subnet, mask, port, MAC and caller-ID
' text, and small file, path, combo-box and pause helpers. Most dotted-text routines split the
' text themselves with InStr and Mid: they take the text before each of the first three dots and
' treat whatever remains as the last part. The validators build on AllDigits and AllHexDigits, and
' BuildIPSeq and BuildSubnetSeq build on LeadingZeros. Most routines catch every exception, write
' it to ErrorLog and return a fallback (False, an empty string or the input unchanged), so callers
' do not see exceptions.
Option Strict On
Option Explicit On
Imports System.IO
Imports System.Net

Module modUtility
    ''' <summary>
    ''' Subnet type codes: ClassA, ClassB and ClassC fix the first one, two or three octets in
    ''' BuildSubnetSeq and ValidSubnet, and the remaining octets are written as "xxx".
    ''' ValidSubnetMask also uses ClassA as octet index 0.
    ''' </summary>
    Public Const ClassA As Integer = 0
    Public Const ClassB As Integer = 1
    Public Const ClassC As Integer = 2

    Public Const MAC_SEGMENTS As Integer = 6
    ''' <summary>
    ''' Six two-character pairs plus five separators give 17 characters. ValidMacNum rejects any
    ''' other length before it splits the string.
    ''' </summary>
    Public Const MAC_LENGTH As Integer = 17

    ''' <summary>
    ''' EnsureIPData returns this value for blank input.
    ''' </summary>
    Public Const EmptyIP As String = "0.0.0.0"

    'verifies all characters in string are digits (0 - 9)
    Public Function AllDigits(ByVal Num As String) As Boolean
        Try
            Dim CharPos As Integer
            Dim NextChar As String
            AllDigits = True
            ' An empty string skips the loop and returns True, so callers that need at least one
            ' digit (ValidPort, ValidCID) check the length themselves.
            If Len(Num) > 0 Then
                For CharPos = 1 To Len(Num)
                    NextChar = Mid(Num, CharPos, 1)
                    ' Any character outside "0".."9" fails, including signs, spaces and decimal
                    ' points.
                    If NextChar < "0" Or NextChar > "9" Then
                        AllDigits = False
                        Exit For
                    End If
                Next CharPos
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            AllDigits = False
        End Try
    End Function

    'verifies all characters in string are digits (0 - 9, a - f)
    Public Function AllHexDigits(ByVal Num As String) As Boolean
        Try
            Dim CharPos As Integer
            Dim NextChar As String
            AllHexDigits = True
            If Len(Num) > 0 Then
                For CharPos = 1 To Len(Num)
                    ' Upper-casing first lets "a".."f" pass the "A".."F" test. Empty input also
                    ' returns True here.
                    NextChar = UCase(Mid(Num, CharPos, 1))
                    If (NextChar >= "0" And NextChar <= "9") Or (NextChar >= "A" And NextChar <= "F") Then
                    Else
                        AllHexDigits = False
                        Exit For
                    End If
                Next CharPos
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            AllHexDigits = False
        End Try
    End Function

    'verifies all characters in string are digits (0 - 9) or "." - for IP address
    Public Function AllIPDigits(ByVal Num As String) As Boolean
        Try
            Dim CharPos As Integer
            Dim NextChar As String
            AllIPDigits = True
            If Len(Num) > 0 Then
                For CharPos = 1 To Len(Num)
                    NextChar = Mid(Num, CharPos, 1)
                    ' Only the character set is checked. Dots in any number or position pass, so
                    ' "1..2" returns True, and ValidIP checks the structure and ranges.
                    If NextChar < "0" Or NextChar > "9" Then
                        If NextChar <> "." Then
                            AllIPDigits = False
                            Exit For
                        End If
                    End If
                Next CharPos
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            AllIPDigits = False
        End Try
    End Function

    'allows digits to be entered in a textbox
    Public Sub Allow_Digits_Only(ByRef KeyAscii As Integer)
        Try
            ' Code 8 is Backspace and always passes so the user can still delete. Any other
            ' non-digit is rejected by setting KeyAscii to 0, which the ByRef parameter hands back
            ' to the caller.
            If KeyAscii <> 8 Then
                Dim KeyChar As Char = Chr(KeyAscii)
                If KeyChar < "0"c Or KeyChar > "9"c Then KeyAscii = 0
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    'allows hex digits to entered in a textbox
    Public Sub Allow_HexDigits_Only(ByRef KeyAscii As Integer)
        Try
            If KeyAscii <> 8 Then
                ' UCase lets lowercase a-f through. The empty Then branch means accept, and only
                ' the Else clears the key.
                Dim KeyChar As Char = UCase(Chr(KeyAscii))
                If (KeyChar >= "0"c And KeyChar <= "9"c) Or (KeyChar >= "A"c And KeyChar <= "F"c) Then
                Else
                    KeyAscii = 0
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    'allows tool string characters(not a comma or quotes) to be entered in textbox
    Public Sub Allow_ToolString_Only(ByRef KeyAscii As Integer)
        Try
            If KeyAscii <> 8 Then
                Dim KeyChar As Char = UCase(Chr(KeyAscii))
                ' Blocks only the comma and the double quote, the same characters FixStringForTool
                ' strips. Every other key, Backspace included, is left unchanged.
                If KeyChar = ","c Or KeyChar = """"c Then KeyAscii = 0
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    'converts boolean to "1" (if true) or "0"
    Public Function BoolToString(ByVal ourBool As Boolean) As String
        Try
            If ourBool Then
                BoolToString = "1"
            Else
                BoolToString = "0"
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            BoolToString = "0"
        End Try
    End Function

    'builds up connect string for database
    Public Function BuildConnectString(ByVal DBPath As String, ByVal DBPasswd As String) As String
        Try
            ' Targets the Jet 4.0 OLE DB provider, and the path and password are inserted
            ' verbatim.
            Dim ConnectStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBPath & ";"
            ' The password clause is added only when a password is given, so an empty password
            ' yields just the provider and the data source.
            If Len(DBPasswd) > 0 Then
                ConnectStr = ConnectStr & "Jet OLEDB:Database Password=" & DBPasswd & ";"
            End If
            BuildConnectString = ConnectStr
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            BuildConnectString = ""
        End Try
    End Function

    'builds up a sequence from an ip address
    Public Function BuildIPSeq(ByVal IPAddr As String) As String
        Try
            Dim Ip As String, seq As String
            Dim SegNum As Integer, DotPos As Integer

            seq = ""
            For SegNum = 1 To 4
                If SegNum = 4 Then
                    Ip = IPAddr
                Else
                    DotPos = InStr(1, IPAddr, ".")
                    Ip = Mid(IPAddr, 1, DotPos - 1)
                    IPAddr = Mid(IPAddr, DotPos + 1)
                End If
                seq = seq & LeadingZeros(Ip, 3)
            Next SegNum
            BuildIPSeq = seq
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            BuildIPSeq = ""
        End Try
    End Function

    ' Builds subnet sequence
    Public Function BuildSubnetSeq(ByVal ourSubnet As String, ByVal SubnetType As Integer) As String
        Try
            Dim valStr As String
            Dim Segment As Integer, DotPos As Integer
            Dim seq As String = ""
            For Segment = 1 To 3
                ' And binds tighter than Or, so the loop stops after one octet for ClassA, two for
                ' ClassB and three for ClassC (Segment never exceeds 3). Any other SubnetType also
                ' takes three. Example: "172.16.xxx.xxx" with ClassB yields "172016".
                If SubnetType = ClassA And Segment > 1 Or SubnetType = ClassB And Segment > 2 Or SubnetType = ClassC And Segment > 3 Then
                    Exit For
                Else
                    ' Each octet taken must be followed by a dot. Otherwise Mid receives a
                    ' negative length and throws, and an empty string is returned.
                    DotPos = InStr(1, ourSubnet, ".")
                    valStr = Mid(ourSubnet, 1, DotPos - 1)
                    ourSubnet = Mid(ourSubnet, DotPos + 1)
                    seq = seq & LeadingZeros(valStr, 3)
                End If
            Next Segment
            BuildSubnetSeq = seq
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            BuildSubnetSeq = ""
        End Try
    End Function

    'centers form on screen
    Public Sub CenterScreen(ByRef frm As Form)
        Try
            'center vertically and horizontally
            frm.Left = CInt((Screen.PrimaryScreen.Bounds.Width - frm.Width) / 2)
            frm.Top = CInt((Screen.PrimaryScreen.Bounds.Height - frm.Height) / 2)

            'don't let left or top go less than 0
            If frm.Left < 0 Then frm.Left = 0
            If frm.Top < 0 Then frm.Top = 0
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    'copies a file
    Public Function CopyFile(ByVal src As String, ByVal dest As String) As Boolean
        Try
            Dim retBool As Boolean = False
            ' AndAlso means dest is deleted only when src exists. Removing dest first is needed
            ' because File.Copy without the overwrite flag throws when the target already exists.
            If System.IO.File.Exists(src) AndAlso RemoveFile(dest) Then
                System.IO.File.Copy(src, dest)
                ' Success is judged by dest existing afterwards. Errors return False without being
                ' logged.
                retBool = System.IO.File.Exists(dest)
            End If
            CopyFile = retBool
        Catch ex As Exception
            CopyFile = False
        End Try
    End Function

    'ensures that ip data is valid (returns empty ip if not data)
    Public Function EnsureIPData(ByVal IPAddr As String) As String
        Try
            If IPAddr = "" Then EnsureIPData = EmptyIP Else EnsureIPData = IPAddr
        Catch
            EnsureIPData = IPAddr
        End Try
    End Function

    'fixes ip for displaying (removes leading zeros)
    Public Function FixIP(ByVal IPAddr As String) As String
        Try
            Dim DotPos As Integer, SegmIndex As Integer
            Dim ipData As String, SegVal As String = ""
            Dim retStr As String = ""
            ipData = IPAddr
            For SegmIndex = 1 To 4
                If SegmIndex = 4 Then
                    SegVal = ipData
                Else
                    DotPos = InStr(1, ipData, ".")
                    SegVal = Mid(ipData, 1, DotPos - 1)
                    ipData = Mid(ipData, DotPos + 1)
                End If
                SegVal = CStr(CInt(SegVal))
                retStr = retStr & SegVal
                If SegmIndex <> 4 Then retStr = retStr & "."
            Next SegmIndex
            FixIP = retStr
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            FixIP = IPAddr
        End Try
    End Function

    'fixes mac number for viewing on screen (changes to all uppercase and replace all '-' with ':'
    Public Function FixMacForBox(ByVal MacNum As String) As String
        Try
            ' Produces the colon form, so "aa-bb-cc-dd-ee-ff" becomes "AA:BB:CC:DD:EE:FF".
            ' FixMacForTool does the reverse.
            MacNum = UCase(Replace(MacNum, "-", ":"))
            FixMacForBox = MacNum
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            FixMacForBox = MacNum
        End Try
    End Function

    'fixes mac number for tool (changes to all uppercase and replace all ':' with '-'
    Public Function FixMacForTool(ByVal MacNum As String) As String
        Try
            ' The dash form is the only one ValidMacNum accepts, so colon-form text must pass
            ' through here before that check can succeed.
            MacNum = UCase(Replace(MacNum, ":", "-"))
            FixMacForTool = MacNum
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            FixMacForTool = MacNum
        End Try
    End Function

    'fixes path (adds the platform's trailing directory separator if needed: "\" on Windows, "/" on Linux)
    Public Function FixPath(ByVal ourPath As String) As String
        Try
            Dim Lpath As Integer, pData As String
            Lpath = Len(ourPath)
            ' Empty input stays empty instead of becoming a bare separator.
            If Lpath = 0 Then
                FixPath = ""
            Else
                pData = Microsoft.VisualBasic.Right(ourPath, 1)
                ' Only DirectorySeparatorChar counts, so on Windows a path ending in "/" still
                ' gets "\" appended. "C:\data" becomes "C:\data\".
                If pData = System.IO.Path.DirectorySeparatorChar Then
                    FixPath = ourPath
                Else
                    FixPath = ourPath & System.IO.Path.DirectorySeparatorChar
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            FixPath = ourPath
        End Try
    End Function

    'returns a string that can be used for option fields (no commas or quotes and all single spaces
    ' as well as "Trimmed" string)
    Public Function FixStringForTool(ByVal ourString As String) As String
        Try
            Dim retStr As String = ourString

            'remove commas and quotation marks
            retStr = Replace(retStr, ",", "")
            retStr = Replace(retStr, """", "")

            'fix spaces
            retStr = removeSpace(retStr)

            'trim whitespace from beginning and end
            retStr = Trim(retStr)
            FixStringForTool = retStr
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            FixStringForTool = ourString
        End Try
    End Function

    'appends a "." if not already at end
    Public Function GetSubnetData(ByVal ourSubnet As String) As String
        Try
            GetSubnetData = ourSubnet
            If Len(GetSubnetData) > 0 Then
                ' Turns ValidSubnet-style input into a prefix. "172.16.xxx.xxx" loses both ".xxx"
                ' parts to give "172.16", and then gets the trailing dot, giving "172.16.".
                GetSubnetData = Replace(GetSubnetData, ".xxx", "")  'for removing "xxx"
                If Mid(GetSubnetData, Len(GetSubnetData), 1) <> "." Then GetSubnetData = GetSubnetData & "."
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetSubnetData = ourSubnet
        End Try
    End Function

    'checks if two ip addresses are on the same subnet
    Public Function IsSameSubnet(ByVal IPAddr1 As String, ByVal IPAddr2 As String, ByVal SubnetMask As String) As Boolean
        Try
            Dim i As Integer
            ' IPAddress.Parse throws on text it cannot read, and the catch turns that into False.
            ' The shape of the mask is not checked here; ValidSubnetMask does that.
            Dim addr1 As IPAddress = System.Net.IPAddress.Parse(IPAddr1)
            Dim addr2 As IPAddress = System.Net.IPAddress.Parse(IPAddr2)
            Dim submask As IPAddress = System.Net.IPAddress.Parse(SubnetMask)
            Dim bytes1 As Byte() = addr1.GetAddressBytes()
            Dim bytes2 As Byte() = addr2.GetAddressBytes()
            Dim bytes3 As Byte() = submask.GetAddressBytes()

            IsSameSubnet = True
            ' IPv6 text parses to 16 bytes, so anything other than four bytes in any of the three
            ' inputs is reported as not on the same subnet.
            If bytes1.GetUpperBound(0) <> 3 Or bytes2.GetUpperBound(0) <> 3 Or bytes3.GetUpperBound(0) <> 3 Then
                IsSameSubnet = False
            Else
                For i = 0 To 3
                    If (bytes1(i) And bytes3(i)) <> (bytes2(i) And bytes3(i)) Then
                        IsSameSubnet = False
                        Exit For
                    End If
                Next i
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            IsSameSubnet = False
        End Try
    End Function

    'adds the correct number of zeros in front of string
    Public Function LeadingZeros(ByVal ourStr As String, ByVal numChars As Byte) As String
        Try
            ' Prepends numChars zeros and then keeps the rightmost numChars characters, so ("7",
            ' 3) gives "007". An input longer than numChars is cut from the left, so ("1234", 3)
            ' gives "234".
            LeadingZeros = Microsoft.VisualBasic.Right(New String("0"c, CInt(numChars)) & ourStr, CInt(numChars))
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            LeadingZeros = ourStr
        End Try
    End Function

    ' Pauses for specified number of milliseconds
    Public Sub milliseconds(ByVal Num As Integer)
        Try
            Dim timer As New clsTimer
            Dim elapsed As Integer

            timer.StartTimer()
            ' Sleeps 1 ms at a time until timer.Elapsed reaches Num, so a Num of zero or less
            ' returns at once. DoEvents keeps the UI responsive but lets queued UI events run
            ' during the pause, so their handlers may execute before this returns.
            Do While elapsed < Num
                Threading.Thread.Sleep(1)
                System.Windows.Forms.Application.DoEvents()
                elapsed = timer.Elapsed
            Loop
            timer = Nothing

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    'removes a file (if it exists)
    Public Function RemoveFile(ByVal src As String) As Boolean
        Try
            ' File.Delete does not throw when the file is absent, so a missing file counts as
            ' removed and returns True. A file that still exists, or any exception such as a
            ' missing folder or denied access, gives False without logging.
            System.IO.File.Delete(src)
            If System.IO.File.Exists(src) = False Then
                RemoveFile = True
            Else
                RemoveFile = False
            End If
        Catch ex As Exception
            RemoveFile = False
        End Try
    End Function

    ' removes extra spaces in a string (within the string	-- not leading or trailing)
    Public Function removeSpace(ByVal ourString As String) As String
        Try
            Dim sID As String = "", validStr As String = "", retBool As Boolean, tmp As String, DotPos As Integer

            validStr = ""
            tmp = Trim(ourString)
            retBool = False
            ' All-space input trims to empty, skips the loop and returns "".
            If Len(tmp) > 0 Then
                ' Each pass appends the text before the first space plus one space, then trims the
                ' rest so that a run of spaces collapses to one. When no space remains, the tail
                ' is appended, so "a   b  c" becomes "a b c". Tabs are not treated as spaces.
                Do While retBool = False
                    DotPos = InStr(1, tmp, " ")
                    If DotPos = 0 Then
                        validStr = validStr & tmp
                        retBool = True
                    Else
                        sID = Mid(tmp, 1, DotPos - 1)
                        validStr = validStr & sID & " "
                        tmp = Trim(Mid(tmp, DotPos + 1))
                    End If
                Loop
            End If
            removeSpace = Trim(validStr)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            removeSpace = ourString
        End Try
    End Function

    'selects item in combo chosen by value (used for combos that hold subclasses of "clsItemForList")
    Public Function SelectComboByValue(ByRef cbo1 As System.Windows.Forms.ComboBox, ByVal ItemValue As Integer) As Boolean
        Try
            Dim i As Integer, maxItems As Integer, selectedB As Boolean, retBool As Boolean

            selectedB = False
            If cbo1.Items.Count > 0 Then
                maxItems = cbo1.Items.Count - 1
                ' Linear scan in which the first item whose ItemVal equals ItemValue is selected.
                ' With no match, the current selection is left as it was and False is returned. A
                ' non-clsItemForList item met before a match makes CType throw, which is logged
                ' and returns False.
                For i = 0 To maxItems
                    If ItemValue = CType(cbo1.Items.Item(i), clsItemForList).ItemVal Then
                        cbo1.SelectedIndex = i
                        selectedB = True
                        Exit For
                    End If
                Next
            End If
            retBool = selectedB
            SelectComboByValue = retBool
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SelectComboByValue = False
        End Try
    End Function

    'selects item in combo chosen by value (used for combos that hold subclasses of "clsItemForStrList")
    Public Function SelectStrComboByValue(ByRef cbo1 As System.Windows.Forms.ComboBox, ByVal ItemValue As String) As Boolean
        Try
            Dim i As Integer, maxItems As Integer, selectedB As Boolean, retBool As Boolean

            selectedB = False
            If cbo1.Items.Count > 0 Then
                maxItems = cbo1.Items.Count - 1
                For i = 0 To maxItems
                    ' Same scan as SelectComboByValue, but for clsItemForStrList items compared as
                    ' strings.
                    If ItemValue = CType(cbo1.Items.Item(i), clsItemForStrList).ItemVal Then
                        cbo1.SelectedIndex = i
                        selectedB = True
                        Exit For
                    End If
                Next
            End If
            retBool = selectedB
            SelectStrComboByValue = retBool
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SelectStrComboByValue = False
        End Try
    End Function

    'validation routine for CID (Caller ID)
    'format: nnn-nnn-nnnn
    Public Function ValidCID(ByVal CIDStr As String) As Boolean
        Try
            Dim segIndex As Integer, DotPos As Integer, retBool As Boolean
            Dim numStr As String, Data As String
            Dim validLen As Boolean

            retBool = False
            Data = CIDStr
            For segIndex = 0 To 2
                numStr = ""
                validLen = False
                ' The third group is the whole remainder, so any further dash makes it longer than
                ' four characters or adds a non-digit, and it fails.
                If segIndex = 2 Then
                    numStr = Data
                Else
                    DotPos = InStr(Data, "-")
                    ' The first two groups end at the first dash. A DotPos of 0 (no dash) or 1
                    ' (leading dash) leaves numStr empty, so the length check fails.
                    If DotPos <= 1 Then
                        numStr = ""
                    Else
                        numStr = Mid(Data, 1, DotPos - 1)
                        Data = Mid(Data, DotPos + 1)
                    End If
                End If

                ' Groups 0 and 1 need exactly three digits and group 2 exactly four, so
                ' "555-123-4567" passes and "555-1234-567" fails on the second group.
                If (segIndex = 2 And numStr.Length = 4) Or (segIndex <> 2 And numStr.Length = 3) Then
                    If AllDigits(numStr) Then
                        validLen = True
                    End If
                End If

                If validLen Then
                    ' True is set only after the last group passes; any earlier failure exits with
                    ' False.
                    If segIndex = 2 Then retBool = True
                Else
                    Exit For
                End If
            Next segIndex
            ValidCID = retBool
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ValidCID = False
        End Try
    End Function

    'validate an ip address
    Public Function ValidIP(ByVal IPAddr As String, ByVal FullRange As Boolean) As Boolean
        ' 224 starts the multicast range, so ValidClass - 1 = 223 caps the first octet when
        ' FullRange is False.
        Const ValidClass As Integer = 224
        Const LoopBackBeg As Integer = 127

        Try
            Dim SaveStr As String, retBool As Boolean, Data As String
            Dim SegNum As Integer, DotPos As Integer
            Dim begNum As Integer, endNum As Integer

            ValidIP = True
            Data = IPAddr
            SaveStr = ""
            For SegNum = 1 To 4
                If SegNum = 4 Then
                    ' The fourth octet is the whole remainder, so an extra dot, as in "1.2.3.4.5",
                    ' makes it fail AllDigits.
                    SaveStr = Data
                Else
                    DotPos = InStr(Data, ".")
                    ' A missing or leading dot fails here, and the remaining checks are skipped
                    ' through the ValidIP flag.
                    If DotPos <= 1 Then
                        ValidIP = False
                    Else
                        SaveStr = Mid(Data, 1, DotPos - 1)
                    End If
                End If
                If ValidIP Then
                    If AllDigits(SaveStr) Then
                        ' One to three digits are required, so "0010" fails even though its value
                        ' fits.
                        If Len(SaveStr) >= 1 And Len(SaveStr) <= 3 Then
                            If FullRange = True Then
                                begNum = 0
                                endNum = 255
                            Else
                                If SegNum = 1 Then
                                    begNum = 1
                                    endNum = ValidClass - 1
                                ElseIf SegNum = 4 Then
                                    begNum = 1
                                    endNum = 254
                                Else
                                    begNum = 0
                                    endNum = 255
                                End If

                                'A loopback address is any address that begins with 127.
                                If SegNum = 1 And CDbl(SaveStr) = LoopBackBeg Then ValidIP = False
                            End If
                            If CInt(SaveStr) >= begNum And CInt(SaveStr) <= endNum Then
                                Data = Mid(Data, DotPos + 1)
                            Else
                                ValidIP = False
                            End If
                        Else
                            ValidIP = False
                        End If
                    Else
                        ValidIP = False
                    End If
                End If
                If ValidIP = False Then Exit For
            Next SegNum
            retBool = ValidIP
            ValidIP = retBool
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ValidIP = False
        End Try
    End Function

    'validation routine for checking if mac number is formatted correctly
    Public Function ValidMacNum(ByVal MacNum As String) As Boolean
        Try
            Dim SaveStr As String
            Dim Segm As Integer, DotPos As Integer
            Dim retBool As Boolean

            retBool = False
            ' Returns the default False when the length is not 17, before any splitting.
            If Len(MacNum) <> MAC_LENGTH Then Exit Function
            'go through and check each portion of MacNum
            For Segm = 1 To 6
                SaveStr = ""
                DotPos = InStr(1, MacNum, "-")
                ' Each pair must be followed by a dash at position 3, and on the sixth pass no
                ' dash may remain. "00-1A-2B-3C-4D-5E" passes, while the colon form fails on the
                ' first pass because InStr finds no dash.
                If DotPos = 3 Then
                    SaveStr = Mid(MacNum, 1, 2)
                    MacNum = Mid(MacNum, 4)
                ElseIf DotPos = 0 And Segm = 6 Then
                    SaveStr = MacNum
                End If
                ' Any other dash position leaves SaveStr empty, which exits with False. True is
                ' set only when the sixth pair is valid hex.
                If Len(SaveStr) <> 2 Then Exit For
                If AllHexDigits(SaveStr) Then
                    If Segm = 6 Then retBool = True
                Else
                    Exit For
                End If
            Next Segm
            ValidMacNum = retBool
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ValidMacNum = False
        End Try
    End Function

    'validate a multicast address
    Public Function ValidMulticast(ByVal IPAddr As String) As Boolean
        Try
            Const ClassMC As Integer = 224
            Const ClassEnd As Integer = 239

            Dim retBool As Boolean, Data As String, seg0, seg2 As Boolean
            Dim SegNum As Integer, DotPos As Integer, begNum As Integer
            Dim endNum As Integer, SaveStr As String

            ValidMulticast = True
            seg0 = False
            seg2 = False
            Data = IPAddr
            SaveStr = ""
            For SegNum = 1 To 4
                If SegNum = 4 Then
                    SaveStr = Data
                Else
                    DotPos = InStr(Data, ".")
                    If DotPos <= 1 Then
                        ValidMulticast = False
                    Else
                        SaveStr = Mid(Data, 1, DotPos - 1)
                    End If
                End If

                If ValidMulticast Then
                    If AllDigits(SaveStr) Then
                        If Len(SaveStr) >= 1 And Len(SaveStr) <= 3 Then
                            If SegNum = 1 And CInt(SaveStr) = ClassMC Then seg0 = True
                            If SegNum = 2 And CInt(SaveStr) = 0 Then seg2 = True

                            If SegNum = 1 Then
                                begNum = ClassMC : endNum = ClassEnd
                            Else
                                If SegNum = 3 And seg0 And seg2 Then
                                    begNum = 1 : endNum = 255
                                Else
                                    begNum = 0 : endNum = 255
                                End If
                            End If
                            If CInt(SaveStr) >= begNum And CInt(SaveStr) <= endNum Then
                                Data = Mid(Data, DotPos + 1)
                            Else
                                ValidMulticast = False
                            End If
                        Else
                            ValidMulticast = False
                        End If
                    Else
                        ValidMulticast = False
                    End If
                End If
                If Not ValidMulticast Then Exit For
            Next SegNum
            retBool = ValidMulticast
            ValidMulticast = retBool
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ValidMulticast = False
        End Try
    End Function

    'Validates Port Number
    Public Function ValidPort(ByVal PortNum As String) As Boolean
        Try
            Dim retBool As Boolean

            retBool = False
            ' Length is checked first because AllDigits accepts an empty string. Val on digit-only
            ' text gives its number, so "0" through "65535" pass (leading zeros allowed) and
            ' "65536" fails.
            If Len(PortNum) > 0 AndAlso AllDigits(PortNum) Then
                If Val(PortNum) >= 0 And Val(PortNum) <= 65535 Then
                    retBool = True
                End If
            End If
            ValidPort = retBool
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ValidPort = False
        End Try
    End Function

    'validate a Subnet
    Public Function ValidSubnet(ByVal ourSubnet As String, ByVal SubnetType As Integer) As Boolean
        Const ValidClass As Integer = 224
        Const LoopBackBeg As Integer = 127
        Dim segment As Integer, begNum As Integer, endNum As Integer, DotPos As Integer
        Dim segVal As Integer, valStr As String, retBool As Boolean
        Dim validSeg As Boolean

        Try
            ValidSubnet = False
            For segment = 1 To 4
                valStr = ""
                validSeg = False
                'get next byte
                If segment = 4 Then
                    valStr = ourSubnet
                Else
                    DotPos = InStr(ourSubnet, ".")
                    If DotPos > 1 Then
                        valStr = Mid(ourSubnet, 1, DotPos - 1)
                        ourSubnet = Mid(ourSubnet, DotPos + 1)
                    End If
                End If

                ' A segment without a following dot stays empty and fails this length check.
                If Len(valStr) >= 1 And Len(valStr) <= 3 Then
                    If (SubnetType = ClassA) And (segment > 1) Or (SubnetType = ClassB) And (segment > 2) Or (SubnetType = ClassC) And (segment > 3) Then
                        If valStr = "xxx" Then validSeg = True
                    Else
                        If AllDigits(valStr) Then
                            ' As in ValidIP, the first octet must be 1-223 and not 127. Later
                            ' numeric octets may be 0-255.
                            If segment = 1 Then
                                begNum = 1
                                endNum = ValidClass - 1
                            Else
                                begNum = 0 : endNum = 255
                            End If
                            segVal = CInt(valStr)
                            If segVal >= begNum And segVal <= endNum Then
                                If segment = 1 Then
                                    If CDbl(valStr) <> LoopBackBeg Then
                                        validSeg = True
                                    End If
                                Else
                                    validSeg = True
                                End If
                            End If
                        End If
                    End If
                End If

                If validSeg Then
                    ' True is set only once the fourth segment validates.
                    If segment = 4 Then ValidSubnet = True
                Else
                    Exit For
                End If
            Next
            retBool = ValidSubnet
            ValidSubnet = retBool
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ValidSubnet = False
        End Try
    End Function

    'validates the subnet mask
    Public Function ValidSubnetMask(ByVal SubnetMask As String) As Boolean
        Dim segVal As Integer, retBool As Boolean, valBool As Boolean
        Dim segNum As Integer, dotPos As Integer, Seg As Integer
        Dim Data As String, valStr As String, segData(3) As Integer
        Try
            retBool = True
            Data = SubnetMask
            For Seg = 0 To 3
                valStr = ""
                segVal = 0
                dotPos = 0
                If Seg = 3 Then
                    valStr = Data
                Else
                    dotPos = InStr(1, Data, ".")
                    If dotPos <= 1 Then
                        retBool = False
                    Else
                        valStr = Mid(Data, 1, dotPos - 1)
                        Data = Mid(Data, dotPos + 1)
                    End If
                End If
                ' Octet values are checked only while the string is still well formed; a missing
                ' dot has already set retBool to False.
                If retBool Then  'If All properly formated, Then check values
                    If Len(valStr) < 1 Or Len(valStr) > 3 Then
                        retBool = False
                    ElseIf Not AllDigits(valStr) Then
                        retBool = False
                    Else
                        segVal = CInt(valStr)
                        segData(Seg) = segVal
                        If Seg = ClassA And segVal = 0 Then
                            retBool = False
                        ElseIf Seg = 3 And (segVal = 254 Or segVal = 255) Then
                            retBool = False
                        ElseIf segVal <> 0 And segVal <> 128 And segVal <> 192 And segVal <> 224 And segVal <> 240 And segVal <> 248 And segVal <> 252 And segVal <> 254 And segVal <> 255 Then
                            retBool = False
                        End If
                    End If  'End Check for valStr
                End If
                If Not retBool Then Exit For
            Next

            'Check for proper ordering
            If retBool Then
                For Seg = 1 To 3
                    If segData(Seg) <> 0 Then
                        For segNum = 0 To (Seg - 1)
                            If segData(segNum) <> 255 Then
                                retBool = False
                                Exit For
                            End If
                        Next
                    End If
                    If retBool = False Then Exit For
                Next
            End If
            If retBool Then
                For Seg = 0 To 2
                    If segData(Seg) <> 255 Then
                        For segNum = Seg + 1 To 3
                            If segData(segNum) <> 0 Then
                                retBool = False
                                Exit For
                            End If
                        Next
                    End If
                    If retBool = False Then Exit For
                Next
            End If
            valBool = retBool
            ValidSubnetMask = valBool
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ValidSubnetMask = False
        End Try
    End Function

End Module
