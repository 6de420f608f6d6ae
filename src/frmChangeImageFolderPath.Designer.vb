<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeImageFolderPath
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
        Me.btnChangePicturesFolder = New System.Windows.Forms.Button()
        Me.btnFolder = New System.Windows.Forms.Button()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.fbd = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnChangePicturesFolder
        '
        Me.btnChangePicturesFolder.Location = New System.Drawing.Point(12, 89)
        Me.btnChangePicturesFolder.Name = "btnChangePicturesFolder"
        Me.btnChangePicturesFolder.Size = New System.Drawing.Size(240, 23)
        Me.btnChangePicturesFolder.TabIndex = 5
        Me.btnChangePicturesFolder.Text = "Verkställ"
        Me.btnChangePicturesFolder.UseVisualStyleBackColor = True
        '
        'btnFolder
        '
        Me.btnFolder.Location = New System.Drawing.Point(12, 60)
        Me.btnFolder.Name = "btnFolder"
        Me.btnFolder.Size = New System.Drawing.Size(240, 23)
        Me.btnFolder.TabIndex = 4
        Me.btnFolder.Text = "Välj bildmapp..."
        Me.btnFolder.UseVisualStyleBackColor = True
        '
        'txtFolder
        '
        Me.txtFolder.Location = New System.Drawing.Point(12, 34)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(240, 20)
        Me.txtFolder.TabIndex = 3
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(240, 22)
        Me.lblInfo.TabIndex = 6
        Me.lblInfo.Text = "Denna funktion ändrar bildsökväg för alla bilder."
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(12, 118)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(240, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Avbryt"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmChangeImageFolderPath
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(266, 153)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnChangePicturesFolder)
        Me.Controls.Add(Me.btnFolder)
        Me.Controls.Add(Me.txtFolder)
        Me.Name = "frmChangeImageFolderPath"
        Me.Text = "frmChangeImageFolderPath"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnChangePicturesFolder As Button
    Friend WithEvents btnFolder As Button
    Friend WithEvents txtFolder As TextBox
    Friend WithEvents fbd As FolderBrowserDialog
    Friend WithEvents lblInfo As Label
    Friend WithEvents btnCancel As Button
End Class
