Imports System.ComponentModel

Partial Public Class frmMain

    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage

    Friend WithEvents cmsFamily As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents msMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLineage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpContent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStatistics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSources As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditFather As System.Windows.Forms.ToolStripMenuItem

#End Region

#Region " Tree tab "
    ' Each dialog hands its choices back through module fields and sets bCancel when cancelled;
    ' bCancel is set first, so closing a dialog without OK builds nothing either.

    ''' <summary>
    ''' Antabell för aktuell person.
    ''' </summary>
    Private Sub btnAntabell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAntabell.Click
        modStamtavla.bCancel = True
        frmAntabell.ShowDialog()
        If Not modStamtavla.bCancel Then
            ShowTree(CreateAntabell(strConn, lngProband, intMaxGen, bStradonitz, bCreateAnsedlar, bCreateAntavlor, intAntalGenerationer, bNotis), bCreateAnsedlar)
        End If
    End Sub

    ''' <summary>
    ''' Antavla för aktuell person.
    ''' </summary>
    Private Sub btnAntavla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAntavla.Click
        modStamtavla.bCancel = True
        frmAntavla.ShowDialog()
        If Not modStamtavla.bCancel Then
            ShowTree(CreateAntavla(strConn, lngProband, intMaxGen, bolColor), False)
        End If
    End Sub

    ''' <summary>
    ''' Stamtabell för aktuell person.
    ''' </summary>
    Private Sub btnStamtabell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStamtabell.Click
        modStamtabell.bCancel = True
        frmStamtabell.ShowDialog()
        If Not modStamtabell.bCancel Then
            ShowTree(CreateStamtabell(strConn, lngProband, bCreateFile, modStamtabell.bolIncludeText), bCreateFile)
        End If
    End Sub

    ''' <summary>
    ''' Stamtavla för aktuell person.
    ''' </summary>
    Private Sub btnStamtavla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStamtavla.Click
        modStamtavla.bCancel = True
        frmStamtavla.ShowDialog()
        If Not modStamtavla.bCancel Then
            ShowTree(CreateStamtavlaInit(strConn, lngProband, False, intMaxGen, False, modStamtavla.bolSaveToFile), modStamtavla.bolSaveToFile)
        End If
    End Sub

    ''' <summary>
    ''' Shows a built report in wb: a file path is navigated to, HTML is set as the page. An empty
    ''' result (the builder failed) leaves the page as it was.
    ''' </summary>
    Private Sub ShowTree(ByVal strResult As String, ByVal bolFile As Boolean)
        If Len(strResult) = 0 Then Exit Sub
        SwitchTree(True)
        If bolFile Then
            wb.Navigate(strResult)
        Else
            wb.DocumentText = strResult
        End If
    End Sub
#End Region

End Class
