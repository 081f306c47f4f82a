<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Backup_Task
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.butSave = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.chkActive = New System.Windows.Forms.CheckBox()
        Me.GroupSQL = New System.Windows.Forms.GroupBox()
        Me.txtDBPassword = New System.Windows.Forms.TextBox()
        Me.labPassword = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbDatabase = New System.Windows.Forms.ComboBox()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbFreq = New System.Windows.Forms.ComboBox()
        Me.chk_UseMDB = New System.Windows.Forms.CheckBox()
        Me.labFreq = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbTrigger = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbMethod = New System.Windows.Forms.ComboBox()
        Me.cmbTime = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.botBrowse = New System.Windows.Forms.Button()
        Me.txtBackup_Path = New System.Windows.Forms.ComboBox()
        Me.cmb_Tables = New System.Windows.Forms.ComboBox()
        Me.txtZipPassword = New System.Windows.Forms.TextBox()
        Me.Lab_Zip_Tbl = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupFile = New System.Windows.Forms.GroupBox()
        Me.butBrowse = New System.Windows.Forms.Button()
        Me.txtFilePath = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.labCleck = New System.Windows.Forms.Label()
        Me.chkMezanFactor = New System.Windows.Forms.CheckBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabMain = New System.Windows.Forms.TabPage()
        Me.TabSQL = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.labWhere = New System.Windows.Forms.Label()
        Me.txtSQL = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.botUseDefPassword1 = New System.Windows.Forms.Button()
        Me.botUseDefPassword2 = New System.Windows.Forms.Button()
        Me.GroupSQL.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupFile.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabMain.SuspendLayout()
        Me.TabSQL.SuspendLayout()
        Me.SuspendLayout()
        '
        'butSave
        '
        Me.butSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butSave.Location = New System.Drawing.Point(243, 384)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(90, 26)
        Me.butSave.TabIndex = 15
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(339, 384)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(90, 26)
        Me.butCancel.TabIndex = 16
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'chkActive
        '
        Me.chkActive.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkActive.AutoSize = True
        Me.chkActive.Checked = True
        Me.chkActive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActive.Location = New System.Drawing.Point(12, 387)
        Me.chkActive.Name = "chkActive"
        Me.chkActive.Size = New System.Drawing.Size(56, 17)
        Me.chkActive.TabIndex = 13
        Me.chkActive.Text = "Active"
        Me.chkActive.UseVisualStyleBackColor = True
        '
        'GroupSQL
        '
        Me.GroupSQL.Controls.Add(Me.botUseDefPassword1)
        Me.GroupSQL.Controls.Add(Me.txtDBPassword)
        Me.GroupSQL.Controls.Add(Me.labPassword)
        Me.GroupSQL.Controls.Add(Me.Label1)
        Me.GroupSQL.Controls.Add(Me.cmbDatabase)
        Me.GroupSQL.Location = New System.Drawing.Point(6, 6)
        Me.GroupSQL.Name = "GroupSQL"
        Me.GroupSQL.Size = New System.Drawing.Size(403, 74)
        Me.GroupSQL.TabIndex = 1
        Me.GroupSQL.TabStop = False
        Me.GroupSQL.Text = "Database"
        '
        'txtDBPassword
        '
        Me.txtDBPassword.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.txtDBPassword.Location = New System.Drawing.Point(106, 46)
        Me.txtDBPassword.MaxLength = 30
        Me.txtDBPassword.Name = "txtDBPassword"
        Me.txtDBPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(108)
        Me.txtDBPassword.Size = New System.Drawing.Size(174, 20)
        Me.txtDBPassword.TabIndex = 2
        '
        'labPassword
        '
        Me.labPassword.AutoSize = True
        Me.labPassword.Location = New System.Drawing.Point(2, 46)
        Me.labPassword.Name = "labPassword"
        Me.labPassword.Size = New System.Drawing.Size(106, 13)
        Me.labPassword.TabIndex = 30
        Me.labPassword.Text = "Database Password:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(39, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Database:"
        '
        'cmbDatabase
        '
        Me.cmbDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDatabase.FormattingEnabled = True
        Me.cmbDatabase.ItemHeight = 13
        Me.cmbDatabase.Location = New System.Drawing.Point(106, 19)
        Me.cmbDatabase.Name = "cmbDatabase"
        Me.cmbDatabase.Size = New System.Drawing.Size(279, 21)
        Me.cmbDatabase.TabIndex = 1
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(113, 13)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(283, 20)
        Me.txtDesc.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(39, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Descreption:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbFreq)
        Me.GroupBox1.Controls.Add(Me.chk_UseMDB)
        Me.GroupBox1.Controls.Add(Me.labFreq)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.cmbTrigger)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cmbMethod)
        Me.GroupBox1.Controls.Add(Me.cmbTime)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 159)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(402, 133)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Triggers"
        '
        'cmbFreq
        '
        Me.cmbFreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFreq.FormattingEnabled = True
        Me.cmbFreq.Location = New System.Drawing.Point(101, 46)
        Me.cmbFreq.Name = "cmbFreq"
        Me.cmbFreq.Size = New System.Drawing.Size(282, 21)
        Me.cmbFreq.TabIndex = 9
        '
        'chk_UseMDB
        '
        Me.chk_UseMDB.AutoSize = True
        Me.chk_UseMDB.Location = New System.Drawing.Point(317, 104)
        Me.chk_UseMDB.Name = "chk_UseMDB"
        Me.chk_UseMDB.Size = New System.Drawing.Size(68, 17)
        Me.chk_UseMDB.TabIndex = 12
        Me.chk_UseMDB.Text = "Use MDB"
        Me.chk_UseMDB.UseVisualStyleBackColor = True
        '
        'labFreq
        '
        Me.labFreq.Location = New System.Drawing.Point(9, 49)
        Me.labFreq.Name = "labFreq"
        Me.labFreq.Size = New System.Drawing.Size(85, 18)
        Me.labFreq.TabIndex = 38
        Me.labFreq.Text = "AT:"
        Me.labFreq.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(32, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 13)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "Frequency:"
        '
        'cmbTrigger
        '
        Me.cmbTrigger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTrigger.FormattingEnabled = True
        Me.cmbTrigger.Location = New System.Drawing.Point(101, 19)
        Me.cmbTrigger.Name = "cmbTrigger"
        Me.cmbTrigger.Size = New System.Drawing.Size(283, 21)
        Me.cmbTrigger.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "Keep Method:"
        '
        'cmbMethod
        '
        Me.cmbMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMethod.FormattingEnabled = True
        Me.cmbMethod.Location = New System.Drawing.Point(101, 73)
        Me.cmbMethod.Name = "cmbMethod"
        Me.cmbMethod.Size = New System.Drawing.Size(283, 21)
        Me.cmbMethod.TabIndex = 10
        '
        'cmbTime
        '
        Me.cmbTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTime.FormattingEnabled = True
        Me.cmbTime.Location = New System.Drawing.Point(101, 100)
        Me.cmbTime.Name = "cmbTime"
        Me.cmbTime.Size = New System.Drawing.Size(126, 21)
        Me.cmbTime.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Start Backup AT:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.botUseDefPassword2)
        Me.GroupBox3.Controls.Add(Me.botBrowse)
        Me.GroupBox3.Controls.Add(Me.txtBackup_Path)
        Me.GroupBox3.Controls.Add(Me.cmb_Tables)
        Me.GroupBox3.Controls.Add(Me.txtZipPassword)
        Me.GroupBox3.Controls.Add(Me.Lab_Zip_Tbl)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 86)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(402, 67)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        '
        'botBrowse
        '
        Me.botBrowse.Location = New System.Drawing.Point(354, 12)
        Me.botBrowse.Name = "botBrowse"
        Me.botBrowse.Size = New System.Drawing.Size(27, 22)
        Me.botBrowse.TabIndex = 34
        Me.botBrowse.TabStop = False
        Me.botBrowse.Text = "..."
        Me.botBrowse.UseVisualStyleBackColor = True
        '
        'txtBackup_Path
        '
        Me.txtBackup_Path.FormattingEnabled = True
        Me.txtBackup_Path.Location = New System.Drawing.Point(105, 13)
        Me.txtBackup_Path.Name = "txtBackup_Path"
        Me.txtBackup_Path.Size = New System.Drawing.Size(249, 21)
        Me.txtBackup_Path.TabIndex = 4
        '
        'cmb_Tables
        '
        Me.cmb_Tables.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Tables.FormattingEnabled = True
        Me.cmb_Tables.Location = New System.Drawing.Point(102, 60)
        Me.cmb_Tables.Name = "cmb_Tables"
        Me.cmb_Tables.Size = New System.Drawing.Size(280, 21)
        Me.cmb_Tables.TabIndex = 6
        Me.cmb_Tables.Visible = False
        '
        'txtZipPassword
        '
        Me.txtZipPassword.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.txtZipPassword.Location = New System.Drawing.Point(105, 39)
        Me.txtZipPassword.MaxLength = 30
        Me.txtZipPassword.Name = "txtZipPassword"
        Me.txtZipPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(108)
        Me.txtZipPassword.Size = New System.Drawing.Size(178, 20)
        Me.txtZipPassword.TabIndex = 5
        '
        'Lab_Zip_Tbl
        '
        Me.Lab_Zip_Tbl.AutoSize = True
        Me.Lab_Zip_Tbl.Location = New System.Drawing.Point(21, 41)
        Me.Lab_Zip_Tbl.Name = "Lab_Zip_Tbl"
        Me.Lab_Zip_Tbl.Size = New System.Drawing.Size(74, 13)
        Me.Lab_Zip_Tbl.TabIndex = 33
        Me.Lab_Zip_Tbl.Text = "Zip Password:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(28, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Backup Path:"
        '
        'GroupFile
        '
        Me.GroupFile.Controls.Add(Me.butBrowse)
        Me.GroupFile.Controls.Add(Me.txtFilePath)
        Me.GroupFile.Controls.Add(Me.Label8)
        Me.GroupFile.Location = New System.Drawing.Point(428, 76)
        Me.GroupFile.Name = "GroupFile"
        Me.GroupFile.Size = New System.Drawing.Size(402, 77)
        Me.GroupFile.TabIndex = 3
        Me.GroupFile.TabStop = False
        Me.GroupFile.Text = "File Path"
        '
        'butBrowse
        '
        Me.butBrowse.Location = New System.Drawing.Point(333, 45)
        Me.butBrowse.Name = "butBrowse"
        Me.butBrowse.Size = New System.Drawing.Size(51, 21)
        Me.butBrowse.TabIndex = 2
        Me.butBrowse.Text = "Browse"
        Me.butBrowse.UseVisualStyleBackColor = True
        '
        'txtFilePath
        '
        Me.txtFilePath.Location = New System.Drawing.Point(101, 19)
        Me.txtFilePath.Name = "txtFilePath"
        Me.txtFilePath.Size = New System.Drawing.Size(283, 20)
        Me.txtFilePath.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(43, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "File Path:"
        '
        'labCleck
        '
        Me.labCleck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labCleck.AutoSize = True
        Me.labCleck.Location = New System.Drawing.Point(174, 391)
        Me.labCleck.Name = "labCleck"
        Me.labCleck.Size = New System.Drawing.Size(64, 13)
        Me.labCleck.TabIndex = 31
        Me.labCleck.Text = "                   "
        '
        'chkMezanFactor
        '
        Me.chkMezanFactor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkMezanFactor.AutoSize = True
        Me.chkMezanFactor.Location = New System.Drawing.Point(91, 387)
        Me.chkMezanFactor.Name = "chkMezanFactor"
        Me.chkMezanFactor.Size = New System.Drawing.Size(91, 17)
        Me.chkMezanFactor.TabIndex = 14
        Me.chkMezanFactor.Text = "Mezan Factor"
        Me.chkMezanFactor.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabMain)
        Me.TabControl1.Controls.Add(Me.TabSQL)
        Me.TabControl1.Location = New System.Drawing.Point(12, 46)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(424, 332)
        Me.TabControl1.TabIndex = 1
        '
        'TabMain
        '
        Me.TabMain.Controls.Add(Me.GroupSQL)
        Me.TabMain.Controls.Add(Me.GroupBox1)
        Me.TabMain.Controls.Add(Me.GroupFile)
        Me.TabMain.Controls.Add(Me.GroupBox3)
        Me.TabMain.Location = New System.Drawing.Point(4, 22)
        Me.TabMain.Name = "TabMain"
        Me.TabMain.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMain.Size = New System.Drawing.Size(416, 306)
        Me.TabMain.TabIndex = 0
        Me.TabMain.Text = "Main"
        Me.TabMain.UseVisualStyleBackColor = True
        '
        'TabSQL
        '
        Me.TabSQL.Controls.Add(Me.Label10)
        Me.TabSQL.Controls.Add(Me.Label9)
        Me.TabSQL.Controls.Add(Me.labWhere)
        Me.TabSQL.Controls.Add(Me.txtSQL)
        Me.TabSQL.Location = New System.Drawing.Point(4, 22)
        Me.TabSQL.Name = "TabSQL"
        Me.TabSQL.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSQL.Size = New System.Drawing.Size(418, 306)
        Me.TabSQL.TabIndex = 1
        Me.TabSQL.Text = "SQL"
        Me.TabSQL.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label9.Location = New System.Drawing.Point(3, 137)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(126, 52)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "%Now% =" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "%StartYear% =" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "%EndYear% =" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "%StartPrevYear% =" & ""
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labWhere
        '
        Me.labWhere.AutoSize = True
        Me.labWhere.Location = New System.Drawing.Point(7, 7)
        Me.labWhere.Name = "labWhere"
        Me.labWhere.Size = New System.Drawing.Size(43, 13)
        Me.labWhere.TabIndex = 1
        Me.labWhere.Text = "Where:"
        '
        'txtSQL
        '
        Me.txtSQL.Location = New System.Drawing.Point(6, 29)
        Me.txtSQL.Multiline = True
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.Size = New System.Drawing.Size(406, 105)
        Me.txtSQL.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label10.Location = New System.Drawing.Point(127, 137)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(113, 52)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Current Date" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Start of this Year" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "End of this Year" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Start of Previous" & _
    " " & "Year"
        '
        'botUseDefPassword1
        '
        Me.botUseDefPassword1.Font = New System.Drawing.Font("Tahoma", 7.0!)
        Me.botUseDefPassword1.Location = New System.Drawing.Point(290, 46)
        Me.botUseDefPassword1.Name = "botUseDefPassword1"
        Me.botUseDefPassword1.Size = New System.Drawing.Size(95, 23)
        Me.botUseDefPassword1.TabIndex = 31
        Me.botUseDefPassword1.TabStop = False
        Me.botUseDefPassword1.Text = "Use Def Password"
        Me.botUseDefPassword1.UseVisualStyleBackColor = True
        '
        'botUseDefPassword2
        '
        Me.botUseDefPassword2.Font = New System.Drawing.Font("Tahoma", 7.0!)
        Me.botUseDefPassword2.Location = New System.Drawing.Point(289, 35)
        Me.botUseDefPassword2.Name = "botUseDefPassword2"
        Me.botUseDefPassword2.Size = New System.Drawing.Size(95, 23)
        Me.botUseDefPassword2.TabIndex = 35
        Me.botUseDefPassword2.TabStop = False
        Me.botUseDefPassword2.Text = "Use Def Password"
        Me.botUseDefPassword2.UseVisualStyleBackColor = True
        '
        'frm_Backup_Task
        '
        Me.AcceptButton = Me.butSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(442, 418)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.chkMezanFactor)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkActive)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butSave)
        Me.Controls.Add(Me.labCleck)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Backup_Task"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Backup Task"
        Me.GroupSQL.ResumeLayout(False)
        Me.GroupSQL.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupFile.ResumeLayout(False)
        Me.GroupFile.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabMain.ResumeLayout(False)
        Me.TabSQL.ResumeLayout(False)
        Me.TabSQL.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents GroupSQL As System.Windows.Forms.GroupBox
    Friend WithEvents txtDBPassword As System.Windows.Forms.TextBox
    Friend WithEvents labPassword As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbTrigger As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbMethod As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTime As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbFreq As System.Windows.Forms.ComboBox
    Friend WithEvents labFreq As System.Windows.Forms.Label
    Friend WithEvents GroupFile As System.Windows.Forms.GroupBox
    Friend WithEvents txtFilePath As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents butBrowse As System.Windows.Forms.Button
    Friend WithEvents txtZipPassword As System.Windows.Forms.TextBox
    Friend WithEvents Lab_Zip_Tbl As System.Windows.Forms.Label
    Friend WithEvents labCleck As System.Windows.Forms.Label
    Friend WithEvents chkMezanFactor As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmb_Tables As System.Windows.Forms.ComboBox
    Friend WithEvents txtBackup_Path As System.Windows.Forms.ComboBox
    Friend WithEvents botBrowse As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabMain As System.Windows.Forms.TabPage
    Friend WithEvents TabSQL As System.Windows.Forms.TabPage
    Friend WithEvents chk_UseMDB As System.Windows.Forms.CheckBox
    Friend WithEvents labWhere As System.Windows.Forms.Label
    Friend WithEvents txtSQL As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents botUseDefPassword1 As System.Windows.Forms.Button
    Friend WithEvents botUseDefPassword2 As System.Windows.Forms.Button
End Class
