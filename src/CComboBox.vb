''' <summary>
''' A ComboBox with a remembered selection: Commit(Yes) stores SelectedIndex, any other result
''' restores it, and a double-click shows the control's Name in a message box.
''' </summary>
Public Class CComboBox
    Inherits System.Windows.Forms.ComboBox

    Private _DialogResult As System.Windows.Forms.DialogResult

    Private preIndex As Integer

    Public Sub New()

    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedIndexChanged(e)
    End Sub

    ''' <summary>
    ''' Until the first Yes, preIndex is 0, so a rollback selects the first item.
    ''' </summary>
    Public Sub Commit(ByVal result As System.Windows.Forms.DialogResult)
        If result = Windows.Forms.DialogResult.Yes Then
            preIndex = SelectedIndex
        Else
            SelectedIndex = preIndex
        End If
    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.ResumeLayout(False)

    End Sub

    Private Sub CComboBox_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
        MessageBox.Show(Name)
    End Sub
End Class
