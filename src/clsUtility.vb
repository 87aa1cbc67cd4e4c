' Shared helpers for a Windows Forms app: they back up the executable's .config file to a per-user
' local application data folder and restore it, read the connection string from that file, and
' provide logging, grid, parsing, Excel import and screen helpers. RestoreConfig copies the backup
' beside the executable, pulls the ConnectionString entry out through GetNodeValueFromXML, and
' tests it with clsDatabaseFunctions.ConnectToDatabase before storing it in gConnectionString.
' BackUpConfig writes that backup, so RestoreConfig only finds a file after a backup has been
' made. Errors across the class go to a daily text log through WriteToLogFile, which takes its
' file name from GetLogFileName.
Imports System.Diagnostics
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.DateTime
Imports System.Xml.XPath
Imports System.Reflection.Assembly
Imports System.Configuration
Imports System.io


Public Class clsUtility

    ''' <summary>
    ''' Returns True only when the backup exists, holds a non-empty ConnectionString and that string
    ''' connects; any exception is logged and gives False.
    ''' </summary>
    Public Shared Function RestoreConfig(ByVal strApplicationFolderName As String) As Boolean
        Dim IsSuccess As Boolean = True
        Dim str As String = ""
        Dim strConnectionString As String = ""

        Try
            ' Same location BackUpConfig writes to when both get the same folder name; GetFileName
            ' keeps only the executable's name, e.g. App.exe.config.
            str = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\" & strApplicationFolderName & "\" & Path.GetFileName(GetExecutingAssembly.Location & ".config")

            If File.Exists(str) Then
                ' at clean installation

                File.Copy(str, Application.StartupPath & "\" & Path.GetFileName(str), True)
                ' The restored copy overwrites the config beside the executable, and the
                ' connection string is then read from the backup.
                strConnectionString = GetNodeValueFromXML("configuration/appSettings", str)

            End If


            ' VB Or evaluates both sides, so ConnectToDatabase runs even with an empty string,
            ' e.g. when no backup exists; the result is False either way.
            If Not clsDatabaseFunctions.ConnectToDatabase(strConnectionString) Or strConnectionString.Length = 0 Then
                ' connectstring fail at Restore backup config



                IsSuccess = False
            Else
                ' gConnectionString is set only here, and only after a successful connection.
                gConnectionString = strConnectionString
            End If


        Catch ex As Exception
            IsSuccess = False
            WriteToLogFile("RestoreConfig", ex.Message)


        End Try

        Return IsSuccess

    End Function

    Public Shared Sub BackUpConfig(ByVal strFolderName As String)

        Dim str As String = GetExecutingAssembly.Location & ".config"

        ' The folder is created below if missing, so the copy never fails for lack of a directory.
        Dim strFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\" & strFolderName

        Try

            If Not Directory.Exists(strFolder) Then
                Directory.CreateDirectory(strFolder)
            End If


            If File.Exists(str) Then

                ' Overwrite is True, so each call replaces the previous backup; a missing source
                ' config is skipped without logging.
                File.Copy(str, strFolder & "\" & Path.GetFileName(str), True)

            End If


        Catch ex As Exception

            WriteToLogFile("BackUpConfig", ex.Message)

        End Try


    End Sub


    ''' <summary>
    ''' Hides every column of every band, so any column meant to stay visible must be unhidden after
    ''' this call.
    ''' </summary>
    Public Shared Sub HideAllColumnInBands(ByVal bands As Infragistics.Win.UltraWinGrid.BandsCollection)

        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand
        Dim col As Infragistics.Win.UltraWinGrid.UltraGridColumn


        For Each band In bands

            For Each col In band.Columns

                col.Hidden = True

            Next

        Next


    End Sub

    ''' <summary>
    ''' Any parse failure (Nothing, empty, non-numeric or overflowing text) returns -1, so an input
    ''' of "-1" cannot be told apart from a failure.
    ''' </summary>
    Public Shared Function ConvertToInteger(ByVal str As String) As Integer

        Dim int As Integer = 0

        Try
            int = Integer.Parse(str)
        Catch ex As Exception
            int = -1
        End Try

        Return int
    End Function

    ''' <summary>
    ''' Doubles single quotes for use inside a SQL string literal, e.g. O'Brien becomes O''Brien;
    ''' Nothing input throws, since nothing is caught here.
    ''' </summary>
    Public Shared Function ValidateTextForDatabase(ByVal strText As String) As String

        Dim str As String = ""


        str = strText.Replace("'", "''")

        Return str

    End Function


    ''' <summary>
    ''' Reads Sheet1 of a legacy Excel workbook through Jet OLE DB; on failure it returns Nothing,
    ''' or an empty DataSet if the error comes from Fill.
    ''' </summary>
    Public Shared Function ReadFromExcel(ByVal strTextFileName As String) As DataSet

        Dim ds As DataSet = Nothing

        Try

            Dim conn As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection( _
                  "provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + _
                  strTextFileName + ";Extended Properties='Excel 8.0;'")

            Dim adp As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter( _
                "select *  from [Sheet1$]", conn)

            ' add mapping to get rid of sheet name in table name
            adp.TableMappings.Add("Table", "Table")

            ds = New DataSet
            adp.Fill(ds)
            conn.Close()

        Catch ex As Exception

            WriteToLogFile("ReadFromExcel", ex.Message)
        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Today's log file, the one WriteToLogFile appends to and frmLog shows.
    ''' </summary>
    Public Shared Function GetLogFileName() As String
        ' The dd-MM-yy date makes a new file each day, with a two-digit year.
        Return Application.StartupPath & "\Log_" & Format(Today, "dd-MM-yy") & ".txt"
    End Function

    Public Shared Sub WriteToLogFile(ByVal location As String, Optional ByVal err As String = "")

        Dim log1 As FileStream = Nothing
        Dim logwrite1 As FileStream = Nothing
        Dim filename As String

        Dim log As IO.StreamWriter = Nothing
        Dim log1write As IO.StreamWriter = Nothing

        Try

            filename = GetLogFileName()

            ' This open-and-close pass only makes sure the file exists before the append pass
            ' below.
            log1 = New FileStream(filename, FileMode.OpenOrCreate, FileAccess.ReadWrite)
            log = New StreamWriter(log1)
            log.Close()
            log1.Close()

            logwrite1 = New FileStream(filename, FileMode.Append, FileAccess.Write)
            log1write = New StreamWriter(logwrite1)

            ' Each entry is a blank line, the timestamp, a dash line, "location, err" and a
            ' closing dash line.
            log1write.WriteLine("")
            log1write.WriteLine(Now)
            log1write.WriteLine("--------------------------------------------")
            log1write.WriteLine(location & ", " & err)
            log1write.WriteLine("--------------------------------------------")
            log1write.Close()
            logwrite1.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same entry layout as the overload above, with the stack trace added on its own line before
    ''' the closing dashes.
    ''' </summary>
    Public Shared Sub WriteToLogFile(ByVal location As String, ByVal err As String, ByVal stacktrace As String)

        Dim log1 As FileStream = Nothing
        Dim logwrite1 As FileStream = Nothing
        Dim filename As String

        Dim log As IO.StreamWriter = Nothing
        Dim log1write As IO.StreamWriter = Nothing

        Try

            filename = GetLogFileName()

            log1 = New FileStream(filename, FileMode.OpenOrCreate, FileAccess.ReadWrite)
            log = New StreamWriter(log1)
            log.Close()
            log1.Close()

            logwrite1 = New FileStream(filename, FileMode.Append, FileAccess.Write)
            log1write = New StreamWriter(logwrite1)

            log1write.WriteLine("")
            log1write.WriteLine(Now)
            log1write.WriteLine("--------------------------------------------")
            log1write.WriteLine(location & ", " & err)
            log1write.WriteLine(stacktrace)
            log1write.WriteLine("--------------------------------------------")
            log1write.Close()
            logwrite1.Close()

        Catch ex As Exception

        End Try

    End Sub

    Public Shared Function ScreenResolution() As String
        Dim intW As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim intH As Integer = Screen.PrimaryScreen.Bounds.Height
        ' Uses the primary screen only, e.g. "1920 X 1080".
        Return intW & " X " & intH
    End Function

    ''' <summary>
    ''' Without an As clause this returns Object. Because Exit While leaves only the inner loop,
    ''' when several nodes match strNode the last one with a ConnectionString key wins; "" comes
    ''' back when none match.
    ''' </summary>
    Public Shared Function GetNodeValueFromXML(ByVal strNode As String, ByVal strXMLPath As String)

        Dim XMLDoc As New XPathDocument(strXMLPath)
        Dim XMLDocNav As XPathNavigator = XMLDoc.CreateNavigator()
        Dim NodeList As XPathNodeIterator = XMLDocNav.Select(strNode)
        Dim str As String = ""

        While NodeList.MoveNext
            With NodeList.Current
                Dim NodeChildren As XPathNodeIterator = .SelectDescendants(XPathNodeType.Element, False)
                While NodeChildren.MoveNext
                    ' GetAttribute returns "" for a missing attribute, so elements without a key
                    ' attribute are skipped rather than throwing.
                    If NodeChildren.Current.GetAttribute("key", "").Equals("ConnectionString") Then
                        str = NodeChildren.Current.GetAttribute("value", "")
                        Exit While
                    End If

                End While

            End With
        End While
        Return str
    End Function


End Class
