<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMagnifier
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMagnifier))
        Me.contextNotifyMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.itmNormal = New System.Windows.Forms.ToolStripMenuItem
        Me.itmGrayscale = New System.Windows.Forms.ToolStripMenuItem
        Me.itmInvertColors = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.OpacityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.contextOpacityMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.itmOpacity = New System.Windows.Forms.ToolStripTextBox
        Me.ZoomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.contextZoomMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.itmZoom = New System.Windows.Forms.ToolStripTextBox
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.contextRefreshMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.itmRefreshDelay = New System.Windows.Forms.ToolStripTextBox
        Me.HotkeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.contextHotkeyMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.itmHotkey = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.SizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.contextSizeMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.itmSizeCustom = New System.Windows.Forms.ToolStripMenuItem
        Me.itmSizeDefault = New System.Windows.Forms.ToolStripMenuItem
        Me.itmSizeVertical = New System.Windows.Forms.ToolStripMenuItem
        Me.itmSizeHorizontal = New System.Windows.Forms.ToolStripMenuItem
        Me.itmLockedCursorMode = New System.Windows.Forms.ToolStripMenuItem
        Me.itmDetach = New System.Windows.Forms.ToolStripMenuItem
        Me.itmHide = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.itmExit = New System.Windows.Forms.ToolStripMenuItem
        Me.notifyMenu = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.tmrRepaint = New System.Windows.Forms.Timer(Me.components)
        Me.hotkeyHide = New ManagedWinapi.Hotkey(Me.components)
        Me.tmrCloseMenu = New System.Windows.Forms.Timer(Me.components)
        Me.contextNotifyMenu.SuspendLayout()
        Me.contextOpacityMenu.SuspendLayout()
        Me.contextZoomMenu.SuspendLayout()
        Me.contextRefreshMenu.SuspendLayout()
        Me.contextHotkeyMenu.SuspendLayout()
        Me.contextSizeMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'contextNotifyMenu
        '
        Me.contextNotifyMenu.AutoClose = False
        Me.contextNotifyMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmNormal, Me.itmGrayscale, Me.itmInvertColors, Me.ToolStripSeparator1, Me.OpacityToolStripMenuItem, Me.ZoomToolStripMenuItem, Me.RefreshToolStripMenuItem, Me.HotkeyToolStripMenuItem, Me.ToolStripSeparator2, Me.SizeToolStripMenuItem, Me.itmLockedCursorMode, Me.itmDetach, Me.itmHide, Me.ToolStripSeparator3, Me.itmExit})
        Me.contextNotifyMenu.Name = "contextNotifyMenu"
        Me.contextNotifyMenu.Size = New System.Drawing.Size(160, 308)
        '
        'itmNormal
        '
        Me.itmNormal.Checked = True
        Me.itmNormal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.itmNormal.Name = "itmNormal"
        Me.itmNormal.Size = New System.Drawing.Size(159, 22)
        Me.itmNormal.Text = "&Normal"
        '
        'itmGrayscale
        '
        Me.itmGrayscale.Name = "itmGrayscale"
        Me.itmGrayscale.Size = New System.Drawing.Size(159, 22)
        Me.itmGrayscale.Text = "&Grayscale"
        '
        'itmInvertColors
        '
        Me.itmInvertColors.Name = "itmInvertColors"
        Me.itmInvertColors.Size = New System.Drawing.Size(159, 22)
        Me.itmInvertColors.Text = "&Invert Colors"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(156, 6)
        '
        'OpacityToolStripMenuItem
        '
        Me.OpacityToolStripMenuItem.DropDown = Me.contextOpacityMenu
        Me.OpacityToolStripMenuItem.Name = "OpacityToolStripMenuItem"
        Me.OpacityToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.OpacityToolStripMenuItem.Text = "Opacity"
        '
        'contextOpacityMenu
        '
        Me.contextOpacityMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmOpacity})
        Me.contextOpacityMenu.Name = "contextOpacityMenu"
        Me.contextOpacityMenu.OwnerItem = Me.OpacityToolStripMenuItem
        Me.contextOpacityMenu.Size = New System.Drawing.Size(161, 27)
        '
        'itmOpacity
        '
        Me.itmOpacity.Name = "itmOpacity"
        Me.itmOpacity.Size = New System.Drawing.Size(100, 21)
        Me.itmOpacity.Text = "100"
        '
        'ZoomToolStripMenuItem
        '
        Me.ZoomToolStripMenuItem.DropDown = Me.contextZoomMenu
        Me.ZoomToolStripMenuItem.Name = "ZoomToolStripMenuItem"
        Me.ZoomToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.ZoomToolStripMenuItem.Text = "&Zoom"
        '
        'contextZoomMenu
        '
        Me.contextZoomMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmZoom})
        Me.contextZoomMenu.Name = "contextZoomMenu"
        Me.contextZoomMenu.OwnerItem = Me.ZoomToolStripMenuItem
        Me.contextZoomMenu.Size = New System.Drawing.Size(161, 27)
        '
        'itmZoom
        '
        Me.itmZoom.Name = "itmZoom"
        Me.itmZoom.Size = New System.Drawing.Size(100, 21)
        Me.itmZoom.Text = "2"
        Me.itmZoom.ToolTipText = "Enter Zoom Factor:"
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.DropDown = Me.contextRefreshMenu
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.RefreshToolStripMenuItem.Text = "&Refresh Delay"
        '
        'contextRefreshMenu
        '
        Me.contextRefreshMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmRefreshDelay})
        Me.contextRefreshMenu.Name = "contextRefreshMenu"
        Me.contextRefreshMenu.OwnerItem = Me.RefreshToolStripMenuItem
        Me.contextRefreshMenu.Size = New System.Drawing.Size(161, 27)
        '
        'itmRefreshDelay
        '
        Me.itmRefreshDelay.Name = "itmRefreshDelay"
        Me.itmRefreshDelay.Size = New System.Drawing.Size(100, 21)
        Me.itmRefreshDelay.Text = "100"
        '
        'HotkeyToolStripMenuItem
        '
        Me.HotkeyToolStripMenuItem.DropDown = Me.contextHotkeyMenu
        Me.HotkeyToolStripMenuItem.Name = "HotkeyToolStripMenuItem"
        Me.HotkeyToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.HotkeyToolStripMenuItem.Text = "Hide (Set Hot&key)"
        '
        'contextHotkeyMenu
        '
        Me.contextHotkeyMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmHotkey})
        Me.contextHotkeyMenu.Name = "contextHotkeyMenu"
        Me.contextHotkeyMenu.OwnerItem = Me.HotkeyToolStripMenuItem
        Me.contextHotkeyMenu.Size = New System.Drawing.Size(161, 27)
        '
        'itmHotkey
        '
        Me.itmHotkey.Name = "itmHotkey"
        Me.itmHotkey.ReadOnly = True
        Me.itmHotkey.Size = New System.Drawing.Size(100, 21)
        Me.itmHotkey.Text = "<Win>-<G>"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(156, 6)
        '
        'SizeToolStripMenuItem
        '
        Me.SizeToolStripMenuItem.DropDown = Me.contextSizeMenu
        Me.SizeToolStripMenuItem.Name = "SizeToolStripMenuItem"
        Me.SizeToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.SizeToolStripMenuItem.Text = "Size"
        '
        'contextSizeMenu
        '
        Me.contextSizeMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmSizeCustom, Me.itmSizeDefault, Me.itmSizeVertical, Me.itmSizeHorizontal})
        Me.contextSizeMenu.Name = "contextSizeMenu"
        Me.contextSizeMenu.OwnerItem = Me.SizeToolStripMenuItem
        Me.contextSizeMenu.Size = New System.Drawing.Size(123, 92)
        '
        'itmSizeCustom
        '
        Me.itmSizeCustom.Checked = True
        Me.itmSizeCustom.CheckState = System.Windows.Forms.CheckState.Checked
        Me.itmSizeCustom.Name = "itmSizeCustom"
        Me.itmSizeCustom.Size = New System.Drawing.Size(122, 22)
        Me.itmSizeCustom.Text = "&Custom"
        Me.itmSizeCustom.ToolTipText = "Set by detaching and dragging window edges."
        '
        'itmSizeDefault
        '
        Me.itmSizeDefault.Name = "itmSizeDefault"
        Me.itmSizeDefault.Size = New System.Drawing.Size(122, 22)
        Me.itmSizeDefault.Text = "&Default"
        '
        'itmSizeVertical
        '
        Me.itmSizeVertical.Name = "itmSizeVertical"
        Me.itmSizeVertical.Size = New System.Drawing.Size(122, 22)
        Me.itmSizeVertical.Text = "&Vertical"
        '
        'itmSizeHorizontal
        '
        Me.itmSizeHorizontal.Name = "itmSizeHorizontal"
        Me.itmSizeHorizontal.Size = New System.Drawing.Size(122, 22)
        Me.itmSizeHorizontal.Text = "&Horizontal"
        '
        'itmLockedCursorMode
        '
        Me.itmLockedCursorMode.CheckOnClick = True
        Me.itmLockedCursorMode.Name = "itmLockedCursorMode"
        Me.itmLockedCursorMode.Size = New System.Drawing.Size(159, 22)
        Me.itmLockedCursorMode.Text = "&Locked Cursor"
        Me.itmLockedCursorMode.ToolTipText = "Make the cursor always stay in the middle of the magnifier."
        '
        'itmDetach
        '
        Me.itmDetach.CheckOnClick = True
        Me.itmDetach.Name = "itmDetach"
        Me.itmDetach.Size = New System.Drawing.Size(159, 22)
        Me.itmDetach.Text = "&Detach"
        '
        'itmHide
        '
        Me.itmHide.CheckOnClick = True
        Me.itmHide.Name = "itmHide"
        Me.itmHide.Size = New System.Drawing.Size(159, 22)
        Me.itmHide.Text = "&Hide"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(156, 6)
        '
        'itmExit
        '
        Me.itmExit.Name = "itmExit"
        Me.itmExit.Size = New System.Drawing.Size(159, 22)
        Me.itmExit.Text = "E&xit"
        '
        'notifyMenu
        '
        Me.notifyMenu.BalloonTipTitle = "Magnifier"
        Me.notifyMenu.ContextMenuStrip = Me.contextNotifyMenu
        Me.notifyMenu.Icon = CType(resources.GetObject("notifyMenu.Icon"), System.Drawing.Icon)
        Me.notifyMenu.Text = "Magnifier"
        Me.notifyMenu.Visible = True
        '
        'tmrRepaint
        '
        Me.tmrRepaint.Enabled = True
        '
        'hotkeyHide
        '
        Me.hotkeyHide.Alt = False
        Me.hotkeyHide.Ctrl = False
        Me.hotkeyHide.Enabled = True
        Me.hotkeyHide.KeyCode = System.Windows.Forms.Keys.G
        Me.hotkeyHide.Shift = False
        Me.hotkeyHide.WindowsKey = True
        '
        'frmMagnifier
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.ControlBox = False
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMagnifier"
        Me.Opacity = 0.5
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.contextNotifyMenu.ResumeLayout(False)
        Me.contextOpacityMenu.ResumeLayout(False)
        Me.contextOpacityMenu.PerformLayout()
        Me.contextZoomMenu.ResumeLayout(False)
        Me.contextZoomMenu.PerformLayout()
        Me.contextRefreshMenu.ResumeLayout(False)
        Me.contextRefreshMenu.PerformLayout()
        Me.contextHotkeyMenu.ResumeLayout(False)
        Me.contextHotkeyMenu.PerformLayout()
        Me.contextSizeMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents notifyMenu As System.Windows.Forms.NotifyIcon
    Friend WithEvents contextNotifyMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tmrRepaint As System.Windows.Forms.Timer
    Friend WithEvents itmNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmGrayscale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmInvertColors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ZoomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HotkeyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents itmDetach As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmHide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmLockedCursorMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents hotkeyHide As ManagedWinapi.Hotkey
    Friend WithEvents SizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextZoomMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents itmZoom As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents contextRefreshMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents contextHotkeyMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents contextSizeMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents itmRefreshDelay As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents itmHotkey As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents itmSizeCustom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmSizeDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmSizeVertical As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmSizeHorizontal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpacityToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextOpacityMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents itmOpacity As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tmrCloseMenu As System.Windows.Forms.Timer

End Class
