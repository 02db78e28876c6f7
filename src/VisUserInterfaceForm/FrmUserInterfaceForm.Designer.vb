Namespace VisUserInterfaceForm
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserInterfaceForm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btnSave = New System.Windows.Forms.ToolStripButton
        Me.btnErrorCheck = New System.Windows.Forms.ToolStripButton
        Me.btnOpen = New System.Windows.Forms.ToolStripButton
        Me.btnPreview = New System.Windows.Forms.ToolStripButton
        Me.btnPrint = New System.Windows.Forms.ToolStripButton
        Me.btnClose = New System.Windows.Forms.ToolStripButton
        Me.btnClear = New System.Windows.Forms.ToolStripButton
        Me.PanelContents = New System.Windows.Forms.Panel
        Me.UCTop1 = New FENVELIX.UCTop
        Me.UCBottom1 = New FENVELIX.UCBottom
        Me.ToolStrip1.SuspendLayout()
        Me.PanelContents.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSave, Me.btnErrorCheck, Me.btnOpen, Me.btnPreview, Me.btnPrint, Me.btnClose, Me.btnClear})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Text = "저장"
        Me.btnErrorCheck.Name = "btnErrorCheck"
        Me.btnErrorCheck.Text = "오류검사"
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Text = "열기"
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Text = "미리보기"
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Text = "인쇄"
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Text = "닫기"
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Text = "초기화"
        '
        'PanelContents
        '
        Me.PanelContents.AutoScroll = True
        Me.PanelContents.BackColor = System.Drawing.Color.White
        Me.PanelContents.Controls.Add(Me.UCTop1)
        Me.PanelContents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelContents.Name = "PanelContents"
        Me.PanelContents.TabIndex = 0
        '
        'UCTop1
        '
        Me.UCTop1.Name = "UCTop1"
        Me.UCTop1.Size = New System.Drawing.Size(720, 60)
        Me.UCTop1.TabStop = False
        '
        'UCBottom1
        '
        Me.UCBottom1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UCBottom1.Name = "UCBottom1"
        Me.UCBottom1.Size = New System.Drawing.Size(760, 110)
        Me.UCBottom1.TabIndex = 1
        '
        'frmUserInterfaceForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(760, 600)
        Me.Controls.Add(Me.PanelContents)
        Me.Controls.Add(Me.UCBottom1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frmUserInterfaceForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.PanelContents.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnErrorCheck As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelContents As System.Windows.Forms.Panel
    Friend WithEvents UCTop1 As FENVELIX.UCTop
    Public WithEvents UCBottom1 As FENVELIX.UCBottom

End Class
End Namespace
