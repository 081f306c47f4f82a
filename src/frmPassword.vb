''' <summary>
''' The program password dialog. OK puts the password and its confirmation, joined by "|", into
''' p_Password; Cancel, or closing it any other way, puts Chr(8) there.
''' </summary>
Public Class frmPassword
    Private flgOk As Boolean = False

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        flgOk = True
        p_Password = txtPassword.Text & "|" & txtConfirmPassword.Text
        Me.Close()
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub frmPassword_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not flgOk Then p_Password = Chr(8)
    End Sub
End Class
