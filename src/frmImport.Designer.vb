<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImport))
        Me.rbImportAnarkiv = New System.Windows.Forms.RadioButton()
        Me.rbImportGedcom = New System.Windows.Forms.RadioButton()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.btnBrowseAnarkiv = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.btnBrowseGedcom = New System.Windows.Forms.Button()
        Me.pnlGedcom = New System.Windows.Forms.Panel()
        Me.rbImportToNewDatabase = New System.Windows.Forms.RadioButton()
        Me.rbImportToOpenDatabase = New System.Windows.Forms.RadioButton()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlMain.SuspendLayout()
        Me.pnlGedcom.SuspendLayout()
        Me.SuspendLayout()
        '
        'rbImportAnarkiv
        '
        Me.rbImportAnarkiv.AutoSize = True
        Me.rbImportAnarkiv.Location = New System.Drawing.Point(3, 130)
        Me.rbImportAnarkiv.Name = "rbImportAnarkiv"
        Me.rbImportAnarkiv.Size = New System.Drawing.Size(157, 17)
        Me.rbImportAnarkiv.TabIndex = 1
        Me.rbImportAnarkiv.TabStop = True
        Me.rbImportAnarkiv.Text = "Konvertera Anarkiv databas"
        Me.rbImportAnarkiv.UseVisualStyleBackColor = True
        '
        'rbImportGedcom
        '
        Me.rbImportGedcom.AutoSize = True
        Me.rbImportGedcom.Location = New System.Drawing.Point(3, 9)
        Me.rbImportGedcom.Name = "rbImportGedcom"
        Me.rbImportGedcom.Size = New System.Drawing.Size(133, 17)
        Me.rbImportGedcom.TabIndex = 0
        Me.rbImportGedcom.TabStop = True
        Me.rbImportGedcom.Text = "Importera från Gedcom"
        Me.rbImportGedcom.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(12, 214)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(37, 13)
        Me.lblStatus.TabIndex = 5
        Me.lblStatus.Text = "Status"
        '
        'lblFile
        '
        Me.lblFile.AutoSize = True
        Me.lblFile.Location = New System.Drawing.Point(23, 46)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(17, 13)
        Me.lblFile.TabIndex = 4
        Me.lblFile.Text = "Fil"
        '
        'btnBrowseAnarkiv
        '
        Me.btnBrowseAnarkiv.Location = New System.Drawing.Point(166, 127)
        Me.btnBrowseAnarkiv.Name = "btnBrowseAnarkiv"
        Me.btnBrowseAnarkiv.Size = New System.Drawing.Size(139, 23)
        Me.btnBrowseAnarkiv.TabIndex = 3
        Me.btnBrowseAnarkiv.Text = "Bläddra..."
        Me.btnBrowseAnarkiv.UseVisualStyleBackColor = True
        '
        'btnStart
        '
        Me.btnStart.Enabled = False
        Me.btnStart.Image = CType(resources.GetObject("btnStart.Image"), System.Drawing.Image)
        Me.btnStart.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnStart.Location = New System.Drawing.Point(12, 243)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(287, 40)
        Me.btnStart.TabIndex = 6
        Me.btnStart.Text = "Starta"
        Me.btnStart.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.lblDatabase)
        Me.pnlMain.Controls.Add(Me.btnBrowseGedcom)
        Me.pnlMain.Controls.Add(Me.pnlGedcom)
        Me.pnlMain.Controls.Add(Me.rbImportAnarkiv)
        Me.pnlMain.Controls.Add(Me.rbImportGedcom)
        Me.pnlMain.Controls.Add(Me.btnBrowseAnarkiv)
        Me.pnlMain.Location = New System.Drawing.Point(12, 3)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(487, 192)
        Me.pnlMain.TabIndex = 7
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(21, 162)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(50, 13)
        Me.lblDatabase.TabIndex = 10
        Me.lblDatabase.Text = "Databas:"
        '
        'btnBrowseGedcom
        '
        Me.btnBrowseGedcom.Location = New System.Drawing.Point(166, 6)
        Me.btnBrowseGedcom.Name = "btnBrowseGedcom"
        Me.btnBrowseGedcom.Size = New System.Drawing.Size(139, 23)
        Me.btnBrowseGedcom.TabIndex = 9
        Me.btnBrowseGedcom.Text = "Bläddra..."
        Me.btnBrowseGedcom.UseVisualStyleBackColor = True
        '
        'pnlGedcom
        '
        Me.pnlGedcom.Controls.Add(Me.rbImportToNewDatabase)
        Me.pnlGedcom.Controls.Add(Me.rbImportToOpenDatabase)
        Me.pnlGedcom.Controls.Add(Me.lblFile)
        Me.pnlGedcom.Location = New System.Drawing.Point(21, 35)
        Me.pnlGedcom.Name = "pnlGedcom"
        Me.pnlGedcom.Size = New System.Drawing.Size(442, 72)
        Me.pnlGedcom.TabIndex = 8
        '
        'rbImportToNewDatabase
        '
        Me.rbImportToNewDatabase.AutoSize = True
        Me.rbImportToNewDatabase.Location = New System.Drawing.Point(3, 26)
        Me.rbImportToNewDatabase.Name = "rbImportToNewDatabase"
        Me.rbImportToNewDatabase.Size = New System.Drawing.Size(136, 17)
        Me.rbImportToNewDatabase.TabIndex = 1
        Me.rbImportToNewDatabase.TabStop = True
        Me.rbImportToNewDatabase.Text = "Importera till ny databas"
        Me.rbImportToNewDatabase.UseVisualStyleBackColor = True
        '
        'rbImportToOpenDatabase
        '
        Me.rbImportToOpenDatabase.AutoSize = True
        Me.rbImportToOpenDatabase.Location = New System.Drawing.Point(3, 3)
        Me.rbImportToOpenDatabase.Name = "rbImportToOpenDatabase"
        Me.rbImportToOpenDatabase.Size = New System.Drawing.Size(242, 17)
        Me.rbImportToOpenDatabase.TabIndex = 0
        Me.rbImportToOpenDatabase.TabStop = True
        Me.rbImportToOpenDatabase.Text = "Importera till öppnad databas (måste vara tom)"
        Me.rbImportToOpenDatabase.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Image = My.Resources.Resources.Exit16
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnClose.Location = New System.Drawing.Point(12, 289)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(287, 40)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "Stäng"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(511, 338)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.lblStatus)
        Me.Name = "frmImport"
        Me.Text = "frmImport"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.pnlGedcom.ResumeLayout(False)
        Me.pnlGedcom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbImportAnarkiv As System.Windows.Forms.RadioButton
    Friend WithEvents rbImportGedcom As System.Windows.Forms.RadioButton
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents btnBrowseAnarkiv As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlGedcom As System.Windows.Forms.Panel
    Friend WithEvents rbImportToOpenDatabase As System.Windows.Forms.RadioButton
    Friend WithEvents rbImportToNewDatabase As System.Windows.Forms.RadioButton
    Friend WithEvents btnBrowseGedcom As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
End Class
