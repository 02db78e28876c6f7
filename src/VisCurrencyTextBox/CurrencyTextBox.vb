Namespace Global.VisCurrencyTextBox
''' <summary>
''' Amount box: takes digits and one decimal point, shows thousands separators and keeps at most
''' AmountLength integer digits (no limit when 0 or less).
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

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Not (Char.IsControl(e.KeyChar) Or Char.IsDigit(e.KeyChar) Or (e.KeyChar = "."c And Not Text.Contains("."))) Then
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        Dim amount As String = System.Text.RegularExpressions.Regex.Replace(Text, "[^0-9.]", "")
        Dim point As Integer = amount.IndexOf("."c)
        Dim integral As String = If(point < 0, amount, amount.Substring(0, point)).TrimStart("0"c)
        Dim fraction As String = If(point < 0, "", "." & amount.Substring(point + 1).Replace(".", ""))
        If AmountLength > 0 And integral.Length > AmountLength Then integral = integral.Substring(0, AmountLength)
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
