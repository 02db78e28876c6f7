<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCBottom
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
        Me.panFooter = New System.Windows.Forms.Panel
        Me.lsvError = New System.Windows.Forms.ListView
        Me.panFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'panFooter
        '
        Me.panFooter.AutoScroll = True
        Me.panFooter.BackColor = System.Drawing.Color.White
        Me.panFooter.Controls.Add(Me.lsvError)
        Me.panFooter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panFooter.Location = New System.Drawing.Point(0, 0)
        Me.panFooter.Name = "panFooter"
        Me.panFooter.Size = New System.Drawing.Size(851, 94)
        Me.panFooter.TabIndex = 2
        '
        'lsvError
        '
        Me.lsvError.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvError.FullRowSelect = True
        Me.lsvError.GridLines = True
        Me.lsvError.HideSelection = False
        Me.lsvError.Location = New System.Drawing.Point(0, 0)
        Me.lsvError.Margin = New System.Windows.Forms.Padding(0)
        Me.lsvError.Name = "lsvError"
        Me.lsvError.ShowItemToolTips = True
        Me.lsvError.Size = New System.Drawing.Size(851, 94)
        Me.lsvError.TabIndex = 0
        Me.lsvError.UseCompatibleStateImageBehavior = False
        Me.lsvError.View = System.Windows.Forms.View.Details
        '
        'UCBottom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.panFooter)
        Me.Name = "UCBottom"
        Me.Size = New System.Drawing.Size(851, 94)
        Me.panFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panFooter As System.Windows.Forms.Panel
    Public WithEvents lsvError As System.Windows.Forms.ListView

End Class
