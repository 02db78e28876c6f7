<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucExternalPayGuaranteeIssue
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblApplicant = New System.Windows.Forms.Label
        Me.txtApplicant = New FENVELIX.VisUserInterfaceForm.CInputTextBox
        Me.lblGuaranteeText = New System.Windows.Forms.Label
        Me.txtGuaranteeText = New FENVELIX.VisUserInterfaceForm.CInputTextBox
        Me.lblAmount = New System.Windows.Forms.Label
        Me.txtAmount = New VisCurrencyTextBox.CurrencyTextBox
        Me.lblExpiryDate = New System.Windows.Forms.Label
        Me.dtpExpiryDate = New System.Windows.Forms.DateTimePicker
        Me.lblCountry = New System.Windows.Forms.Label
        Me.cboCountry = New FENVELIX.CComboBox
        Me.chkPartialDrawing = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblApplicant
        '
        Me.lblApplicant.Location = New System.Drawing.Point(20, 23)
        Me.lblApplicant.Name = "lblApplicant"
        Me.lblApplicant.Size = New System.Drawing.Size(110, 20)
        Me.lblApplicant.Text = "신청인"
        '
        'txtApplicant
        '
        Me.txtApplicant.Location = New System.Drawing.Point(140, 20)
        Me.txtApplicant.Mode = FENVELIX.VisUserInterfaceForm.CInputType.InputMode.EnglishNumber
        Me.txtApplicant.Name = "txtApplicant"
        Me.txtApplicant.Size = New System.Drawing.Size(300, 21)
        Me.txtApplicant.TabIndex = 0
        '
        'lblGuaranteeText
        '
        Me.lblGuaranteeText.Location = New System.Drawing.Point(20, 53)
        Me.lblGuaranteeText.Name = "lblGuaranteeText"
        Me.lblGuaranteeText.Size = New System.Drawing.Size(110, 20)
        Me.lblGuaranteeText.Text = "보증내용"
        '
        'txtGuaranteeText
        '
        Me.txtGuaranteeText.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 9.0!)
        Me.txtGuaranteeText.Location = New System.Drawing.Point(140, 50)
        Me.txtGuaranteeText.Mode = FENVELIX.VisUserInterfaceForm.CInputType.InputMode.EnglishNumber
        Me.txtGuaranteeText.UseTransferInputMode = True
        Me.txtGuaranteeText.MaxInputLine = 5
        Me.txtGuaranteeText.Name = "txtGuaranteeText"
        Me.txtGuaranteeText.Size = New System.Drawing.Size(300, 80)
        Me.txtGuaranteeText.TabIndex = 1
        '
        'lblAmount
        '
        Me.lblAmount.Location = New System.Drawing.Point(20, 143)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.Size = New System.Drawing.Size(110, 20)
        Me.lblAmount.Text = "보증금액"
        '
        'txtAmount
        '
        Me.txtAmount.Location = New System.Drawing.Point(140, 140)
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.Size = New System.Drawing.Size(200, 21)
        Me.txtAmount.TabIndex = 2
        '
        'lblExpiryDate
        '
        Me.lblExpiryDate.Location = New System.Drawing.Point(20, 173)
        Me.lblExpiryDate.Name = "lblExpiryDate"
        Me.lblExpiryDate.Size = New System.Drawing.Size(110, 20)
        Me.lblExpiryDate.Text = "유효기일"
        '
        'dtpExpiryDate
        '
        Me.dtpExpiryDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpExpiryDate.Location = New System.Drawing.Point(140, 170)
        Me.dtpExpiryDate.Name = "dtpExpiryDate"
        Me.dtpExpiryDate.ShowCheckBox = True
        Me.dtpExpiryDate.Size = New System.Drawing.Size(200, 21)
        Me.dtpExpiryDate.TabIndex = 3
        '
        'lblCountry
        '
        Me.lblCountry.Location = New System.Drawing.Point(20, 203)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(110, 20)
        Me.lblCountry.Text = "수익자 국가"
        '
        'cboCountry
        '
        Me.cboCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCountry.Location = New System.Drawing.Point(140, 200)
        Me.cboCountry.Name = "cboCountry"
        Me.cboCountry.Size = New System.Drawing.Size(200, 21)
        Me.cboCountry.TabIndex = 4
        '
        'chkPartialDrawing
        '
        Me.chkPartialDrawing.Location = New System.Drawing.Point(140, 230)
        Me.chkPartialDrawing.Name = "chkPartialDrawing"
        Me.chkPartialDrawing.Size = New System.Drawing.Size(200, 21)
        Me.chkPartialDrawing.TabIndex = 5
        Me.chkPartialDrawing.Text = "분할청구 허용"
        '
        'ucExternalPayGuaranteeIssue
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblApplicant)
        Me.Controls.Add(Me.txtApplicant)
        Me.Controls.Add(Me.lblGuaranteeText)
        Me.Controls.Add(Me.txtGuaranteeText)
        Me.Controls.Add(Me.lblAmount)
        Me.Controls.Add(Me.txtAmount)
        Me.Controls.Add(Me.lblExpiryDate)
        Me.Controls.Add(Me.dtpExpiryDate)
        Me.Controls.Add(Me.lblCountry)
        Me.Controls.Add(Me.cboCountry)
        Me.Controls.Add(Me.chkPartialDrawing)
        Me.Name = "ucExternalPayGuaranteeIssue"
        Me.Size = New System.Drawing.Size(720, 270)
        Me.Text = "대외지급보증서 발행 신청"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblApplicant As System.Windows.Forms.Label
    Friend WithEvents txtApplicant As FENVELIX.VisUserInterfaceForm.CInputTextBox
    Friend WithEvents lblGuaranteeText As System.Windows.Forms.Label
    Friend WithEvents txtGuaranteeText As FENVELIX.VisUserInterfaceForm.CInputTextBox
    Friend WithEvents lblAmount As System.Windows.Forms.Label
    Friend WithEvents txtAmount As VisCurrencyTextBox.CurrencyTextBox
    Friend WithEvents lblExpiryDate As System.Windows.Forms.Label
    Friend WithEvents dtpExpiryDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblCountry As System.Windows.Forms.Label
    Friend WithEvents cboCountry As FENVELIX.CComboBox
    Friend WithEvents chkPartialDrawing As System.Windows.Forms.CheckBox

End Class
