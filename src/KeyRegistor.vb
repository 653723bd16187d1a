' A registration form that checks a four-part activation key against the expected key held in
' lblRegCode.Tag. On a match it saves the key under HKCU\Lorsalor as the value "Keys" and closes.
' The isActivate flag carries the result to the close handler, which shows a demo warning when no
' match occurred.
Imports Microsoft.Win32

Public Class KeyRegistor
    Dim RegistryObject As RegistryKey
    Dim isActivate As Boolean
    Private Sub KeyRegistor_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Cancel, the window's close button and a failed attempt all leave the flag False, so the
        ' warning appears.
        If isActivate = False Then
            MsgBox("This program is working in Demo version...!!!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Registration")
        End If
    End Sub
    ''' <summary>
    ''' There is no path that returns False. The method returns True after the write, or an
    ''' exception escapes.
    ''' </summary>
    Public Function WriteString(ByVal data As String) As Boolean
        RegistryObject = Registry.CurrentUser
        Dim key As RegistryKey
        ' OpenSubKey does not create the key, so Lorsalor must already exist under HKCU.
        key = RegistryObject.OpenSubKey("Lorsalor", True)
        key.SetValue("Keys", data)
        key.Close()
        Return True
    End Function

    Private Sub cmdRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegister.Click
        Dim regKey As String
        Dim CaclKey As String
        regKey = Trim(lblRegCode.Tag)
        ' The trimmed segments are joined with dashes. For example, "AB12CD", "EF34GH", "IJ56KL"
        ' and "MN78OP" give "AB12CD-EF34GH-IJ56KL-MN78OP", which must equal the trimmed Tag.
        CaclKey = Trim(txtRegKey1.Text) + "-" + Trim(txtRegKey2.Text) + "-" + Trim(txtRegKey3.Text) + "-" + Trim(txtRegKey4.Text)
        If regKey = CaclKey Then
            WriteString(Trim(txtRegKey1.Text) + "-" + Trim(txtRegKey2.Text) + "-" + Trim(txtRegKey3.Text) + "-" + Trim(txtRegKey4.Text))
            ' The flag is set before Me.Close, so FormClosed skips the demo message.
            isActivate = True
            MsgBox("Now Activated..." & vbCrLf & "Close the Application and reload. It will be activated...", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Registration")
            Me.Close()
        Else
            MsgBox("Wrong Activation Key?", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Registration")
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub txtRegKey1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRegKey1.Enter, txtRegKey2.Enter, txtRegKey3.Enter, txtRegKey4.Enter
        ' Selecting all on entry lets typing replace the whole segment.
        sender.SelectAll()
    End Sub

    Private Sub txtRegKey1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRegKey1.KeyPress
        If Char.IsLetter(e.KeyChar) = True Or Char.IsNumber(e.KeyChar) = True Then

        End If
    End Sub

    Private Sub txtRegKey1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtRegKey1.KeyUp, txtRegKey2.KeyUp, txtRegKey3.KeyUp, txtRegKey4.KeyUp
        ' This auto-advances focus once a letter or digit key leaves a box holding exactly six
        ' characters.
        If (sender.Text.Length = 6 And (Char.IsLetter(ChrW(e.KeyCode)) Or Char.IsNumber(ChrW(e.KeyCode)))) Then
            System.Windows.Forms.SendKeys.Send("{Tab}")
        End If
    End Sub
End Class
