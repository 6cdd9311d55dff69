<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class lorsadexConfigMetadate
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(lorsadexConfigMetadate))
        Me.grdMetadate = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.bar1 = New DevComponents.DotNetBar.Bar()
        Me.cmdExit = New DevComponents.DotNetBar.ButtonItem()
        Me.cmdRefreshFileVerEX = New DevComponents.DotNetBar.ButtonItem()
        Me.cmdSave = New DevComponents.DotNetBar.ButtonItem()
        Me.Bar2 = New DevComponents.DotNetBar.Bar()
        Me.labelStatus = New DevComponents.DotNetBar.LabelItem()
        Me.itemContainer13 = New DevComponents.DotNetBar.ItemContainer()
        Me.labelPosition = New DevComponents.DotNetBar.LabelItem()
        CType(Me.grdMetadate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Bar2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdMetadate
        '
        Me.grdMetadate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdMetadate.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdMetadate.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdMetadate.DefaultCellStyle = DataGridViewCellStyle2
        Me.grdMetadate.EnableHeadersVisualStyles = False
        Me.grdMetadate.GridColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.grdMetadate.Location = New System.Drawing.Point(0, 25)
        Me.grdMetadate.Name = "grdMetadate"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdMetadate.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.grdMetadate.Size = New System.Drawing.Size(652, 240)
        Me.grdMetadate.TabIndex = 0
        '
        'bar1
        '
        Me.bar1.AntiAlias = True
        Me.bar1.CanDockDocument = True
        Me.bar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.bar1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.cmdExit, Me.cmdRefreshFileVerEX, Me.cmdSave})
        Me.bar1.Location = New System.Drawing.Point(0, 0)
        Me.bar1.Name = "bar1"
        Me.bar1.Size = New System.Drawing.Size(652, 25)
        Me.bar1.Stretch = True
        Me.bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.bar1.TabIndex = 44
        Me.bar1.TabStop = False
        Me.bar1.Text = "bar1"
        '
        'cmdExit
        '
        Me.cmdExit.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.cmdExit.Image = CType(resources.GetObject("cmdExit.Image"), System.Drawing.Image)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Text = "Exit"
        '
        'cmdRefreshFileVerEX
        '
        Me.cmdRefreshFileVerEX.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.cmdRefreshFileVerEX.Image = CType(resources.GetObject("cmdRefreshFileVerEX.Image"), System.Drawing.Image)
        Me.cmdRefreshFileVerEX.Name = "cmdRefreshFileVerEX"
        Me.cmdRefreshFileVerEX.Text = "Refresh"
        '
        'cmdSave
        '
        Me.cmdSave.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Text = "Save"
        '
        'Bar2
        '
        Me.Bar2.AccessibleDescription = "DotNetBar Bar (Bar2)"
        Me.Bar2.AccessibleName = "DotNetBar Bar"
        Me.Bar2.AccessibleRole = System.Windows.Forms.AccessibleRole.StatusBar
        Me.Bar2.AntiAlias = True
        Me.Bar2.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.Bar2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Bar2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bar2.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        Me.Bar2.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.labelStatus, Me.itemContainer13})
        Me.Bar2.ItemSpacing = 2
        Me.Bar2.Location = New System.Drawing.Point(0, 248)
        Me.Bar2.Name = "Bar2"
        Me.Bar2.PaddingBottom = 0
        Me.Bar2.PaddingTop = 0
        Me.Bar2.Size = New System.Drawing.Size(652, 17)
        Me.Bar2.Stretch = True
        Me.Bar2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Bar2.TabIndex = 45
        Me.Bar2.TabStop = False
        Me.Bar2.Text = "barStatus"
        '
        'labelStatus
        '
        Me.labelStatus.Name = "labelStatus"
        Me.labelStatus.PaddingLeft = 2
        Me.labelStatus.PaddingRight = 2
        Me.labelStatus.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.labelStatus.Stretch = True
        '
        'itemContainer13
        '
        Me.itemContainer13.BackgroundStyle.Class = "Office2007StatusBarBackground2"
        Me.itemContainer13.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.itemContainer13.Name = "itemContainer13"
        Me.itemContainer13.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.labelPosition})
        Me.itemContainer13.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'labelPosition
        '
        Me.labelPosition.Name = "labelPosition"
        Me.labelPosition.PaddingLeft = 2
        Me.labelPosition.PaddingRight = 2
        Me.labelPosition.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.labelPosition.Width = 100
        '
        'lorsadexConfigMetadate
        '
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.Bar2)
        Me.Controls.Add(Me.bar1)
        Me.Controls.Add(Me.grdMetadate)
        Me.Name = "lorsadexConfigMetadate"
        Me.Size = New System.Drawing.Size(652, 265)
        CType(Me.grdMetadate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Bar2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdMetadate As DevComponents.DotNetBar.Controls.DataGridViewX
    Private WithEvents bar1 As DevComponents.DotNetBar.Bar
    Private WithEvents cmdRefreshFileVerEX As DevComponents.DotNetBar.ButtonItem
    Private WithEvents cmdSave As DevComponents.DotNetBar.ButtonItem
    Private WithEvents cmdExit As DevComponents.DotNetBar.ButtonItem
    Private WithEvents Bar2 As DevComponents.DotNetBar.Bar
    Private WithEvents labelStatus As DevComponents.DotNetBar.LabelItem
    Private WithEvents itemContainer13 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents labelPosition As DevComponents.DotNetBar.LabelItem

End Class
