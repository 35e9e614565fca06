' Dialog that collects a dial code and a relay number. OK validates both fields, copies them into
' DialCode and RelayNum, then closes. Cancel, or two blank fields, close the form with the
' properties still at "" and 0, and the caller reads them after the form closes.
Option Strict Off
Option Explicit On
Public Class frmAddRelayEntry
	Inherits System.Windows.Forms.Form

	Private Sub frmAddRelayEntry_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			txtDialCode.MaxLength = CURRENT_CODE_LENGTH
			' Len(CStr(8)) is 1, so the relay box takes a single character, which fits the 1 to 8
			' range checked in cmdOK_Click.
			txtRelayNum.MaxLength = Len(CStr(8))
			Me.Icon = frmMaine.DefInstance.Icon
			CenterScreen(Me)
		Catch ex As Exception
			ErrorLog.WriteException(ex)
		End Try

	End Sub


	Private m_DialCode As String = ""
	Public Property DialCode() As String
		Get
			Return m_DialCode
		End Get
		Set(ByVal Value As String)
			m_DialCode = Value
		End Set
	End Property

	Private m_RelayNum As Integer = 0
	Public Property RelayNum() As Integer
		Get
			Return m_RelayNum
		End Get
		Set(ByVal Value As Integer)
			m_RelayNum = Value
		End Set
	End Property


	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Try

			Me.Close()

		Catch ex As Exception
			ErrorLog.WriteException(ex)
		End Try

	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		Try
			Dim s As String
			Dim code As String
			Dim relnum As String

			code = Trim(txtDialCode.Text)
			relnum = Trim(txtRelayNum.Text)
			' Two blank fields are treated like Cancel, while one blank field falls through to the
			' checks below.
			If code.Length = 0 And relnum.Length = 0 Then
				Me.Close()
				Exit Sub
			End If


			Dim b As Boolean = False
			' The code must be exactly CURRENT_CODE_LENGTH characters long and all digits.
			If (code.Length = CURRENT_CODE_LENGTH) Then
				If AllDigits((code)) Then
					b = True
				End If
			End If

			If Not b Then
				s = "A " & CURRENT_CODE_LENGTH & " digit dial code is required for this entry."
				MsgBox(s, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Invalid Data")
				txtDialCode.Focus()
				Exit Sub
			End If

			b = False
			Dim num As Integer
			If AllDigits(relnum) Then
				num = CInt(Val(relnum))
				' Only 1 through 8 pass, so "0" or "9" are rejected.
				If (num > 0 And num <= 8) Then
					b = True
				End If
			End If

			If Not b Then
				s = "A valid relay number (1 - " & 8 & ") is required for this entry."
				MsgBox(s, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Invalid Data")
				txtRelayNum.Focus()
				Exit Sub
			End If

			' The properties are set only after both checks pass.
			DialCode = code
			RelayNum = num

			Me.Close()

		Catch ex As Exception
			ErrorLog.WriteException(ex)
		End Try
	End Sub

	Private Sub TextBoxKeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDialCode.KeyPress, txtRelayNum.KeyPress
		Try
			Dim KeyAscii As Integer = Asc(e.KeyChar)
			Allow_Digits_Only(KeyAscii)
			' A zero KeyAscii after the helper call marks the key as rejected, so the keystroke is
			' dropped.
			If KeyAscii = 0 Then
				e.Handled = True
			End If

		Catch ex As Exception
			ErrorLog.WriteException(ex)
			' An error also drops the key.
			e.Handled = True
		End Try
	End Sub
End Class
