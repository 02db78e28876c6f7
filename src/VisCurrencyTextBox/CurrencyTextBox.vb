Namespace Global.VisCurrencyTextBox
''' <summary>
''' Amount box: takes digits and one decimal point, shows thousands separators and lets no more
''' than AmountLength integer digits be typed (no limit when 0 or less).
''' </summary>
Public Class CurrencyTextBox
    Inherits System.Windows.Forms.TextBox

    Public Property AmountLength As Integer

    Public Sub New()
        TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    End Sub

    ''' <summary>
    ''' The amount without separators, e.g. "1234.5" for "1,234.5".
    ''' </summary>
    Public Function GetCurrencyData() As String
        Return Text.Replace(",", "")
    End Function

    ''' <summary>
    ''' Takes control keys, digits and a first decimal point; a digit that would make the integer
    ''' part longer than AmountLength is refused.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim point As Integer = Text.IndexOf("."c)
        If Not (Char.IsControl(e.KeyChar) Or Char.IsDigit(e.KeyChar) Or (e.KeyChar = "."c And point < 0)) Then
            e.Handled = True
        ElseIf Char.IsDigit(e.KeyChar) And AmountLength > 0 And SelectionLength = 0 And (point < 0 Or SelectionStart <= point) Then
            e.Handled = GetCurrencyData().Split("."c)(0).Length >= AmountLength
        End If
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        Dim amount As String = System.Text.RegularExpressions.Regex.Replace(Text, "[^0-9.]", "")
        Dim point As Integer = amount.IndexOf("."c)
        Dim integral As String = If(point < 0, amount, amount.Substring(0, point)).TrimStart("0"c)
        Dim fraction As String = If(point < 0, "", "." & amount.Substring(point + 1).Replace(".", ""))
        If integral.Length = 0 And amount.Length > 0 Then integral = "0"
        For i As Integer = integral.Length - 3 To 1 Step -3
            integral = integral.Insert(i, ",")
        Next
        Dim formatted As String = integral & fraction
        If formatted <> Text Then
            Dim fromEnd As Integer = Text.Length - SelectionStart
            Text = formatted
            SelectionStart = Math.Max(0, formatted.Length - fromEnd)
            Return
        End If
        MyBase.OnTextChanged(e)
    End Sub
End Class
End Namespace
