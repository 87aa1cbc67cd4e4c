Public Class frmDatabaseConnectionLost
    Public Sub New(ByVal strText As String)
        InitializeComponent()
        ' The buttons carry DialogResult Yes and No, so ShowDialog returns the choice.
        lblMessage.Text = strText
    End Sub
End Class
