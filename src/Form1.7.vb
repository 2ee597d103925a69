Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' PLACEHOLDER: replaced by the processing issue.
    Private Sub processing()
    End Sub

End Class
