<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FSA
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FSA))
        Me.lblFSA = New System.Windows.Forms.Label
        Me.btnFSA = New System.Windows.Forms.Button
        Me.cmdInchide = New System.Windows.Forms.Button
        Me.lstResults = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'lblFSA
        '
        resources.ApplyResources(Me.lblFSA, "lblFSA")
        Me.lblFSA.Name = "lblFSA"
        '
        'btnFSA
        '
        resources.ApplyResources(Me.btnFSA, "btnFSA")
        Me.btnFSA.Name = "btnFSA"
        Me.btnFSA.UseVisualStyleBackColor = True
        '
        'cmdInchide
        '
        resources.ApplyResources(Me.cmdInchide, "cmdInchide")
        Me.cmdInchide.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInchide.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInchide.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdInchide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInchide.Name = "cmdInchide"
        Me.cmdInchide.UseVisualStyleBackColor = True
        '
        'lstResults
        '
        resources.ApplyResources(Me.lstResults, "lstResults")
        Me.lstResults.Name = "lstResults"
        Me.lstResults.UseCompatibleStateImageBehavior = False
        Me.lstResults.View = System.Windows.Forms.View.Details
        '
        'FSA
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = False
        Me.Controls.Add(Me.lstResults)
        Me.Controls.Add(Me.cmdInchide)
        Me.Controls.Add(Me.lblFSA)
        Me.Controls.Add(Me.btnFSA)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FSA"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFSA As System.Windows.Forms.Label
    Friend WithEvents btnFSA As System.Windows.Forms.Button
    Public WithEvents cmdInchide As System.Windows.Forms.Button
    Friend WithEvents lstResults As System.Windows.Forms.ListView
End Class
