<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatistics
    Inherits System.Windows.Forms.Form

    'Dialogrutan överstiger Dispose för att rensa upp komponentlistan.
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

    'Krävs av Windows Form-designern
    Private components As System.ComponentModel.IContainer

    'OBS! Följande prcocedur krävs av Windows Form-designern
    'Den kan ändras genom att använda Windows Form-designern.  
    'Ändra inte den med kodredigeraren.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatistics))
        Me.lblAmount = New System.Windows.Forms.Label()
        Me.lblAverageAge = New System.Windows.Forms.Label()
        Me.picChart = New System.Windows.Forms.PictureBox()
        Me.tabStatistics = New System.Windows.Forms.TabControl()
        Me.tabDatabase = New System.Windows.Forms.TabPage()
        Me.tabAge = New System.Windows.Forms.TabPage()
        Me.ils16 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.picChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabStatistics.SuspendLayout()
        Me.tabDatabase.SuspendLayout()
        Me.tabAge.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblAmount
        '
        Me.lblAmount.AutoSize = True
        Me.lblAmount.Location = New System.Drawing.Point(6, 3)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.Size = New System.Drawing.Size(31, 13)
        Me.lblAmount.TabIndex = 0
        Me.lblAmount.Text = "Antal"
        '
        'lblAverageAge
        '
        Me.lblAverageAge.Location = New System.Drawing.Point(6, 3)
        Me.lblAverageAge.Name = "lblAverageAge"
        Me.lblAverageAge.Size = New System.Drawing.Size(268, 295)
        Me.lblAverageAge.TabIndex = 1
        Me.lblAverageAge.Text = "Medellivslängd per årtionde"
        '
        'picChart
        '
        Me.picChart.Image = CType(resources.GetObject("picChart.Image"), System.Drawing.Image)
        Me.picChart.Location = New System.Drawing.Point(352, 4)
        Me.picChart.Name = "picChart"
        Me.picChart.Size = New System.Drawing.Size(32, 32)
        Me.picChart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picChart.TabIndex = 2
        Me.picChart.TabStop = False
        '
        'tabStatistics
        '
        Me.tabStatistics.Controls.Add(Me.tabDatabase)
        Me.tabStatistics.Controls.Add(Me.tabAge)
        Me.tabStatistics.ImageList = Me.ils16
        Me.tabStatistics.Location = New System.Drawing.Point(12, 12)
        Me.tabStatistics.Name = "tabStatistics"
        Me.tabStatistics.SelectedIndex = 0
        Me.tabStatistics.Size = New System.Drawing.Size(334, 327)
        Me.tabStatistics.TabIndex = 3
        '
        'tabDatabase
        '
        Me.tabDatabase.Controls.Add(Me.lblAmount)
        Me.tabDatabase.ImageKey = "Database16"
        Me.tabDatabase.Location = New System.Drawing.Point(4, 23)
        Me.tabDatabase.Name = "tabDatabase"
        Me.tabDatabase.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDatabase.Size = New System.Drawing.Size(326, 300)
        Me.tabDatabase.TabIndex = 0
        Me.tabDatabase.Text = "Databas"
        Me.tabDatabase.UseVisualStyleBackColor = True
        '
        'tabAge
        '
        Me.tabAge.Controls.Add(Me.lblAverageAge)
        Me.tabAge.ImageKey = "LineChart16"
        Me.tabAge.Location = New System.Drawing.Point(4, 23)
        Me.tabAge.Name = "tabAge"
        Me.tabAge.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAge.Size = New System.Drawing.Size(326, 300)
        Me.tabAge.TabIndex = 1
        Me.tabAge.Text = "Medellivslängd"
        Me.tabAge.UseVisualStyleBackColor = True
        '
        'ils16
        '
        Me.ils16.ImageStream = CType(resources.GetObject("ils16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ils16.TransparentColor = System.Drawing.Color.Transparent
        Me.ils16.Images.SetKeyName(0, "Database16")
        Me.ils16.Images.SetKeyName(1, "LineChart16")
        '
        'frmStatistics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(390, 351)
        Me.Controls.Add(Me.tabStatistics)
        Me.Controls.Add(Me.picChart)
        Me.Name = "frmStatistics"
        Me.Text = "frmStatistics"
        CType(Me.picChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabStatistics.ResumeLayout(False)
        Me.tabDatabase.ResumeLayout(False)
        Me.tabDatabase.PerformLayout()
        Me.tabAge.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAmount As System.Windows.Forms.Label
    Friend WithEvents lblAverageAge As System.Windows.Forms.Label
    Friend WithEvents picChart As System.Windows.Forms.PictureBox
    Friend WithEvents tabStatistics As System.Windows.Forms.TabControl
    Friend WithEvents tabDatabase As System.Windows.Forms.TabPage
    Friend WithEvents tabAge As System.Windows.Forms.TabPage
    Friend WithEvents ils16 As System.Windows.Forms.ImageList
End Class
