' A form that lists parishes filtered by status, county and search text, and refreshes the list
' whenever any of the three filters changes. Each refresh gets a connection string and passes the
' current status index, county text and search text to ListParishes, which fills lvwParishes. On
' load, the form fills both combo boxes, defines the list columns and creates the Parishes table
' if it is missing. It then selects the default filters in a fixed order, using bolLoad so that
' only the county selection triggers the first listing.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmParishes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays False until load has selected the status item, so the status handler skips the listing
    ''' that selecting it would otherwise trigger.
    ''' </summary>
    Private bolLoad As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form dispose even if disposing the component container throws.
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
        Me.lvwParishes = New System.Windows.Forms.ListView
        Me.cboStatus = New System.Windows.Forms.ComboBox
        Me.cboCounty = New System.Windows.Forms.ComboBox
        Me.lblSearch = New System.Windows.Forms.Label
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lvwParishes
        '
        Me.lvwParishes.HideSelection = False
        Me.lvwParishes.Location = New System.Drawing.Point(12, 39)
        Me.lvwParishes.Name = "lvwParishes"
        Me.lvwParishes.Size = New System.Drawing.Size(500, 240)
        Me.lvwParishes.TabIndex = 0
        Me.lvwParishes.UseCompatibleStateImageBehavior = False
        '
        'cboStatus
        '
        Me.cboStatus.FormattingEnabled = True
        Me.cboStatus.Location = New System.Drawing.Point(12, 12)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(151, 21)
        Me.cboStatus.TabIndex = 1
        '
        'cboCounty
        '
        Me.cboCounty.FormattingEnabled = True
        Me.cboCounty.Location = New System.Drawing.Point(169, 12)
        Me.cboCounty.Name = "cboCounty"
        Me.cboCounty.Size = New System.Drawing.Size(151, 21)
        Me.cboCounty.TabIndex = 2
        '
        'lblSearch
        '
        Me.lblSearch.AutoSize = True
        Me.lblSearch.Location = New System.Drawing.Point(326, 15)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(29, 13)
        Me.lblSearch.TabIndex = 3
        Me.lblSearch.Text = "Sök:"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(361, 12)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(151, 20)
        Me.txtSearch.TabIndex = 4
        '
        'frmParishes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(533, 308)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.lblSearch)
        Me.Controls.Add(Me.cboCounty)
        Me.Controls.Add(Me.cboStatus)
        Me.Controls.Add(Me.lvwParishes)
        Me.Name = "frmParishes"
        Me.Text = "frmParishes"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvwParishes As System.Windows.Forms.ListView
    Friend WithEvents cboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents cboCounty As System.Windows.Forms.ComboBox
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox

    Private Sub cboCounty_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCounty.SelectedIndexChanged
        Dim strConn As String = GetConnectionString(True)

        ' The county handler has no bolLoad guard, so selecting county index 0 at the end of load
        ' performs the first listing.
        ListParishes(strConn, Me.lvwParishes, Me.cboStatus.SelectedIndex, Me.cboCounty.Text, Me.txtSearch.Text)
    End Sub

    Private Sub cboStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStatus.SelectedIndexChanged
        ' At load, setting SelectedIndex from -1 to 0 raises this event while bolLoad is still
        ' False, so no listing runs before the county is chosen.
        If bolLoad = True Then
            Dim strConn As String = GetConnectionString(True)

            ListParishes(strConn, Me.lvwParishes, Me.cboStatus.SelectedIndex, Me.cboCounty.Text, Me.txtSearch.Text)
        End If
    End Sub

    Private Sub frmParishes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = "Församlingar"
        bolLoad = False
        ' Index 0 is the current-parishes choice and index 1 is all parishes; the handlers pass
        ' this index on as the status filter.
        Me.cboStatus.Items.Add("Visa aktuella församlingar")
        Me.cboStatus.Items.Add("Visa alla församlingar")
        ' "Alla län" is first, so the county index 0 selected at load means no county restriction
        ' is picked.
        Me.cboCounty.Items.Add("Alla län")
        Me.cboCounty.Items.Add("Blekinge län")
        Me.cboCounty.Items.Add("Gotlands län")
        Me.cboCounty.Items.Add("Gävleborgs län")
        Me.cboCounty.Items.Add("Göteborgs och Bohus län")
        Me.cboCounty.Items.Add("Hallands län")
        Me.cboCounty.Items.Add("Jämtlands län")
        Me.cboCounty.Items.Add("Jönköpings län")
        Me.cboCounty.Items.Add("Kalmar län")
        Me.cboCounty.Items.Add("Kopparbergs län")
        Me.cboCounty.Items.Add("Kristianstads län")
        Me.cboCounty.Items.Add("Kronobergs län")
        Me.cboCounty.Items.Add("Malmöhus län")
        Me.cboCounty.Items.Add("Norrbottens län")
        Me.cboCounty.Items.Add("Skaraborgs län")
        Me.cboCounty.Items.Add("Stockholms län")
        Me.cboCounty.Items.Add("Uppsala län")
        Me.cboCounty.Items.Add("Värmlands län")
        Me.cboCounty.Items.Add("Västerbottens län")
        Me.cboCounty.Items.Add("Västernorrlands län")
        Me.cboCounty.Items.Add("Västmanlands län")
        Me.cboCounty.Items.Add("Södermanlands län")
        Me.cboCounty.Items.Add("Älvsborgs län")
        Me.cboCounty.Items.Add("Örebro län")
        Me.cboCounty.Items.Add("Östergötlands län")
        With Me.lvwParishes
            ' definiera kolumnerna
            .Columns.Add("Församling", 200)
            .Columns.Add("Kommun", 200)
            .Columns.Add("Län", 200)
            ' ställ in egenskaperna för listvyn
            .FullRowSelect = True
            .MultiSelect = False
            .View = View.Details
        End With

        ' Kontrollera att tabellerna finns
        Dim strConn As String = GetConnectionString(True)

        ' The table is created before any handler queries it, because the first listing only
        ' happens when SelectedIndex is set below.
        If TableExists(strConn, "Parishes") = False Then
            CreateTableParishes(strConn)
        End If

        ' ställ in punktmarkören
        Me.cboStatus.SelectedIndex = 0
        ' Setting the flag between the two selections makes exactly one listing run during load.
        bolLoad = True
        Me.cboCounty.SelectedIndex = 0
    End Sub

    Private Sub frmParishes_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' A minimized window reports a tiny size, so the minimum-size rules are skipped then.
        If Me.WindowState <> FormWindowState.Minimized Then
            ' Raising Width or Height here raises Resize again; that second pass finds the size at
            ' the minimum and only resizes the list.
            If Me.Width < 700 Then
                Me.Width = 700
            End If
            If Me.Height < 480 Then
                Me.Height = 480
            End If
            ' For example, a height of 480 with a 21-pixel combo gives a list height of 391, and a
            ' width of 700 gives a list width of 660.
            Me.lvwParishes.Height = Me.Height - cboStatus.Height - 68
            Me.lvwParishes.Width = Me.Width - 40
        End If
    End Sub

    ''' <summary>
    ''' Each keystroke triggers a full new listing with the current filters.
    ''' </summary>
    Private Sub txtSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        Dim strConn As String = GetConnectionString(True)

        ListParishes(strConn, Me.lvwParishes, Me.cboStatus.SelectedIndex, Me.cboCounty.Text, Me.txtSearch.Text)
    End Sub

End Class
