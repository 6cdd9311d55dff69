''' <summary>
''' A modal dialog for editing an SQL string in a multiline box with OK and Cancel buttons. OK
''' clears Cancel and hides the form, while the Cancel button, or Esc through CancelButton, only
''' hides it. Hiding ends ShowDialog but keeps the form alive, so the caller reads Cancel and
''' txtSQLString afterwards and disposes the form itself. Cancel starts True, so any exit other than
''' OK leaves it set.
''' </summary>
Public Class frmSQLString
    Inherits DevComponents.DotNetBar.Office2007Form

    Friend WithEvents txtSQLString As New DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents cmdOK As New DevComponents.DotNetBar.ButtonX
    Private WithEvents cmdCancel As New DevComponents.DotNetBar.ButtonX
    ''' <summary>
    ''' Ramane True pana la OK, deci orice alta inchidere nu pastreaza textul.
    ''' </summary>
    Public Cancel As Boolean = True

    Public Sub New()
        txtSQLString.Multiline = True
        txtSQLString.ScrollBars = ScrollBars.Vertical
        txtSQLString.SetBounds(4, 4, 476, 200)
        txtSQLString.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        cmdOK.Text = "OK"
        cmdOK.SetBounds(282, 210, 96, 26)
        cmdCancel.Text = "Cancel"
        cmdCancel.SetBounds(384, 210, 96, 26)
        cmdOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.ClientSize = New System.Drawing.Size(484, 240)
        Me.Controls.AddRange(New Control() {txtSQLString, cmdOK, cmdCancel})
        Me.CancelButton = cmdCancel
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "SQL string"
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Cancel = False
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub
End Class
