<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        components = New System.ComponentModel.Container()
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Text = "Form1"
    End Sub

    Private WithEvents btnOpen As System.Windows.Forms.Button
    Private WithEvents btnView As System.Windows.Forms.Button
    Private WithEvents btnSave As System.Windows.Forms.Button
    Private WithEvents btnNew As System.Windows.Forms.Button
    Private WithEvents txtContent As System.Windows.Forms.RichTextBox
    Private WithEvents txtFileName As System.Windows.Forms.TextBox
    Private WithEvents webBrowser As System.Windows.Forms.WebBrowser
    Private WithEvents lblStatus As System.Windows.Forms.Label
    Private WithEvents lblFileInfo As System.Windows.Forms.Label
    Private WithEvents splitContainer As System.Windows.Forms.SplitContainer

    ' Menu items
    Private WithEvents menuStrip As System.Windows.Forms.MenuStrip
    Private WithEvents fileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents openToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents saveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents newToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents exitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents viewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents sourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents previewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents bothToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents toolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents syntaxHighlightingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents enableSyntaxHighlightingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents disableSyntaxHighlightingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents formatHTMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ' Find/Replace panel
    Private WithEvents findReplacePanel As System.Windows.Forms.Panel
    Private WithEvents txtFind As System.Windows.Forms.TextBox
    Private WithEvents txtReplace As System.Windows.Forms.TextBox
    Private WithEvents btnFind As System.Windows.Forms.Button
    Private WithEvents btnReplace As System.Windows.Forms.Button
    Private WithEvents btnReplaceAll As System.Windows.Forms.Button
    Private WithEvents chkMatchCase As System.Windows.Forms.CheckBox
    Private WithEvents chkWholeWord As System.Windows.Forms.CheckBox
    Private WithEvents lblFind As System.Windows.Forms.Label
    Private WithEvents lblReplace As System.Windows.Forms.Label

    Private WithEvents documentStatisticsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents validateHTMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
