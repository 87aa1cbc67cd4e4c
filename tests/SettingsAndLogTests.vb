Imports System.Configuration
Imports OrderPickingManager

Public Class SettingsAndLogTests

    <Fact>
    Public Sub LogViewerShowsWhatWriteToLogFileWrote()
        Dim message As String = "log line " & Guid.NewGuid.ToString
        clsUtility.WriteToLogFile("SettingsAndLogTests", message)

        Using form As New frmLog
            form.Show()
            Assert.Contains("SettingsAndLogTests, " & message, form.txtLog.Text)
        End Using
    End Sub

    <Fact>
    Public Sub WriteSettingChangesTheKeyInTheConfigFile()
        Dim before As String = ConfigurationManager.AppSettings("QuickBookFilePath")
        Try
            clsAppconfigSettings.WriteSetting("QuickBookFilePath", "Other Company.qbw")

            Assert.Contains("value=""Other Company.qbw""", File.ReadAllText(clsAppconfigSettings.getConfigFilePath()))
        Finally
            clsAppconfigSettings.WriteSetting("QuickBookFilePath", before)
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseSettingsSaveStoresTheConnectionStringAndClosesWithYes()
        Dim before As String = mdlStartUp.gConnectionString
        Try
            Using form As New frmDatabaseConnection
                form.Show()
                form.cmbServerNames.Text = "localhost,14330"
                form.cmbDatabaseNames.Text = "OrderPicking"
                form.txtLogin.Text = "opm"
                form.txtPassword.Text = "NewPassword"
                form.txtSave.PerformClick()

                Assert.Equal(DialogResult.Yes, form.DialogResult)
            End Using
            Assert.Contains("Initial Catalog=OrderPicking;Persist Security Info=True;User ID=opm;Password=NewPassword", File.ReadAllText(clsAppconfigSettings.getConfigFilePath()))
        Finally
            mdlStartUp.gConnectionString = before
            clsAppconfigSettings.WriteSetting("ConnectionString", before)
        End Try
    End Sub

    <Fact>
    Public Sub GridNavigationShowsThePositionAndDisablesButtonsAtTheEnds()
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
            grid.DataSource = data
            navigation.MyGrid = grid

            Assert.Equal("1 of 3", navigation.txtGridLocation.Text)
            Assert.False(navigation.btnGridPrevious.Enabled)
            Assert.True(navigation.btnGridNext.Enabled)

            navigation.btnGridFinalRecord.PerformClick()
            Assert.Equal("3 of 3", navigation.txtGridLocation.Text)
            Assert.Equal("1003", grid.ActiveRow.Cells("SalesOrderNo").Value)
            Assert.False(navigation.btnGridNext.Enabled)
            Assert.True(navigation.btnGridStart.Enabled)

            navigation.btnGridPrevious.PerformClick()
            Assert.Equal("2 of 3", navigation.txtGridLocation.Text)
        End Using
    End Sub

End Class
