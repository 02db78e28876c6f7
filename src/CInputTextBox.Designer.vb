<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CInputTextBox
    Inherits System.Windows.Forms.TextBox

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        '이 호출은 Windows Form 디자이너에 필요합니다.
        Call InitializeComponent()
    End Sub

    'UserControl에서 구성 요소 목록을 정리하는 데 사용됩니다.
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

    'Windows Form 디자이너에 필요합니다.
    'Windows Form 디자이너를 사용하여 수정할 수 있습니다.  
    'Windows Form 디자이너를 사용하여 수정하십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'CInputTextBox
        '
        Me.ResumeLayout(False)

    End Sub

End Class
