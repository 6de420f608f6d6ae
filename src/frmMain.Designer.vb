<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    ' Dispose and components are declared in frmMain.FamilyList.vb.

    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.msMain = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMRU1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMRU2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMRU3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMRU4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditProband = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditFather = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditMother = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAddSpouse = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddSon = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddDaughter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSortFamily = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemoveRelation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLineage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStatistics = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSources = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPlaces = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTags = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMergeDuplicates = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSearchPersonsWithoutConnections = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChangeImageFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpContent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.ssMain = New System.Windows.Forms.StatusStrip()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.tsInput = New System.Windows.Forms.ToolStrip()
        Me.lblFarfar = New System.Windows.Forms.Label()
        Me.lblFarmor = New System.Windows.Forms.Label()
        Me.lblMorfar = New System.Windows.Forms.Label()
        Me.lblMormor = New System.Windows.Forms.Label()
        Me.lblFar = New System.Windows.Forms.Label()
        Me.lblMor = New System.Windows.Forms.Label()
        Me.lblProband = New System.Windows.Forms.Label()
        Me.picTemp = New System.Windows.Forms.PictureBox()
        Me.pnlSiblings = New System.Windows.Forms.Panel()
        Me.lblSiblings = New System.Windows.Forms.Label()
        Me.cboSiblings = New System.Windows.Forms.ComboBox()
        Me.lvwFamily = New System.Windows.Forms.ListView()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnAntabell = New System.Windows.Forms.Button()
        Me.btnAntavla = New System.Windows.Forms.Button()
        Me.btnStamtabell = New System.Windows.Forms.Button()
        Me.btnStamtavla = New System.Windows.Forms.Button()
        Me.wb = New System.Windows.Forms.WebBrowser()
        Me.picTree = New System.Windows.Forms.PictureBox()
        Me.lblPicProband = New System.Windows.Forms.Label()
        Me.cmsFamily = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ils16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ils32 = New System.Windows.Forms.ImageList(Me.components)
        Me.ofd = New System.Windows.Forms.OpenFileDialog()
        Me.msMain.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.picTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSiblings.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.picTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'msMain
        '
        Me.msMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuTools, Me.mnuHelp})
        Me.msMain.Location = New System.Drawing.Point(0, 0)
        Me.msMain.Name = "msMain"
        Me.msMain.Size = New System.Drawing.Size(800, 24)
        Me.msMain.TabIndex = 0
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuOpen, Me.mnuFileSeparator1, Me.mnuImport, Me.mnuExport, Me.mnuSeparator, Me.mnuMRU1, Me.mnuMRU2, Me.mnuMRU3, Me.mnuMRU4, Me.mnuFileSeparator2, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "&Arkiv"
        '
        'mnuNew
        '
        Me.mnuNew.Image = My.Resources.Resources.New16
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.Text = "&Ny databas..."
        '
        'mnuOpen
        '
        Me.mnuOpen.Image = My.Resources.Resources.Open16
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Text = "&Öppna databas..."
        '
        'mnuFileSeparator1
        '
        Me.mnuFileSeparator1.Name = "mnuFileSeparator1"
        '
        'mnuImport
        '
        Me.mnuImport.Image = My.Resources.Resources.Import16
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Text = "&Importera..."
        '
        'mnuExport
        '
        Me.mnuExport.Image = My.Resources.Resources.Export16
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Text = "&Exportera..."
        '
        'mnuSeparator
        '
        Me.mnuSeparator.Name = "mnuSeparator"
        Me.mnuSeparator.Visible = False
        '
        'mnuMRU1
        '
        Me.mnuMRU1.Name = "mnuMRU1"
        Me.mnuMRU1.Visible = False
        '
        'mnuMRU2
        '
        Me.mnuMRU2.Name = "mnuMRU2"
        Me.mnuMRU2.Visible = False
        '
        'mnuMRU3
        '
        Me.mnuMRU3.Name = "mnuMRU3"
        Me.mnuMRU3.Visible = False
        '
        'mnuMRU4
        '
        Me.mnuMRU4.Name = "mnuMRU4"
        Me.mnuMRU4.Visible = False
        '
        'mnuFileSeparator2
        '
        Me.mnuFileSeparator2.Name = "mnuFileSeparator2"
        '
        'mnuExit
        '
        Me.mnuExit.Image = My.Resources.Resources.Exit16
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "A&vsluta"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditProband, Me.mnuEditFather, Me.mnuEditMother, Me.mnuEditSeparator1, Me.mnuAddSpouse, Me.mnuAddSon, Me.mnuAddDaughter, Me.mnuEditSeparator2, Me.mnuSortFamily, Me.mnuRemoveRelation, Me.mnuDelete})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Text = "&Redigera"
        '
        'mnuEditProband
        '
        Me.mnuEditProband.Name = "mnuEditProband"
        Me.mnuEditProband.Text = "Lägg till/redigera aktuell person..."
        '
        'mnuEditFather
        '
        Me.mnuEditFather.Name = "mnuEditFather"
        Me.mnuEditFather.Text = "Lägg till/redigera far..."
        '
        'mnuEditMother
        '
        Me.mnuEditMother.Name = "mnuEditMother"
        Me.mnuEditMother.Text = "Lägg till/redigera mor..."
        '
        'mnuEditSeparator1
        '
        Me.mnuEditSeparator1.Name = "mnuEditSeparator1"
        '
        'mnuAddSpouse
        '
        Me.mnuAddSpouse.Name = "mnuAddSpouse"
        Me.mnuAddSpouse.Text = "Lägg till gemål..."
        '
        'mnuAddSon
        '
        Me.mnuAddSon.Name = "mnuAddSon"
        Me.mnuAddSon.Text = "Lägg till son..."
        '
        'mnuAddDaughter
        '
        Me.mnuAddDaughter.Name = "mnuAddDaughter"
        Me.mnuAddDaughter.Text = "Lägg till dotter..."
        '
        'mnuEditSeparator2
        '
        Me.mnuEditSeparator2.Name = "mnuEditSeparator2"
        '
        'mnuSortFamily
        '
        Me.mnuSortFamily.Name = "mnuSortFamily"
        Me.mnuSortFamily.Text = "Sortera familj..."
        '
        'mnuRemoveRelation
        '
        Me.mnuRemoveRelation.Name = "mnuRemoveRelation"
        Me.mnuRemoveRelation.Text = "Ta bort relation..."
        '
        'mnuDelete
        '
        Me.mnuDelete.Image = My.Resources.Resources.delete16
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Text = "Radera aktuell person"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLineage, Me.mnuStatistics, Me.mnuToolsSeparator1, Me.mnuSources, Me.mnuPlaces, Me.mnuTags, Me.mnuToolsSeparator2, Me.mnuMergeDuplicates, Me.mnuSearchPersonsWithoutConnections, Me.mnuChangeImageFolder, Me.mnuToolsSeparator3, Me.mnuSettings})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Text = "&Verktyg"
        '
        'mnuLineage
        '
        Me.mnuLineage.Name = "mnuLineage"
        Me.mnuLineage.Text = "Eget led..."
        '
        'mnuStatistics
        '
        Me.mnuStatistics.Image = My.Resources.Resources.chart16
        Me.mnuStatistics.Name = "mnuStatistics"
        Me.mnuStatistics.Text = "Statistik..."
        '
        'mnuToolsSeparator1
        '
        Me.mnuToolsSeparator1.Name = "mnuToolsSeparator1"
        '
        'mnuSources
        '
        Me.mnuSources.Name = "mnuSources"
        Me.mnuSources.Text = "Källor..."
        '
        'mnuPlaces
        '
        Me.mnuPlaces.Name = "mnuPlaces"
        Me.mnuPlaces.Text = "Platser..."
        '
        'mnuTags
        '
        Me.mnuTags.Name = "mnuTags"
        Me.mnuTags.Text = "Taggar..."
        '
        'mnuToolsSeparator2
        '
        Me.mnuToolsSeparator2.Name = "mnuToolsSeparator2"
        '
        'mnuMergeDuplicates
        '
        Me.mnuMergeDuplicates.Image = My.Resources.Resources.Join16
        Me.mnuMergeDuplicates.Name = "mnuMergeDuplicates"
        Me.mnuMergeDuplicates.Text = "Slå ihop dubbletter..."
        '
        'mnuSearchPersonsWithoutConnections
        '
        Me.mnuSearchPersonsWithoutConnections.Image = My.Resources.Resources.Magnify16
        Me.mnuSearchPersonsWithoutConnections.Name = "mnuSearchPersonsWithoutConnections"
        Me.mnuSearchPersonsWithoutConnections.Text = "Sök personer utan relationer..."
        '
        'mnuChangeImageFolder
        '
        Me.mnuChangeImageFolder.Name = "mnuChangeImageFolder"
        Me.mnuChangeImageFolder.Text = "Byt bildmapp..."
        '
        'mnuToolsSeparator3
        '
        Me.mnuToolsSeparator3.Name = "mnuToolsSeparator3"
        '
        'mnuSettings
        '
        Me.mnuSettings.Image = My.Resources.Resources.Settings16
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Text = "Inställningar..."
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpContent, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "&Hjälp"
        '
        'mnuHelpContent
        '
        Me.mnuHelpContent.Image = My.Resources.Resources.Help16
        Me.mnuHelpContent.Name = "mnuHelpContent"
        Me.mnuHelpContent.Text = "Innehåll..."
        '
        'mnuAbout
        '
        Me.mnuAbout.Image = My.Resources.Resources.Info16
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Text = "Om Genealogen..."
        '
        'tsMain
        '
        Me.tsMain.Location = New System.Drawing.Point(0, 24)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(800, 39)
        Me.tsMain.TabIndex = 1
        '
        'ssMain
        '
        Me.ssMain.Location = New System.Drawing.Point(0, 578)
        Me.ssMain.Name = "ssMain"
        Me.ssMain.Size = New System.Drawing.Size(800, 22)
        Me.ssMain.TabIndex = 3
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.TabPage1)
        Me.tabMain.Controls.Add(Me.TabPage2)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Location = New System.Drawing.Point(0, 63)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.Size = New System.Drawing.Size(800, 515)
        Me.tabMain.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnDown)
        Me.TabPage1.Controls.Add(Me.btnUp)
        Me.TabPage1.Controls.Add(Me.lvwFamily)
        Me.TabPage1.Controls.Add(Me.pnlSiblings)
        Me.TabPage1.Controls.Add(Me.picTemp)
        Me.TabPage1.Controls.Add(Me.lblProband)
        Me.TabPage1.Controls.Add(Me.lblMor)
        Me.TabPage1.Controls.Add(Me.lblFar)
        Me.TabPage1.Controls.Add(Me.lblMormor)
        Me.TabPage1.Controls.Add(Me.lblMorfar)
        Me.TabPage1.Controls.Add(Me.lblFarmor)
        Me.TabPage1.Controls.Add(Me.lblFarfar)
        Me.TabPage1.Controls.Add(Me.tsInput)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(792, 489)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Inmatning"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'tsInput
        '
        Me.tsInput.Location = New System.Drawing.Point(0, 0)
        Me.tsInput.Name = "tsInput"
        Me.tsInput.Size = New System.Drawing.Size(792, 25)
        Me.tsInput.TabIndex = 0
        '
        'lblFarfar
        '
        Me.lblFarfar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFarfar.Location = New System.Drawing.Point(0, 25)
        Me.lblFarfar.Name = "lblFarfar"
        Me.lblFarfar.Size = New System.Drawing.Size(196, 54)
        Me.lblFarfar.TabIndex = 1
        Me.lblFarfar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFarmor
        '
        Me.lblFarmor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFarmor.Location = New System.Drawing.Point(196, 25)
        Me.lblFarmor.Name = "lblFarmor"
        Me.lblFarmor.Size = New System.Drawing.Size(196, 54)
        Me.lblFarmor.TabIndex = 2
        Me.lblFarmor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMorfar
        '
        Me.lblMorfar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMorfar.Location = New System.Drawing.Point(392, 25)
        Me.lblMorfar.Name = "lblMorfar"
        Me.lblMorfar.Size = New System.Drawing.Size(196, 54)
        Me.lblMorfar.TabIndex = 3
        Me.lblMorfar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMormor
        '
        Me.lblMormor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMormor.Location = New System.Drawing.Point(588, 25)
        Me.lblMormor.Name = "lblMormor"
        Me.lblMormor.Size = New System.Drawing.Size(196, 54)
        Me.lblMormor.TabIndex = 4
        Me.lblMormor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFar
        '
        Me.lblFar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFar.Location = New System.Drawing.Point(0, 79)
        Me.lblFar.Name = "lblFar"
        Me.lblFar.Size = New System.Drawing.Size(396, 54)
        Me.lblFar.TabIndex = 5
        Me.lblFar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMor
        '
        Me.lblMor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMor.Location = New System.Drawing.Point(392, 79)
        Me.lblMor.Name = "lblMor"
        Me.lblMor.Size = New System.Drawing.Size(396, 54)
        Me.lblMor.TabIndex = 6
        Me.lblMor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProband
        '
        Me.lblProband.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProband.Location = New System.Drawing.Point(0, 133)
        Me.lblProband.Name = "lblProband"
        Me.lblProband.Size = New System.Drawing.Size(792, 60)
        Me.lblProband.TabIndex = 7
        Me.lblProband.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picTemp
        '
        Me.picTemp.Location = New System.Drawing.Point(4, 137)
        Me.picTemp.Name = "picTemp"
        Me.picTemp.Size = New System.Drawing.Size(52, 52)
        Me.picTemp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picTemp.TabIndex = 8
        Me.picTemp.TabStop = False
        Me.picTemp.Visible = False
        '
        'pnlSiblings
        '
        Me.pnlSiblings.Controls.Add(Me.cboSiblings)
        Me.pnlSiblings.Controls.Add(Me.lblSiblings)
        Me.pnlSiblings.Location = New System.Drawing.Point(0, 193)
        Me.pnlSiblings.Name = "pnlSiblings"
        Me.pnlSiblings.Size = New System.Drawing.Size(792, 29)
        Me.pnlSiblings.TabIndex = 9
        '
        'lblSiblings
        '
        Me.lblSiblings.Location = New System.Drawing.Point(3, 4)
        Me.lblSiblings.Name = "lblSiblings"
        Me.lblSiblings.Size = New System.Drawing.Size(60, 21)
        Me.lblSiblings.TabIndex = 0
        Me.lblSiblings.Text = "Syskon:"
        Me.lblSiblings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSiblings
        '
        Me.cboSiblings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSiblings.FormattingEnabled = True
        Me.cboSiblings.Location = New System.Drawing.Point(67, 4)
        Me.cboSiblings.Name = "cboSiblings"
        Me.cboSiblings.Size = New System.Drawing.Size(722, 21)
        Me.cboSiblings.TabIndex = 1
        '
        'lvwFamily
        '
        Me.lvwFamily.HideSelection = False
        Me.lvwFamily.Location = New System.Drawing.Point(0, 222)
        Me.lvwFamily.MultiSelect = False
        Me.lvwFamily.Name = "lvwFamily"
        Me.lvwFamily.Size = New System.Drawing.Size(764, 230)
        Me.lvwFamily.TabIndex = 10
        Me.lvwFamily.UseCompatibleStateImageBehavior = False
        '
        'btnUp
        '
        Me.btnUp.Enabled = False
        Me.btnUp.Image = My.Resources.Resources.up_icon
        Me.btnUp.Location = New System.Drawing.Point(765, 226)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(26, 26)
        Me.btnUp.TabIndex = 11
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.Enabled = False
        Me.btnDown.Image = My.Resources.Resources.down_icon
        Me.btnDown.Location = New System.Drawing.Point(765, 284)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(26, 26)
        Me.btnDown.TabIndex = 12
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblPicProband)
        Me.TabPage2.Controls.Add(Me.picTree)
        Me.TabPage2.Controls.Add(Me.wb)
        Me.TabPage2.Controls.Add(Me.btnStamtavla)
        Me.TabPage2.Controls.Add(Me.btnStamtabell)
        Me.TabPage2.Controls.Add(Me.btnAntavla)
        Me.TabPage2.Controls.Add(Me.btnAntabell)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(792, 489)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Släktträd"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnAntabell
        '
        Me.btnAntabell.Location = New System.Drawing.Point(4, 4)
        Me.btnAntabell.Name = "btnAntabell"
        Me.btnAntabell.Size = New System.Drawing.Size(100, 24)
        Me.btnAntabell.TabIndex = 0
        Me.btnAntabell.Text = "Antabell..."
        Me.btnAntabell.UseVisualStyleBackColor = True
        '
        'btnAntavla
        '
        Me.btnAntavla.Location = New System.Drawing.Point(110, 4)
        Me.btnAntavla.Name = "btnAntavla"
        Me.btnAntavla.Size = New System.Drawing.Size(100, 24)
        Me.btnAntavla.TabIndex = 1
        Me.btnAntavla.Text = "Antavla..."
        Me.btnAntavla.UseVisualStyleBackColor = True
        '
        'btnStamtabell
        '
        Me.btnStamtabell.Location = New System.Drawing.Point(216, 4)
        Me.btnStamtabell.Name = "btnStamtabell"
        Me.btnStamtabell.Size = New System.Drawing.Size(100, 24)
        Me.btnStamtabell.TabIndex = 2
        Me.btnStamtabell.Text = "Stamtabell..."
        Me.btnStamtabell.UseVisualStyleBackColor = True
        '
        'btnStamtavla
        '
        Me.btnStamtavla.Location = New System.Drawing.Point(322, 4)
        Me.btnStamtavla.Name = "btnStamtavla"
        Me.btnStamtavla.Size = New System.Drawing.Size(100, 24)
        Me.btnStamtavla.TabIndex = 3
        Me.btnStamtavla.Text = "Stamtavla..."
        Me.btnStamtavla.UseVisualStyleBackColor = True
        '
        'wb
        '
        Me.wb.Location = New System.Drawing.Point(4, 32)
        Me.wb.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wb.Name = "wb"
        Me.wb.Size = New System.Drawing.Size(784, 449)
        Me.wb.TabIndex = 4
        '
        'picTree
        '
        Me.picTree.Location = New System.Drawing.Point(4, 32)
        Me.picTree.Name = "picTree"
        Me.picTree.Size = New System.Drawing.Size(784, 449)
        Me.picTree.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picTree.TabIndex = 5
        Me.picTree.TabStop = False
        Me.picTree.Visible = False
        '
        'lblPicProband
        '
        Me.lblPicProband.AutoSize = True
        Me.lblPicProband.BackColor = System.Drawing.Color.Transparent
        Me.lblPicProband.Location = New System.Drawing.Point(360, 368)
        Me.lblPicProband.Name = "lblPicProband"
        Me.lblPicProband.Size = New System.Drawing.Size(0, 13)
        Me.lblPicProband.TabIndex = 6
        Me.lblPicProband.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblPicProband.Visible = False
        '
        'cmsFamily
        '
        Me.cmsFamily.Name = "cmsFamily"
        Me.cmsFamily.Size = New System.Drawing.Size(61, 4)
        '
        'ils16
        '
        Me.ils16.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ils16.ImageSize = New System.Drawing.Size(16, 16)
        Me.ils16.TransparentColor = System.Drawing.Color.Transparent
        '
        'ils32
        '
        Me.ils32.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ils32.ImageSize = New System.Drawing.Size(32, 32)
        Me.ils32.TransparentColor = System.Drawing.Color.Transparent
        '
        'ofd
        '
        Me.ofd.FileName = ""
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.ssMain)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.msMain)
        Me.MainMenuStrip = Me.msMain
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Genealogen"
        Me.msMain.ResumeLayout(False)
        Me.msMain.PerformLayout()
        Me.tabMain.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.picTemp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSiblings.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.picTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ils32 As System.Windows.Forms.ImageList
    Friend WithEvents lblSiblings As System.Windows.Forms.Label
    Friend WithEvents mnuFileSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditProband As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditMother As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAddSpouse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSortFamily As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemoveRelation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPlaces As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTags As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMergeDuplicates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSearchPersonsWithoutConnections As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuChangeImageFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsSeparator3 As System.Windows.Forms.ToolStripSeparator
End Class
