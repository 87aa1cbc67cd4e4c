''' <summary>
''' Shows the result string passed to the constructor in a small window near the bottom-right of the
''' primary screen, with buttons to close it or open frmLog modally.
''' </summary>
Public Class frmResult
    Private m_strResult As String = ""
    Public Sub New(ByVal strResult As String)
        InitializeComponent()
        m_strResult = strResult
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub frmResult_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim x As Integer
        Dim y As Integer
        ' The form's top-left corner sits 340 pixels left of and 139 pixels above the working
        ' area's bottom-right corner.
        x = Screen.PrimaryScreen.WorkingArea.Right - 340
        y = Screen.PrimaryScreen.WorkingArea.Bottom - 139
        Me.Location = New Point(x, y)
        lblResult.Text = m_strResult
    End Sub

    Private Sub btnLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLog.Click
        Dim objLog As New frmLog
        objLog.ShowDialog()
        objLog.Dispose()
    End Sub
End Class
