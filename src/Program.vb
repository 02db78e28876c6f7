''' <summary>
''' Enables visual styles, then runs the main form hosting ucExternalPayGuaranteeIssue until it
''' closes.
''' </summary>
Module Program
    <STAThread()> _
    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New VisUserInterfaceForm.frmUserInterfaceForm(New ucExternalPayGuaranteeIssue))
    End Sub
End Module
