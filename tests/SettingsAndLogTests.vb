Imports OrderPickingManager

''' <summary>
''' Tests that change the global settings or the config file save them first and write them back in
''' Finally, so later tests see the original values.
''' </summary>
Public Class SettingsAndLogTests

    <Fact>
    Public Sub LogViewerShowsWhatWriteToLogFileWrote()
        ' A GUID makes the message unique, so finding it in the viewer shows that it came from
        ' this call and not from an earlier entry.
        Dim message As String = "log line " & Guid.NewGuid.ToString
        clsUtility.WriteToLogFile("SettingsAndLogTests", message)

        Using form As New frmLog
            form.Show()
            ' The viewer shows each entry as the source, a comma and the message, the same form
            ' that the SQL error test searches for.
            Assert.Contains("SettingsAndLogTests, " & message, form.txtLog.Text)
        End Using
    End Sub

    <Fact>
    Public Sub QuickbookFileMenuStoresTheChosenCompanyFile()
        Dim before As String = mdlStartUp.gStrQBFile
        ' The whole config text is saved first and written back in Finally, together with the
        ' global path, so the chosen file does not carry over into later tests.
        Dim saved As String = File.ReadAllText(clsAppconfigSettings.getConfigFilePath())
        Dim chosen As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Other Company.qbw")
        ' The chosen file has to exist, so an empty one is written here and deleted in Finally.
        File.WriteAllText(chosen, "")
        ' Mono's file dialog is a form: type the file name and press its Open button.
        Dim choose As Action(Of Form) = Sub(f)
                                            If f.Text <> "Open" Then Return
                                            ' The editable combo box is the dialog's file-name
                                            ' field; setting its text and clicking the
                                            ' AcceptButton chooses the file.
                                            f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = chosen
                                            CType(f.AcceptButton, Button).PerformClick()
                                        End Sub
        Try
            Using menu As New frmMainMenu, answer As Timer = TestSupport.AnswerForms(choose)
                menu.QuickBookFileToolStripMenuItem.PerformClick()
            End Using

            ' Choosing the file updates both the global path and the QuickBookFilePath key in the
            ' config file.
            Assert.Equal(chosen, mdlStartUp.gStrQBFile)
            Assert.Contains("<add key=""QuickBookFilePath"" value=""" & chosen & """", File.ReadAllText(clsAppconfigSettings.getConfigFilePath()))
        Finally
            mdlStartUp.gStrQBFile = before
            File.WriteAllText(clsAppconfigSettings.getConfigFilePath(), saved)
            File.Delete(chosen)
        End Try
    End Sub

    <Fact>
    Public Sub RestartScreenCountsDownAndCancelStopsIt()
        Using form As New frmRestartScreen
            form.Show()
            ' Pumps the message loop so that the form's countdown can advance; the five-second
            ' deadline keeps a stalled countdown from hanging the test.
            Dim deadline As Date = Now.AddSeconds(5)
            Try
                Do While form.ProgressBar1.Value < 10 AndAlso Now < deadline
                    Application.DoEvents()
                    Threading.Thread.Sleep(10)
                Loop
                ' When the bar reaches 10, the label reports 9 seconds left.
                Assert.Equal("Program will restart in 9 seconds", form.lblmsg.Text)
            Finally
                ' Cancel comes before the countdown's end, so no test restarts the runner.
                form.btnCancel.PerformClick()
            End Try
            ' The bar's value at the moment of Cancel is kept; after 300 ms and one message pump
            ' it must be unchanged and the form hidden, which shows that the countdown stopped.
            Dim stopped As Integer = form.ProgressBar1.Value
            Threading.Thread.Sleep(300)
            Application.DoEvents()

            Assert.False(form.Visible)
            Assert.Equal(stopped, form.ProgressBar1.Value)
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseSettingsSaveStoresTheConnectionStringAndClosesWithYes()
        Dim before As String = mdlStartUp.gConnectionString
        Try
            Using form As New frmDatabaseConnection
                form.Show()
                ' The server uses the host,port form of a SQL Server data source.
                form.cmbServerNames.Text = "localhost,14330"
                form.cmbDatabaseNames.Text = "OrderPicking"
                form.txtLogin.Text = "opm"
                form.txtPassword.Text = "NewPassword"
                ' Save is expected to write a connection string built from the four fields to the
                ' config and to end the dialog with DialogResult.Yes.
                form.btnSave.PerformClick()

                Assert.Equal(DialogResult.Yes, form.DialogResult)
            End Using
            Assert.Contains("Initial Catalog=OrderPicking;Persist Security Info=True;User ID=opm;Password=NewPassword", File.ReadAllText(clsAppconfigSettings.getConfigFilePath()))
        Finally
            ' Both the global string and its config entry are put back, since Save replaced the
            ' stored one with the new password.
            mdlStartUp.gConnectionString = before
            clsAppconfigSettings.WriteSetting("ConnectionString", before)
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseSettingsReadsTheSavedConnectionAndListsTheChosenServersDatabases()
        Dim before As String = mdlStartUp.gConnectionString
        Try
            ' A password holding "=" comes back whole.
            mdlStartUp.gConnectionString = before.Replace("Password=OrderPicking1", "Password=Order=Picking1")
            Using form As New frmDatabaseConnection
                form.Show()
                ' The whole value, inner "=" included, reaches the password box.
                Assert.Equal("Order=Picking1", form.txtPassword.Text)

                ' Choosing another server lists that server's databases alone.
                form.cmbServerNames.Items.AddRange({"localhost,14330", "127.0.0.1,14330"})
                ' Two selections in a row force a reload; both entries name the same local server,
                ' so a single OrderPicking entry shows that the list was replaced rather than
                ' appended to.
                form.cmbServerNames.SelectedIndex = form.cmbServerNames.Items.Count - 2
                form.cmbServerNames.SelectedIndex = form.cmbServerNames.Items.Count - 1
                Assert.Equal({"OrderPicking"}, form.cmbDatabaseNames.Items.Cast(Of Object).Select(Function(i) i.ToString))
            End Using

            ' A saved string without a login still lists the servers.
            mdlStartUp.gConnectionString = "Data Source=localhost,14330;Initial Catalog=OrderPicking;Integrated Security=True"
            Using form As New frmDatabaseConnection
                form.Show()
                Assert.NotEmpty(form.cmbServerNames.Items)
            End Using
        Finally
            mdlStartUp.gConnectionString = before
        End Try
    End Sub

    <Fact>
    Public Sub GridNavigationShowsThePositionAndDisablesButtonsAtTheEnds()
        ' A one-table DataSet with three orders is enough to drive the navigation bar.
        Dim data As New DataSet
        data.Tables.Add("SalesOrder").Columns.Add("SalesOrderNo")
        For Each number As String In {"1001", "1002", "1003"}
            data.Tables(0).Rows.Add(number)
        Next

        Using form As New Form
            Dim grid As New Infragistics.Win.UltraWinGrid.UltraGrid
            Dim navigation As New ucGridNavigation
            form.Controls.Add(grid)
            form.Controls.Add(navigation)
            form.Show()
            ' The grid gets its data before MyGrid is set, and the bar then shows "1 of 3" with
            ' the first row active.
            grid.DataSource = data
            navigation.MyGrid = grid

            Assert.Equal("1 of 3", navigation.txtGridLocation.Text)
            ' On the first row Previous is disabled and Next enabled; on the last row Next is
            ' disabled and Start enabled.
            Assert.False(navigation.btnGridPrevious.Enabled)
            Assert.True(navigation.btnGridNext.Enabled)

            ' Final Record moves the grid's active row to the last row.
            navigation.btnGridFinalRecord.PerformClick()
            Assert.Equal("3 of 3", navigation.txtGridLocation.Text)
            Assert.Equal("1003", grid.ActiveRow.Cells("SalesOrderNo").Value)
            Assert.False(navigation.btnGridNext.Enabled)
            Assert.True(navigation.btnGridStart.Enabled)

            ' Previous moves from the third row to the second, and a bar built later with the same
            ' grid starts from that position.
            navigation.btnGridPrevious.PerformClick()
            Assert.Equal("2 of 3", navigation.txtGridLocation.Text)

            ' A bar made with its grid shows the position at once.
            Using made As New ucGridNavigation(grid)
                Assert.Equal("2 of 3", made.txtGridLocation.Text)
            End Using
        End Using
    End Sub

End Class
