''' <summary>
''' Shows the dial codes in CodesToList with a title and message chosen by CodeErrorType. Set
''' EnteredCode, CodesToList and CodeErrorType before the form loads.
''' </summary>
Public Class frmDialCodeError
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region " Declarations "
    Private Const CodeCol As Integer = 0
    Private Const TypeCol As Integer = 1

    '******************************************************************************
    'This is the dialcode detected by the tool
    '******************************************************************************
    Public EnteredCode As String

    '******************************************************************************
    'This is the code that we collect which will be added to the listview for display
    '******************************************************************************
    Public CodesToList As ArrayList

    Public Enum CodeErrorTypes
        ConflictEntered     'Code as entered pops up with this error
        AllConflicts        'Runs thru all codes
        CodeLengths         'Error on incorrect code lengths
    End Enum

    ''' <summary>
    ''' If this is never set, it defaults to ConflictEntered, the enum member with value 0.
    ''' </summary>
    Public CodeErrorType As CodeErrorTypes
    Private ListSorter As clsListViewSorter
#End Region

#Region " Form Load "
    '*******************************************************************************
    '	NAME:           frmDialCodeError_Load
    '	DESCRIPTION:    Initializes the form
    '
    '	PARAMETERS:     sender - the object that raised the event
    '                   e - the events associated with the load
    '
    '	RETURNS:        none
    '*******************************************************************************
    Private Sub frmDialCodeError_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Takes its icon from the main form, so frmMaine.DefInstance must already exist.
            Icon = frmMaine.DefInstance.Icon

            ListSorter = New clsListViewSorter
            'The list is viewed differently depending on the type of error
            'that has been detected.
            Select Case CodeErrorType
                ' There is no empty-list check here, so the message stays red even when
                ' CodesToList is empty.
                Case CodeErrorTypes.ConflictEntered
                    Me.Text = "Conflict Detected"
                    ListSorter.OrderForSort = SortOrder.Ascending

                    Me.lblMsg.ForeColor = Color.Firebrick
                    Me.lblMsg.Text = "The dial code '" _
                        & Me.EnteredCode _
                        & "' conflicts with the following existing dial codes:"

                Case CodeErrorTypes.AllConflicts
                    Me.Text = "Dial Code Conflicts"
                    ListSorter.OrderForSort = SortOrder.Ascending

                    ' If CodesToList is Nothing, this throws. The exception is logged, and the
                    ' form opens with its designer text and an empty list.
                    If CodesToList.Count = 0 Then
                        Me.lblMsg.ForeColor = Color.ForestGreen
                        Me.lblMsg.Text = "No dial code conflicts have been detected."
                    Else
                        Me.lblMsg.ForeColor = Color.Firebrick
                        Me.lblMsg.Text = "The following dial code conflicts have been detected:"
                    End If

                Case CodeErrorTypes.CodeLengths
                    Me.Text = "Dial Code Lengths"
                    ' The length list is not given an ascending sort, unlike the two conflict
                    ' lists.
                    ListSorter.OrderForSort = SortOrder.None

                    If CodesToList.Count = 0 Then
                        Me.lblMsg.ForeColor = Color.ForestGreen
                        Me.lblMsg.Text = "All detected dial codes are the correct length."
                    Else
                        Me.lblMsg.ForeColor = Color.Firebrick
                        Me.lblMsg.Text = "The following dial codes are the wrong length and should be corrected:"
                    End If
            End Select

            ' The return value is ignored, because FillList logs its own errors.
            Call FillList()

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
        End Try
    End Sub
#End Region

#Region " OK "
    '*******************************************************************************
    '	NAME:           cmdOK_Click
    '	DESCRIPTION:    Closes the form with an OK result
    '
    '	PARAMETERS:     sender - the object that raised the event
    '                   e - the events associated with the click
    '
    '	RETURNS:        none
    '*******************************************************************************
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
        End Try
    End Sub
#End Region
#Region " Sort "
    '*******************************************************************************
    '	NAME:           lvCodes_ColumnClick
    '	DESCRIPTION:    Sorts the listview on the coloumn clicked
    '
    '	PARAMETERS:     sender - the object that raised the event
    '                   e - the events associated with the click
    '
    '	RETURNS:        none
    '*******************************************************************************
    Private Sub lvCodes_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvCodes.ColumnClick
        Try
            ListSorter.SortOnColumnClick(Me.lvCodes, e.Column)
        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
        End Try
    End Sub
#End Region
#Region " Fill List "
    '*******************************************************************************
    '	NAME:           FillList
    '	DESCRIPTION:    Fills the list with codes
    '
    '	PARAMETERS:     none
    '
    '	RETURNS:        Boolean
    '*******************************************************************************
    Private Function FillList() As Boolean
        Try
            'Clear the listview
            lvCodes.BeginUpdate()
            'First tell the listsorter that autosorting is not desired
            'We love that automatic sorting but it sometimes get in the way of speed
            lvCodes.ListViewItemSorter = Nothing

            ' The sorter was detached above, so adding each item does not trigger a re-sort.
            ' SortListView at the end sorts once.
            lvCodes.Items.Clear()

            'If the list contains items then add them to the list.
            If CodesToList.Count > 0 Then
                Dim hashCodeBox As Hashtable 'holds the list of mac numbers and the description names
                ' The box names are fetched once per fill, not once per row.
                dbAccess.GetAllBoxNames(hashCodeBox)

                Dim i As Integer
                Dim objCodeItem As clsCodeItem
                Dim eCodeType As CodeTypes
                Dim strCode As String
                Dim itmCodes As ListViewItem
                Dim strDes As String
                Dim strMac As String
                For i = 0 To CodesToList.Count - 1
                    objCodeItem = CType(CodesToList(i), clsCodeItem)
                    strCode = objCodeItem.DialCode
                    eCodeType = objCodeItem.CodeType

                    ' The code goes in the first column and the type text goes in the second as a
                    ' subitem. Every branch below adds exactly one subitem.
                    itmCodes = New ListViewItem(strCode)

                    'Channel destinations and CFWD have channels
                    If eCodeType = CodeTypes.ChannelCode _
                        Or eCodeType = CodeTypes.AutoDestCode _
                        Or eCodeType = CodeTypes.FwdBusyCode _
                        Or eCodeType = CodeTypes.FwdNoAnswerCode Then

                        'Get the box description to display in the list
                        strMac = objCodeItem.MacNum
                        ' This is reset for each channel item so a description from an earlier row
                        ' cannot carry over. Non-channel types never read strDes.
                        strDes = ""

                        ' The Nothing check means a missing table, or a MAC it does not hold,
                        ' leaves strDes empty instead of throwing.
                        If Not hashCodeBox Is Nothing AndAlso hashCodeBox.Contains(strMac) Then
                            strDes = CStr(hashCodeBox.Item(strMac))
                        End If

                        ' Falls back to the MAC number when no name is found or the name is blank.
                        If strDes = "" Then strDes = strMac
                    End If

                    Select Case eCodeType
                        Case CodeTypes.AutoDestCode
                            ' Channel is stored zero-based but shown one-based, so Channel 0
                            ' displays as "Channel 1".
                            strCode = "Auto Destination : " & strDes & " : Channel " & CInt(objCodeItem.Channel + 1)
                            itmCodes.SubItems.Add(strCode)

                        Case CodeTypes.ChannelCode
                            strCode = "Channel Dial Code : " & strDes & " : Channel " & CInt(objCodeItem.Channel + 1)
                            itmCodes.SubItems.Add(strCode)

                        Case CodeTypes.CIDDestCode
                            itmCodes.SubItems.Add("CID Ringing Destination")

                        Case CodeTypes.FwdBusyCode
                            strCode = "Call Fwd Busy : " & strDes & " : Channel " & CInt(objCodeItem.Channel + 1)
                            itmCodes.SubItems.Add(strCode)

                        Case CodeTypes.FwdNoAnswerCode
                            strCode = "Call Fwd No Answer : " & strDes & " : Channel " & CInt(objCodeItem.Channel + 1)
                            itmCodes.SubItems.Add(strCode)

                        Case CodeTypes.GroupCacheCode
                            itmCodes.SubItems.Add("Audio Group Dial Code")

                        Case CodeTypes.StaticCacheCode
                            itmCodes.SubItems.Add("Phone Book Dial Code")

                        Case CodeTypes.TranslateCode
                            itmCodes.SubItems.Add("Code Translation Dial Code")

                        Case CodeTypes.TranslateDestCode
                            itmCodes.SubItems.Add("Code Translation Destination")

                        Case CodeTypes.RelayGroupCode
                            itmCodes.SubItems.Add("Relay Group Dial Code")

                        Case Else
                            itmCodes.SubItems.Add("Unknown")

                    End Select

                    Me.lvCodes.Items.Add(itmCodes)
                Next
            End If

            'Column 1 width - 7/17/06
            Me.lvCodes.Columns(TypeCol).Width = -2

            'Sort it and then turn on autosorting
            ListSorter.SortListView(Me.lvCodes)

            ' The Type column width of -2 set above sizes that column to its content or header
            ' after the items are added.
            Return True
        Catch ex As Exception
            Call ErrorLog.WriteException(ex)

            Return False
        Finally
            ' This is in Finally so that it always pairs with BeginUpdate. Otherwise an exception
            ' mid-fill would leave the list view suspended and unpainted.
            Me.lvCodes.EndUpdate()
        End Try
    End Function
#End Region
End Class
