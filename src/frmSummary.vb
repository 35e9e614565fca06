' Shows a read-only summary of one device, found by MacNum, and offers a link to configure it
' through its web page. On load, LoadData clears every field, fetches the device record, and uses
' the record's scan state to choose a status message and whether the configure link is visible. It
' then fills in the name, address, type, channel count and revision fields. The link handler opens
' the displayed IP over http unless the main form is in snapshot mode. MacNum must be set before
' the form loads, because LoadData reads it then.
Option Strict Off
Option Explicit On
Public Class frmSummary
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' LoadData reads this once, when the form loads, so it must be assigned before the form is
    ''' shown.
    ''' </summary>
    Public MacNum As String        'mac num of device being configured


    ''' <summary>
    ''' A failure while loading is written to the error log rather than shown, and the form keeps
    ''' whatever fields were already filled.
    ''' </summary>
    Private Sub frmSummary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadData()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub LinkConfigure_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkConfigure.LinkClicked
        Try
            If Len(txtIP.Text) > 0 Then
                If Not frmMaine.DefInstance.SnapshotMode Then
                    Dim Path As String = "http://" & txtIP.Text

                    Process.Start(Path)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the device record was found and every field was filled. It returns
    ''' False when the lookup fails or an exception occurs. The Load handler ignores the result.
    ''' </summary>
    Function LoadData() As Boolean
        Dim Box As DataItems.dbBox
        Dim BoxDesc As String
        Dim MyDevType As Integer
        Dim strVersion As String
        Dim rValue As Boolean
        Dim lblTxt As String
        Dim boxReqVersMajor As Integer
        Dim boxReqVersMinor As Integer
        Dim Result As Boolean
        Try
            Result = False

            ' Clearing the fields first means a failed lookup shows blanks instead of the previous
            ' device's data.
            txtName.Text = ""
            txtMacNum.Text = ""
            txtIP.Text = ""
            txtBoxType.Text = ""
            txtChannels.Text = ""
            txtSoftwareRev.Text = ""
            txtStartupRev.Text = ""

            lblMsg.Text = ""
            lblMsg.Visible = False

            If dbAccess.GetBox(Box, MacNum) Then
                MyDevType = Box.DevType

                ' The unknown, rescan and IP-conflict states always hide the configure link. The
                ' other states show it according to the device type's AllowWebConfig.
                Select Case Box.ScanState
                    Case ScanStates.StateUnknown
                        lblMsg.Text = "This device has not been detected.  Please scan to search for the device."
                        lblMsg.Visible = True
                        LinkConfigure.Visible = False

                    Case ScanStates.StateVersOK
                        lblMsg.Text = "This device was detected but its data was not retreived.  Please re-scan in order to obtain the data."
                        lblMsg.Visible = True
                        LinkConfigure.Visible = DEVINFO(MyDevType).AllowWebConfig

                    Case ScanStates.StateToolOld
                        ' For example, a ToolVersMajor of 3 and a ToolVersMinor of 12 produce
                        ' "3.12".
                        strVersion = CStr(Box.ToolVersMajor) & "." & CStr(Box.ToolVersMinor)
                        lblTxt = "This device requires version " & strVersion _
                                      & " or greater of the tool for configuration.  Please obtain the latest tool from Technical Support."
                        lblMsg.Text = lblTxt
                        lblMsg.Visible = True
                        LinkConfigure.Visible = DEVINFO(MyDevType).AllowWebConfig

                    Case ScanStates.StateGotFiles
                        Dim bSnapshotMode As Boolean
                        bSnapshotMode = False
                        If (frmMaine.DefInstance.SnapshotMode) Then
                            ' The snapshot wording is used only when the main form is in snapshot
                            ' mode and MacNum begins with "FF-FF-FF", because InStr returns 1 only
                            ' for a match at the start. Every other case gets the re-scan wording.
                            If InStr(MacNum, "FF-FF-FF", CompareMethod.Binary) = 1 Then
                                bSnapshotMode = True
                            End If
                        End If
                        If (bSnapshotMode) Then
                            lblTxt = "The data and settings for this device were not properly loaded."
                        Else
                            lblTxt = "The data for this device was retreived, but it could not be properly analyzed.  Please re-scan to try again"
                            ' The manual-configuration hint is added only when the link below will
                            ' actually be visible.
                            If DEVINFO(MyDevType).AllowWebConfig Then
                                lblTxt = lblTxt & " or you may configure the device manually"
                            End If
                            lblTxt = lblTxt & "."
                        End If

                        lblMsg.Text = lblTxt
                        lblMsg.Visible = True
                        If DEVINFO(MyDevType).AllowWebConfig Then
                            LinkConfigure.Visible = True
                        Else
                            LinkConfigure.Visible = False
                        End If


                    Case ScanStates.StateRescan
                        lblMsg.Text = "This device requires a re-scan before it can be configured."
                        lblMsg.Visible = True
                        LinkConfigure.Visible = False

                    Case ScanStates.StateIPConflict
                        lblMsg.Text = "This device has an IP address that conflicts with other devices.  Please assign it a new address or disconnect the conflicting devices and re-scan the entire network."
                        lblMsg.Visible = True
                        LinkConfigure.Visible = False

                    Case ScanStates.StateFirmOld
                        ' The required firmware version comes from the device type, not from the
                        ' box itself.
                        boxReqVersMajor = dbAccess.GetDeviceTypeReqVersMajor(Box.DevType)
                        boxReqVersMinor = dbAccess.GetDeviceTypeReqVersMinor(Box.DevType)
                        BoxDesc = FixBoxVersion(boxReqVersMajor, boxReqVersMinor)
                        lblTxt = "The Software Rev of this device must be version " & BoxDesc _
                                      & " or greater to be configured with this version of the tool." _
                                      & "  Please obtain the latest firmware from Technical Support in order to upgrade this device."
                        lblMsg.Text = lblTxt
                        lblMsg.Visible = True
                        LinkConfigure.Visible = DEVINFO(MyDevType).AllowWebConfig

                    ' In any other state no message is shown and the link follows the device
                    ' type's setting.
                    Case Else
                        lblMsg.Text = ""
                        lblMsg.Visible = False
                        LinkConfigure.Visible = DEVINFO(MyDevType).AllowWebConfig

                End Select

                txtName.Text = Box.BoxName
                txtMacNum.Text = Box.MacNum
                txtIP.Text = Box.IPAddr

                BoxDesc = dbAccess.GetDeviceTypeDesc(Box.DevType)
                ' For example, a description of "Controller" and a model of "X1" give "Controller
                ' : X1". An empty description gives just "X1", and an empty model leaves the
                ' description unchanged.
                If DEVINFO(Box.DevType).ShowDeviceModel Then
                    If Len(Box.Model) > 0 Then
                        If Len(BoxDesc) > 0 Then
                            BoxDesc = BoxDesc & " : "
                        End If
                        BoxDesc = BoxDesc & Box.Model
                    End If
                End If
                txtBoxType.Text = BoxDesc
                txtChannels.Text = CStr(Box.Channels)

                txtSoftwareRev.Text = FixBoxVersion(Box.SoftwareMajor, Box.SoftwareMinor)
                txtStartupRev.Text = Box.StartupRev
                ' Result becomes True only after every field is filled, so an earlier exception
                ' returns False even though some fields may already show data.
                Result = True

            End If

            rValue = Result

        Catch ex As Exception
            ErrorLog.WriteException(ex)

            rValue = Result

        End Try

        Return rValue

    End Function


End Class
