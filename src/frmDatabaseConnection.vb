''' <summary>
''' Dialog for choosing the SQL Server connection the program uses. On load it fills the server,
''' database, login and password fields from the global gConnectionString when that is set, then
''' lists the SQL Servers found on the network. Picking a server lists its user databases. Test
''' builds a SQL-authentication connection string from the four fields and only reports whether it
''' opens. Save builds the same string, writes it as the "ConnectionString" setting, copies it into
''' gConnectionString, backs up the config and closes the dialog with Yes, while Exit closes it with
''' No.
''' </summary>
Public Class frmDatabaseConnection

    ''' <summary>
    ''' Created once with the form, so filter and folder settings made by Browse carry over between
    ''' clicks.
    ''' </summary>
    Private WithEvents brsFile As New System.Windows.Forms.OpenFileDialog

    Dim blnIsConnectionOk As Boolean
    Property IsConnectionOk() As Boolean
        Get
            Return blnIsConnectionOk
        End Get
        Set(ByVal value As Boolean)
            blnIsConnectionOk = value
        End Set
    End Property
    ''' <summary>
    ''' Assigned only by the one-argument constructor; with the parameterless one it stays "".
    ''' </summary>
    Private m_SoftwareVersion As String = ""

    ''' <summary>
    ''' InitializeComponent must run first, since the load handler and the other handlers use the
    ''' controls it creates.
    ''' </summary>
    Public Sub New(ByVal SWVer As String)
        InitializeComponent()
        Me.m_SoftwareVersion = SWVer
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Prefill and server listing share one outer handler, so an error while parsing the saved
    ''' string also skips the server listing and shows a single message.
    ''' </summary>
    Private Sub frmDatabaseConnection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strValue1 As String
        Dim pconfig As String()
        Dim dbaseConfig As String()
        Dim sConfigString As String = ""
        Dim strDbase As String = ""
        Dim sUserConfig As String = ""
        Dim strPassword As String = ""

        Try

            If gConnectionString IsNot Nothing Then
                Dim arrConfig As String()
                Dim UserVal As String()
                Dim PasswordVal As String()

                strValue1 = gConnectionString
                pconfig = Split(strValue1, ";")

                ' Keys are found by substring. Each part is then split at its first "=" and the rest
                ' is kept, so a value that itself holds ";" comes back cut short.
                For i As Integer = 0 To pconfig.Length - 1
                    ' A part matching none of the four keys, such as "Persist Security Info=True"
                    ' from a string built by Save, is ignored. If a key appears twice, the later
                    ' part wins.
                    If InStr(pconfig(i), "Data Source") > 0 Then
                        sConfigString = pconfig(i)
                    ElseIf InStr(pconfig(i), "Initial Catalog") > 0 Then
                        strDbase = pconfig(i)
                    ElseIf InStr(pconfig(i), "User ID") > 0 Then
                        sUserConfig = pconfig(i)
                    ElseIf InStr(pconfig(i), "Password") > 0 Then
                        strPassword = pconfig(i)
                    End If
                Next

                ' If one of the four keys is absent, its part stays empty and Split returns a
                ' single empty element, so its field stays empty.
                arrConfig = Split(sConfigString, "=", 2)
                dbaseConfig = Split(strDbase, "=", 2)
                UserVal = Split(sUserConfig, "=", 2)
                PasswordVal = Split(strPassword, "=", 2)
                ' UBound takes the last element of each split. For "Data Source=srv" that is
                ' "srv", and a password "Password=a=b" gives "a=b" because the split stops after
                ' the first "=".
                cmbServerNames.Text = arrConfig(UBound(arrConfig))
                cmbDatabaseNames.Text = dbaseConfig(UBound(dbaseConfig))
                txtLogin.Text = UserVal(UBound(UserVal))
                txtPassword.Text = PasswordVal(UBound(PasswordVal))
            End If

            ' Passing False searches the network rather than the local machine only. The call runs
            ' on the UI thread, so the form appears only after it returns.
            Dim dtSources As DataTable = Microsoft.SqlServer.Management.Smo.SmoApplication.EnumAvailableSqlServers(False)
            For Each row As DataRow In dtSources.Rows
                ' A row that throws is skipped, so one bad row does not stop the rest from being
                ' listed.
                Try
                    ' In this table column 0 holds the full server\instance name, column 1 the
                    ' host and column 2 the instance name. An empty instance name means the host
                    ' name alone is enough.
                    If row(2).ToString = "" Then 'Default instance
                        cmbServerNames.Items.Add(row(1))
                    Else 'Named instance
                        cmbServerNames.Items.Add(row(0).ToString)
                    End If
                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception
            Debug.Write(ex.Message)
            MessageBox.Show("frmDatabaseConnection (frmDatabaseConnection_Load) - " + ex.Message)
        End Try

    End Sub

    Private Sub cmbServerNames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbServerNames.SelectedIndexChanged
        ' Databases are listed with Windows authentication, not the login typed below, and the
        ' attempt gives up after 10 seconds. The list is emptied first, so it holds only the chosen
        ' server's databases, and stays empty when the connection fails.
        Dim aSqlServer As New SQLDMO.SQLServer
        Dim aDatabase As SQLDMO.Database
        Try
            cmbDatabaseNames.Items.Clear()
            aSqlServer.LoginTimeout = 10
            aSqlServer.LoginSecure = True
            ' The name is taken from Text, so it is whatever the combo shows after the selection
            ' changes.
            aSqlServer.Connect(cmbServerNames.Text)
            For Each aDatabase In aSqlServer.Databases
                ' System databases such as master are left out of the list.
                If (aDatabase.SystemObject = False) Then
                    cmbDatabaseNames.Items.Add(aDatabase.Name)
                End If
            Next
            aSqlServer.DisConnect()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each missing field shows a message and uses Exit Try, which skips the rest of the block.
    ''' DialogResult then stays unset and the dialog stays open.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim SqlconString As String
        Dim initialCatalogVal As String
        Dim PasswordVal As String
        Dim UserVal As String
        Dim ServerVal As String

        Try

            If String.IsNullOrEmpty(cmbServerNames.Text) Then
                MessageBox.Show("You have not select a SQL server.", "Server Name", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            If String.IsNullOrEmpty(cmbDatabaseNames.Text) Then
                MessageBox.Show("You have not select a Database.", "Database Name", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            If String.IsNullOrEmpty(txtLogin.Text) Then
                MessageBox.Show("You have not enter a login name.", "Login Name", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            If String.IsNullOrEmpty(txtPassword.Text) Then
                MessageBox.Show("You have not enter a password name.", "Password", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            ServerVal = cmbServerNames.Text
            initialCatalogVal = cmbDatabaseNames.Text
            UserVal = txtLogin.Text
            PasswordVal = txtPassword.Text

            ' For server "srv", database "db", login "u" and password "p" this yields "Data
            ' Source=srv;Initial Catalog=db;Persist Security Info=True;User ID=u;Password=p",
            ' which the load handler can read back.
            SqlconString = "Data Source=" + ServerVal + ";" + "Initial Catalog=" + initialCatalogVal + ";" + "Persist Security Info=True;" + "User ID=" + UserVal + ";" + "Password=" + PasswordVal

            ' The global changes only once the setting is written. If WriteSetting or BackUpConfig
            ' throws, the form stays open.
            clsAppconfigSettings.WriteSetting("ConnectionString", SqlconString)

            gConnectionString = SqlconString

            ' By the time this runs, the setting and gConnectionString are already updated, so a
            ' failure here does not undo them.
            clsUtility.BackUpConfig(gApplicationFolderName)

            ' Setting DialogResult on a modal form closes it. Yes tells the caller the string was
            ' saved.
            Me.DialogResult = DialogResult.Yes
        Catch ex As Exception
            MessageBox.Show("frmDatabaseConnection (btnSave_Click) - " + ex.Message)
        End Try
    End Sub

    Private Sub chkShowText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowText.Click
        ' Checked already holds its new state when Click is raised. Checked shows the password as
        ' typed, and unchecked masks it with "*".
        If chkShowText.Checked Then
            txtPassword.PasswordChar = ""
        Else
            txtPassword.PasswordChar = "*"
        End If
    End Sub

    ''' <summary>
    ''' Opens a file dialog in the folder of the config file. Any error is swallowed without a
    ''' message.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim pConfig As String()
        Dim sConfigString As String
        Try
            sConfigString = clsAppconfigSettings.getConfigFilePath()
            pConfig = Split(sConfigString, "\")
            sConfigString = ""
            ' Every segment but the last is rejoined. For "C:\App\bin\app.exe.config" the folder
            ' becomes "C:\App\bin". A path without "\" gives an empty folder.
            For i As Integer = 0 To pConfig.Length - 2
                If String.IsNullOrEmpty(sConfigString) Then
                    sConfigString = pConfig(i)
                Else
                    sConfigString = sConfigString + "\" + pConfig(i)
                End If
            Next
            brsFile.InitialDirectory = sConfigString
            brsFile.Filter = "config files (*.config)|*.config|All files (*.*)|*.*"
            brsFile.FilterIndex = 1
            brsFile.RestoreDirectory = True
            brsFile.ShowDialog()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnExitProgram_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExitProgram.Click
        ' Closes the dialog with No, so a caller can tell it apart from Save's Yes.
        Me.DialogResult = DialogResult.No
    End Sub

    ''' <summary>
    ''' Reads the whole file as one string, using StreamReader's default encoding detection.
    ''' </summary>
    Public Function GetFileContents(ByVal strFullPath As String) As String

        Dim strContents As String
        Dim objReader As IO.StreamReader

        Try
            objReader = New IO.StreamReader(strFullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()

            Return strContents

        Catch ex As Exception
            ' A file that cannot be read is the caller's error, not contents.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' StringBuilder.Replace changes every occurrence, so "a;OLD;b" with "OLD" → "NEW" gives
    ''' "a;NEW;b". An empty old string makes Replace throw ArgumentException.
    ''' </summary>
    Private Function ParseContents(ByVal strContents As String, _
        ByVal strOldConnectionString As String, _
        ByVal strNewConnectionString As String) As String

        Dim sSearch As New System.Text.StringBuilder(strContents)
        Dim sReplace As New System.Text.StringBuilder
        sReplace.Append(strNewConnectionString.ToString)
        sSearch.Replace(strOldConnectionString, sReplace.ToString)

        Return sSearch.ToString

    End Function

    ''' <summary>
    ''' Runs the same checks and builds the same string as Save but stores nothing. Because the
    ''' checks sit outside any Try, they leave with Exit Sub.
    ''' </summary>
    Private Sub btnTestConnection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTestConnection.Click

        Dim SqlCon As New SqlClient.SqlConnection
        Dim SqlconString As String
        Dim initialCatalogVal As String
        Dim PasswordVal As String
        Dim UserVal As String
        Dim ServerVal As String

        If String.IsNullOrEmpty(cmbServerNames.Text) Then
            MessageBox.Show("You have not select/enter a SQL server.", "Server Name", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If String.IsNullOrEmpty(cmbDatabaseNames.Text) Then
            MessageBox.Show("You have not select/enter a Database.", "Database Name", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If String.IsNullOrEmpty(txtLogin.Text) Then
            MessageBox.Show("You have not enter a login name.", "Login Name", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If String.IsNullOrEmpty(txtPassword.Text) Then
            MessageBox.Show("You have not enter a password name.", "Password", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ServerVal = cmbServerNames.Text
        initialCatalogVal = cmbDatabaseNames.Text
        UserVal = txtLogin.Text
        PasswordVal = txtPassword.Text

        SqlconString = "Data Source=" + ServerVal + ";" + "Initial Catalog=" + initialCatalogVal + ";" + "Persist Security Info=True;" + "User ID=" + UserVal + ";" + "Password=" + PasswordVal

        Try
            ' This replaces the connection created at declaration. If the string is malformed, the
            ' constructor throws, SqlCon keeps that first unopened connection, and Close on it
            ' does no harm.
            SqlCon = New SqlClient.SqlConnection(SqlconString)
            SqlCon.Open()
            MsgBox("Connection Successful")
        Catch ex As Exception
            MsgBox("Connection Failure")
        Finally
            ' Finally closes the connection on both success and failure, so the test never leaves
            ' it open.
            If (Not SqlCon Is Nothing) Then
                SqlCon.Close()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Repeats the load-time server search on demand. The wait cursor is reset on both the normal
    ''' and the error path.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            ' The list is emptied first, so each click lists every server once.
            cmbServerNames.Items.Clear()
            Dim dtSources As DataTable = Microsoft.SqlServer.Management.Smo.SmoApplication.EnumAvailableSqlServers(False)
            For Each row As DataRow In dtSources.Rows
                Try
                    If row(2).ToString = "" Then 'Default instance
                        cmbServerNames.Items.Add(row(1))
                    Else 'Named instance
                        cmbServerNames.Items.Add(row(0).ToString)
                    End If
                Catch ex As Exception
                End Try
            Next
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show("frmDatabaseConnection (btnRefresh_Click) - " + ex.Message)
        End Try

    End Sub

End Class
