Imports OrderPickingManager

''' <summary>
''' The start, mdlStartUp.Main. It ends the other running copies by process name, which ends
''' nothing here: under Mono this runner's own name is xunit.console, while every other Mono
''' process, the SQL Server stand-in too, reads as mono-sgen.
''' </summary>
Public Class StartTests

    Private ReadOnly Config As String = GetType(clsUtility).Assembly.Location & ".config"
    Private ReadOnly Backup As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), mdlStartUp.gApplicationFolderName, Path.GetFileName(Config))

    <Fact>
    Public Sub StartBacksUpTheConfigAndOpensTheMainMenu()
        If File.Exists(Backup) Then File.Delete(Backup)
        Dim opened As New List(Of String)
        Using TestSupport.AnswerForms(Sub(f)
                                          opened.Add(f.Name)
                                          f.Close()
                                      End Sub)
            mdlStartUp.Main()
        End Using

        Assert.Contains("frmMainMenu", opened)
        Assert.Equal(File.ReadAllText(Config), File.ReadAllText(Backup))
    End Sub

    <Fact>
    Public Sub StartWithAWrongConnectionRestoresTheBackedUpConfig()
        Dim before As String = mdlStartUp.gConnectionString
        Dim saved As String = File.ReadAllText(Config)
        Dim answered As New List(Of String)
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(Backup))
            File.WriteAllText(Backup, saved.Replace(clsUtility.GetNodeValueFromXML("configuration/appSettings", Config), before))
            mdlStartUp.gConnectionString = before.Replace("Password=OrderPicking1", "Password=Wrong")
            ' The restart screen is cancelled, so its countdown never reaches the restart.
            Using TestSupport.AnswerForms(Sub(f)
                                              answered.Add(f.Text)
                                              If TypeOf f Is frmRestartScreen Then CType(f, frmRestartScreen).btnCancel.PerformClick() Else f.Close()
                                          End Sub)
                mdlStartUp.Main()
            End Using

            Assert.Contains("Settings Restored", answered)
            Assert.Contains("Restarting Program ...", answered)
            Assert.Equal(before, mdlStartUp.gConnectionString)
            Assert.Equal(File.ReadAllText(Backup), File.ReadAllText(Config))
        Finally
            File.WriteAllText(Config, saved)
            mdlStartUp.gConnectionString = before
        End Try
    End Sub

End Class
