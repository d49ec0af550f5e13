Partial Public Class WinTail

    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents watcher As System.IO.FileSystemWatcher
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents pnlStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents cmdBrowse As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmdStart As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmdStop As System.Windows.Forms.ToolBarButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtFilename As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtContent As System.Windows.Forms.TextBox
    Friend WithEvents pnlLastUpdate As System.Windows.Forms.StatusBarPanel
    Friend WithEvents txtBytes As System.Windows.Forms.TextBox
    Friend WithEvents chkTopMost As System.Windows.Forms.CheckBox
    Friend WithEvents cmdClear As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmdFind As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlEncoding As System.Windows.Forms.StatusBarPanel
    Friend WithEvents LabelPosition As System.Windows.Forms.Label
    Friend WithEvents txtPositionVon As System.Windows.Forms.TextBox
    Friend WithEvents txtPositionBis As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdBegin As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmdLast As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmdGoto As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmdNext As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmdEnd As System.Windows.Forms.ToolBarButton
    Private components As System.ComponentModel.IContainer

#Region " Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WinTail))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.watcher = New System.IO.FileSystemWatcher
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.pnlStatus = New System.Windows.Forms.StatusBarPanel
        Me.pnlEncoding = New System.Windows.Forms.StatusBarPanel
        Me.pnlLastUpdate = New System.Windows.Forms.StatusBarPanel
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.cmdBrowse = New System.Windows.Forms.ToolBarButton
        Me.cmdStart = New System.Windows.Forms.ToolBarButton
        Me.cmdStop = New System.Windows.Forms.ToolBarButton
        Me.cmdClear = New System.Windows.Forms.ToolBarButton
        Me.cmdFind = New System.Windows.Forms.ToolBarButton
        Me.cmdBegin = New System.Windows.Forms.ToolBarButton
        Me.cmdLast = New System.Windows.Forms.ToolBarButton
        Me.cmdGoto = New System.Windows.Forms.ToolBarButton
        Me.cmdNext = New System.Windows.Forms.ToolBarButton
        Me.cmdEnd = New System.Windows.Forms.ToolBarButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPositionBis = New System.Windows.Forms.TextBox
        Me.txtPositionVon = New System.Windows.Forms.TextBox
        Me.LabelPosition = New System.Windows.Forms.Label
        Me.chkTopMost = New System.Windows.Forms.CheckBox
        Me.txtBytes = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtFilename = New System.Windows.Forms.TextBox
        Me.lblFilename = New System.Windows.Forms.Label
        Me.txtContent = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.watcher, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.pnlStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlEncoding, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlLastUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'watcher
        '
        Me.watcher.EnableRaisingEvents = True
        Me.watcher.NotifyFilter = System.IO.NotifyFilters.LastWrite
        Me.watcher.SynchronizingObject = Me
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.StatusBar1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 501)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(792, 16)
        Me.Panel3.TabIndex = 3
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 0)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.pnlStatus, Me.pnlEncoding, Me.pnlLastUpdate})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(792, 16)
        Me.StatusBar1.TabIndex = 0
        '
        'pnlStatus
        '
        Me.pnlStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.pnlStatus.Width = 597
        '
        'pnlEncoding
        '
        Me.pnlEncoding.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.pnlEncoding.Text = "Encoding: -"
        Me.pnlEncoding.Width = 71
        '
        'pnlLastUpdate
        '
        Me.pnlLastUpdate.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.pnlLastUpdate.Text = "Last update: --:--:--"
        Me.pnlLastUpdate.Width = 108
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.cmdBrowse, Me.cmdStart, Me.cmdStop, Me.cmdClear, Me.cmdFind, Me.cmdBegin, Me.cmdLast, Me.cmdGoto, Me.cmdNext, Me.cmdEnd})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(792, 42)
        Me.ToolBar1.TabIndex = 7
        '
        'cmdBrowse
        '
        Me.cmdBrowse.ImageIndex = 0
        Me.cmdBrowse.Text = "Open"
        '
        'cmdStart
        '
        Me.cmdStart.ImageIndex = 1
        Me.cmdStart.Text = "Start"
        '
        'cmdStop
        '
        Me.cmdStop.ImageIndex = 2
        Me.cmdStop.Text = "Stop"
        '
        'cmdClear
        '
        Me.cmdClear.ImageIndex = 3
        Me.cmdClear.Text = "Clear"
        '
        'cmdFind
        '
        Me.cmdFind.ImageIndex = 4
        Me.cmdFind.Text = "Find"
        '
        'cmdBegin
        '
        Me.cmdBegin.ImageIndex = 5
        Me.cmdBegin.Text = "Begin"
        '
        'cmdLast
        '
        Me.cmdLast.ImageIndex = 6
        Me.cmdLast.Text = "Last"
        '
        'cmdGoto
        '
        Me.cmdGoto.ImageIndex = 7
        Me.cmdGoto.Text = "Goto"
        '
        'cmdNext
        '
        Me.cmdNext.ImageIndex = 8
        Me.cmdNext.Text = "Next"
        '
        'cmdEnd
        '
        Me.cmdEnd.ImageIndex = 9
        Me.cmdEnd.Text = "End"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtPositionBis)
        Me.Panel1.Controls.Add(Me.txtPositionVon)
        Me.Panel1.Controls.Add(Me.LabelPosition)
        Me.Panel1.Controls.Add(Me.chkTopMost)
        Me.Panel1.Controls.Add(Me.txtBytes)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtFilename)
        Me.Panel1.Controls.Add(Me.lblFilename)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 42)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(792, 30)
        Me.Panel1.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right))
        Me.Label1.Location = New System.Drawing.Point(576, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "to"
        '
        'txtPositionBis
        '
        Me.txtPositionBis.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right))
        Me.txtPositionBis.Location = New System.Drawing.Point(600, 1)
        Me.txtPositionBis.Name = "txtPositionBis"
        Me.txtPositionBis.ReadOnly = True
        Me.txtPositionBis.Size = New System.Drawing.Size(96, 20)
        Me.txtPositionBis.TabIndex = 8
        Me.txtPositionBis.Text = "0"
        '
        'txtPositionVon
        '
        Me.txtPositionVon.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right))
        Me.txtPositionVon.Location = New System.Drawing.Point(472, 1)
        Me.txtPositionVon.Name = "txtPositionVon"
        Me.txtPositionVon.ReadOnly = True
        Me.txtPositionVon.Size = New System.Drawing.Size(96, 20)
        Me.txtPositionVon.TabIndex = 6
        Me.txtPositionVon.Text = "0"
        '
        'LabelPosition
        '
        Me.LabelPosition.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right))
        Me.LabelPosition.Location = New System.Drawing.Point(424, 0)
        Me.LabelPosition.Name = "LabelPosition"
        Me.LabelPosition.Size = New System.Drawing.Size(48, 23)
        Me.LabelPosition.TabIndex = 5
        Me.LabelPosition.Text = "Position:"
        Me.LabelPosition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkTopMost
        '
        Me.chkTopMost.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right))
        Me.chkTopMost.Location = New System.Drawing.Point(712, 0)
        Me.chkTopMost.Name = "chkTopMost"
        Me.chkTopMost.Size = New System.Drawing.Size(80, 23)
        Me.chkTopMost.TabIndex = 4
        Me.chkTopMost.Text = "Stay on top"
        '
        'txtBytes
        '
        Me.txtBytes.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right))
        Me.txtBytes.Location = New System.Drawing.Point(368, 1)
        Me.txtBytes.Name = "txtBytes"
        Me.txtBytes.Size = New System.Drawing.Size(40, 20)
        Me.txtBytes.TabIndex = 3
        Me.txtBytes.Text = "10"
        '
        'Label2
        '
        Me.Label2.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right))
        Me.Label2.Location = New System.Drawing.Point(296, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 23)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "kBytes:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFilename
        '
        Me.txtFilename.AllowDrop = True
        Me.txtFilename.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtFilename.Location = New System.Drawing.Point(56, 1)
        Me.txtFilename.Name = "txtFilename"
        Me.txtFilename.Size = New System.Drawing.Size(232, 20)
        Me.txtFilename.TabIndex = 1
        Me.txtFilename.Text = ""
        '
        'lblFilename
        '
        Me.lblFilename.Location = New System.Drawing.Point(0, 0)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.Size = New System.Drawing.Size(56, 23)
        Me.lblFilename.TabIndex = 0
        Me.lblFilename.Text = "Filename:"
        Me.lblFilename.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtContent
        '
        Me.txtContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtContent.HideSelection = False
        Me.txtContent.Location = New System.Drawing.Point(0, 72)
        Me.txtContent.MaxLength = 0
        Me.txtContent.Multiline = True
        Me.txtContent.Name = "txtContent"
        Me.txtContent.ReadOnly = True
        Me.txtContent.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtContent.Size = New System.Drawing.Size(792, 429)
        Me.txtContent.TabIndex = 11
        Me.txtContent.Text = ""
        Me.txtContent.WordWrap = False
        '
        'WinTail
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 517)
        Me.Controls.Add(Me.txtContent)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.Panel3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(600, 300)
        Me.Name = "WinTail"
        Me.Text = "Form1"
        CType(Me.watcher, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        CType(Me.pnlStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlEncoding, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlLastUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
