Namespace VisUserInterfaceForm
Partial Class CInputTextBox
    Inherits System.Windows.Forms.TextBox

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '디자이너를 사용하여 수정할 수 있습니다.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'CInputTextBox
        '
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
