''' <summary>
''' Settings dialog that fills its controls from the shared Work_Path, App_Compress_Method and
''' Def_Password values on load, and passes the trimmed edits to Save_Setting only when Save is
''' clicked.
''' </summary>
Public Class frmSetting

    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click
        On Error Resume Next
        ' Because of On Error Resume Next, Me.Close still runs if Save_Setting raises an error.
        Save_Setting(txtWorkPath.Text.Trim, cmbCompress.SelectedIndex, txtDefPassword.Text.Trim)
        Me.Close()
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Item order is the stored value: Auto=0, Gzip=1, Zip=2, 7z=3.
        cmbCompress.Items.Add("Auto")
        cmbCompress.Items.Add("Gzip")
        cmbCompress.Items.Add("Zip")
        cmbCompress.Items.Add("7z")

        cmbCompress.SelectedIndex = App_Compress_Method
        txtWorkPath.Text = Work_Path
        txtDefPassword.Text = Def_Password
    End Sub

    Private Sub butBrowse1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowse1.Click
        On Error Resume Next
        ' Browsing starts at the stored Work_Path, not the text box, and only the text box changes
        ' until Save.
        FolderBrowserDialog1.SelectedPath = Work_Path
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtWorkPath.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

End Class
