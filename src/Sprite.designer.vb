<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Sprite
    Inherits System.Windows.Forms.PictureBox

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tmrMove = New System.Windows.Forms.Timer(Me.components)
        Me.SpriteMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.itemZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoom1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.zoom2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.itemSpeed = New System.Windows.Forms.ToolStripMenuItem()
        Me.speedLow = New System.Windows.Forms.ToolStripMenuItem()
        Me.speedNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.speedHigh = New System.Windows.Forms.ToolStripMenuItem()
        Me.speedInput = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.itemSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.itemRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpriteMenu.SuspendLayout()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrMove
        '
        Me.tmrMove.Interval = 250
        '
        'SpriteMenu
        '
        Me.SpriteMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itemZoom, Me.itemSpeed, Me.ToolStripSeparator1, Me.itemSettings, Me.ToolStripSeparator2, Me.itemRemove})
        Me.SpriteMenu.Name = "ContextMenuStrip"
        Me.SpriteMenu.Size = New System.Drawing.Size(132, 170)
        '
        'itemZoom
        '
        Me.itemZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.zoom1, Me.zoom2})
        Me.itemZoom.Name = "itemZoom"
        Me.itemZoom.Size = New System.Drawing.Size(131, 22)
        Me.itemZoom.Text = "拡大/縮小"
        '
        'zoom1
        '
        Me.zoom1.Name = "zoom1"
        Me.zoom1.Size = New System.Drawing.Size(100, 22)
        Me.zoom1.Text = "等倍"
        '
        'zoom2
        '
        Me.zoom2.Checked = True
        Me.zoom2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.zoom2.Name = "zoom2"
        Me.zoom2.Size = New System.Drawing.Size(100, 22)
        Me.zoom2.Text = "2倍"
        '
        'itemSpeed
        '
        Me.itemSpeed.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.speedLow, Me.speedNormal, Me.speedHigh, Me.speedInput})
        Me.itemSpeed.Name = "itemSpeed"
        Me.itemSpeed.Size = New System.Drawing.Size(131, 22)
        Me.itemSpeed.Text = "速さ"
        '
        'speedLow
        '
        Me.speedLow.Name = "speedLow"
        Me.speedLow.Size = New System.Drawing.Size(148, 22)
        Me.speedLow.Text = "遅い"
        '
        'speedNormal
        '
        Me.speedNormal.Name = "speedNormal"
        Me.speedNormal.Size = New System.Drawing.Size(148, 22)
        Me.speedNormal.Text = "普通"
        '
        'speedHigh
        '
        Me.speedHigh.Name = "speedHigh"
        Me.speedHigh.Size = New System.Drawing.Size(148, 22)
        Me.speedHigh.Text = "速い"
        '
        'speedInput
        '
        Me.speedInput.Name = "speedInput"
        Me.speedInput.Size = New System.Drawing.Size(148, 22)
        Me.speedInput.Text = "数値で指定..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(128, 6)
        '
        'itemSettings
        '
        Me.itemSettings.Name = "itemSettings"
        Me.itemSettings.Size = New System.Drawing.Size(131, 22)
        Me.itemSettings.Text = "設定(&O)..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(128, 6)
        '
        'itemRemove
        '
        Me.itemRemove.Name = "itemRemove"
        Me.itemRemove.Size = New System.Drawing.Size(131, 22)
        Me.itemRemove.Text = "削除"
        '
        'Sprite
        '
        Me.BackColor = System.Drawing.Color.Transparent
        Me.ContextMenuStrip = Me.SpriteMenu
        Me.SpriteMenu.ResumeLayout(False)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tmrMove As Timer
    Friend WithEvents SpriteMenu As ContextMenuStrip
    Friend WithEvents itemZoom As ToolStripMenuItem
    Friend WithEvents zoom1 As ToolStripMenuItem
    Friend WithEvents zoom2 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents itemSettings As ToolStripMenuItem
    Friend WithEvents itemSpeed As ToolStripMenuItem
    Friend WithEvents speedLow As ToolStripMenuItem
    Friend WithEvents speedNormal As ToolStripMenuItem
    Friend WithEvents speedHigh As ToolStripMenuItem
    Friend WithEvents speedInput As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents itemRemove As ToolStripMenuItem
End Class
