Option Strict Off
Option Explicit On
Partial Public Class frmIgnoreEntry
	Inherits System.Windows.Forms.Form
    Public EntryMacNum As String = ""
    Public EntryBoxName As String = ""
    Private IgnoreClicks As Boolean
    Private MacBoxes(5) As TextBox


    Public Sub New()
        MyBase.New()

        ' Keeps txtMac_TextChanged from acting while the designer sets box text, because MacBoxes
        ' stays empty until FillDisplayBoxes runs on Load.
        IgnoreClicks = True

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        IgnoreClicks = False

    End Sub

	Private Sub frmIgnoreEntry_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
            Me.Icon = frmMaine.DefInstance.Icon

            FillDisplayBoxes()

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
        End Try
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
        End Try
	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		Try
            Dim Loopc As Integer
            Dim ErrBuf As String
            Dim NewMacNum As String
            Dim InName As String
            ' When EntryMacNum is preset, only the name is taken from the form; the address is
            ' kept as is and neither the validity nor the duplicate check runs.
            Dim LeaveForm As Boolean = True

            '*** Get the box name
            InName = FixStringForTool(txtName.Text)
            txtName.Text = InName

            '*** See if we already have the Mac Number
            If EntryMacNum.Length > 0 Then
                '*** yep, we do have it.
                NewMacNum = EntryMacNum
            Else
                '*** nope, this is a new dev (or at least a new Mac)

                '*** Create the Mac Number
                NewMacNum = ""
                ' Joins the six boxes upper-cased with a dash between them, e.g.
                ' "0a","1b","2c","3d","4e","5f" becomes "0A-1B-2C-3D-4E-5F".
                For Loopc = 0 To 5
                    NewMacNum = NewMacNum & UCase(MacBoxes(Loopc).Text)
                    If Loopc <> 5 Then
                        NewMacNum = NewMacNum & "-"
                    End If
                Next Loopc

                '*** Examine the Mac number
                If ValidMacNum(NewMacNum) = False Then
                    ' A cleared LeaveForm leaves DialogResult unset, so the dialog stays open for
                    ' correction.
                    LeaveForm = False
                    ErrBuf = "A valid Mac Number is required for this entry."
                    MsgBox(ErrBuf, vbOKOnly Or vbExclamation, "Invalid Mac Number")
                    MacBoxes(0).Focus()

                Else
                    '********************************************************************
                    '*** Don't try to add it to the "Ignore List" if we already have it

                    '*** Get its current state
                    If dbAccess.GetIgnoreMacState(NewMacNum) = True Then
                        LeaveForm = False
                        ErrBuf = "A device with this Mac Number is already present in the Ignore List."
                        MsgBox(ErrBuf, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Duplicate Entry")
                        MacBoxes(0).Focus()
                    End If

                End If

            End If

            '*** Save the values, if all checks have been passed
            If LeaveForm = True Then
                ' The caller reads these fields only after OK; they are written only when every
                ' check has passed.
                EntryMacNum = NewMacNum
                EntryBoxName = InName

                '*** Give ok
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If


        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
        End Try
	End Sub

    Private Sub txtMac_GotFocus(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles txtMac1.GotFocus, txtMac0.GotFocus, txtMac2.GotFocus, txtMac3.GotFocus, txtMac4.GotFocus, txtMac5.GotFocus
        Dim MacIndex As Integer
        Dim NewTextbox As TextBox

        Try
            NewTextbox = eventSender
            ' Tag holds the box's index 0 to 5 as text, set in the designer.
            MacIndex = CInt(NewTextbox.Tag)

            ' Selecting the whole pair lets the next keystrokes replace it.
            MacBoxes(MacIndex).SelectionStart = 0
            MacBoxes(MacIndex).SelectionLength = MacBoxes(MacIndex).Text.Length

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
        End Try

    End Sub

    Private Sub txtMac_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtMac1.KeyPress, txtMac0.KeyPress, txtMac2.KeyPress, txtMac3.KeyPress, txtMac4.KeyPress, txtMac5.KeyPress
        Dim KeyAscii As Integer

        Try
            KeyAscii = Asc(eventArgs.KeyChar)

            ' A KeyAscii set to zero by the filter marks the key as rejected.
            Call Allow_HexDigits_Only(KeyAscii)

            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            ' On any error the key is discarded rather than let through.
            eventArgs.Handled = True
        End Try
    End Sub

    Private Sub txtMac_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMac1.TextChanged, txtMac0.TextChanged, txtMac2.TextChanged, txtMac3.TextChanged, txtMac4.TextChanged, txtMac5.TextChanged
        Dim NewTextbox As TextBox
        Dim MacIndex As Integer

        Try
            ' if we are currently updating the box then there is no need for us to do this
            If IgnoreClicks = False Then

                '*** Get the text box item
                NewTextbox = eventSender

                '*** See if the max number of chars have been inputted
                If Len(NewTextbox.Text) = NewTextbox.MaxLength Then
                    '*** Yes, so move to the next box
                    MacIndex = CInt(NewTextbox.Tag)
                    ' The last box has no successor, so focus stays there.
                    If MacIndex < 5 Then
                        MacBoxes(MacIndex + 1).Focus()
                    End If
                End If

            End If

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
        End Try
    End Sub
    Private Sub txtName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtName.KeyPress
        Dim KeyAscii As Integer

        Try
            KeyAscii = Asc(e.KeyChar)

            Call Allow_ToolString_Only(KeyAscii)

            If KeyAscii = 0 Then
                e.Handled = True
            End If

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            e.Handled = True
        End Try
    End Sub

    Private Function FillDisplayBoxes() As Boolean
        '******************************************************
        '*** Put the passed mac num into its boxes
        '******************************************************
        Dim Dashon As Integer
        Dim MacChunk As String
        Dim Loopc As Integer
        Dim LocEntry As String

        Try
            ' Filling the boxes from EntryMacNum writes two-character text, which would otherwise
            ' move focus box to box; the Finally clears the flag even if filling fails.
            IgnoreClicks = True

            '*** set up the mac buffer bocexs
            MacBoxes(0) = txtMac0
            MacBoxes(1) = txtMac1
            MacBoxes(2) = txtMac2
            MacBoxes(3) = txtMac3
            MacBoxes(4) = txtMac4
            MacBoxes(5) = txtMac5

            '*** set the box Name length
            If CUE_MODE = True Then
                ' The name limit depends on CUE_MODE, 24 or 19, and replaces the designer's limit
                ' of 20.
                txtName.MaxLength = 24
            Else
                txtName.MaxLength = 19
            End If

            '*** Write the box name
            txtName.Text = EntryBoxName

            ' An empty EntryMacNum means a new entry; a preset one is shown with the address boxes
            ' disabled.
            If EntryMacNum.Length = 0 Then

                '*** Ok, empty box, set the fields to be save as (blank)(blank)
                '*** also, make sure that we leave them enabled
                For Loopc = 0 To 5
                    MacBoxes(Loopc).Enabled = True
                    MacBoxes(Loopc).Text = ""
                Next Loopc

            Else
                '*** We are not allowing them to change an entry that has been set,
                '*** they can cancel out and reset it (hopefully in a seperate Session)

                For Loopc = 0 To 5
                    MacBoxes(Loopc).Enabled = False
                Next Loopc

                ' Expects the six-part dashed form built in cmdOK_Click; e.g. "0A-1B-2C-3D-4E-5F"
                ' gives "0A" up to each of the five dashes, and the last pass takes the remaining
                ' "5F".
                LocEntry = EntryMacNum
                '*** we have a mac, build it into its two-character boxes
                For Loopc = 1 To 6
                    If Loopc = 6 Then
                        ' last entry
                        MacChunk = Mid(LocEntry, 1, 2)
                    Else
                        Dashon = InStr(1, LocEntry, "-")
                        MacChunk = Mid(LocEntry, 1, Dashon - 1)
                        LocEntry = Mid(LocEntry, Dashon + 1)
                    End If
                    MacBoxes(Loopc - 1).Text = MacChunk
                Next Loopc
            End If

            FillDisplayBoxes = True

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            FillDisplayBoxes = False
        Finally
            IgnoreClicks = False
        End Try

    End Function

End Class
