' A Windows form that saves SQL Server connection settings to two text files in a chosen folder,
' then upgrades the named database's schema in one transaction. On load it fills the server,
' database, login and password fields from a comma-separated settings list in the application
' folder, and offers the database name of each listed line in ComboBox1. Button1_Click checks the
' fields and proves the login by opening a connection. It then replaces db1.txt with a single
' connection line and rewrites databaseConnection.txt as its old lines plus a new settings line
' and an @End marker. Only after that does it call AddDatabaseTables. Button3_Click picks the
' folder that Button1_Click writes into, and Button2_Click exits.
Imports System.IO
Imports System.Data.SqlClient

Public Class Form1

    ''' <summary>
    ''' Reads databaseConnection.txt from the application folder, not from the folder Button1_Click
    ''' writes to, so saved settings show up here only when TextBox2 held the application folder at
    ''' save time. The file must exist there when the form loads, since nothing here handles its
    ''' absence.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dbName As String
        Dim Folder As String
        Dim txtFile2 As String
        Dim txtFile As String

        Dim i, j, k As Integer
        Dim Fields As Object

        'Clean Start
        Dim count As Integer = Me.ComboBox1.Items.Count
        If count = 0 Then
        Else
            For i = 1 To count
                Me.ComboBox1.Items.Remove(i)
            Next
        End If
        'Clean End

        Folder = My.Application.Info.DirectoryPath
        txtFile2 = Folder & "\" & "db1.txt"
        txtFile = Folder & "\" & "databaseConnection.txt"

        j = 1
        i = 0
        ' ReDim on an Object variable makes a two-dimensional Object array. The first subscript, 0
        ' to 5, holds the six fields of one line and the second holds the line. Only the last
        ' dimension may grow under ReDim Preserve, which is why lines go in the second. Lines
        ' start at row 1, so row 0 stays empty.
        ReDim Preserve Fields(5, j)
        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(txtFile)
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            ' Commas separate fields; with the parser's default quote handling, a value that
            ' SettingsField wrapped in quotes comes back whole, with its doubled quotes undone.
            MyReader.SetDelimiters(",")
            Dim currentRow As String()
            Dim currentField As String

            'Loop through all fields in the file.
            'If any lines are corrupt, skip them and continue parsing.
            While Not MyReader.EndOfData
                Try
                    currentRow = MyReader.ReadFields()
                    k = 0
                    i = i + 1
                    For Each currentField In currentRow
                        ' Field k of the line goes to column k, so a line with more than six
                        ' fields runs past the first bound of 5 and raises an exception that the
                        ' MalformedLineException handler does not catch.
                        Fields(k, j) = currentField
                        k = k + 1
                    Next
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    ' A malformed line adds one here and one more below, leaving its row empty but
                    ' still counted in j.
                    j = j + 1
                End Try
                ' After n clean lines j is n + 1 and rows 1 to n are filled; the ReDim adds the
                ' empty row the next line will use.
                j = j + 1
                ReDim Preserve Fields(5, j)
            End While

        End Using

        ' Every line but the last is listed: Button1 writes this file ending with an @End line.
        ' Three lines (two saved settings, then @End) leave j at 4 after the loop, so j - 2 = 2
        ' and rows 1 and 2 are used. At least one settings line must precede @End, or Fields(1, j)
        ' below is read at a negative index.
        j = j - 2

        ' Each listed line adds its database name, so a database saved several times appears once
        ' per save.
        For k = 1 To j
            dbName = Fields(2, k)
            ComboBox1.Items.Add(dbName)
        Next

        ' The last listed line, which Button1_Click appended most recently, fills the text fields;
        ' dbName still holds that line's database name from the final pass of the loop above.
        TextBox1.Text = Fields(1, j)
        ComboBox1.Text = dbName
        TextBox3.Text = Fields(3, j)
        TextBox4.Text = Fields(4, j)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Saves the settings and converts the database. Nothing is written until the connection opens;
    ''' after that db1.txt and databaseConnection.txt are rewritten in that order and
    ''' AddDatabaseTables runs last, so the saved settings remain even if the conversion is rolled
    ''' back.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Folder As String
        Dim txtFile2 As String
        Dim txtFile As String
        Dim fnum, i, k, j As Integer
        Dim str As String

        ' Only server, login and password are required; the database name in ComboBox1 is passed
        ' on as typed, even when empty.
        If TextBox1.Text = "" Then
            MsgBox("Please Enter A Server Name", MsgBoxStyle.Exclamation, "RUIS Database Creator")
        ElseIf TextBox3.Text = "" Then
            MsgBox("Please Enter A SQL Server Login Name", MsgBoxStyle.Exclamation, "RUIS Database Creator")
        ElseIf TextBox4.Text = "" Then
            MsgBox("Please Enter A SQL Server Password", MsgBoxStyle.Exclamation, "RUIS Database Creator")
        Else
            Dim ConnectionString As String
            Dim con As SqlConnection
            Dim cmd1 As SqlCommand
            Dim queryString As String
            Dim data As String()
            Dim Fields As Object
            'Start code

            Folder = My.Application.Info.DirectoryPath
            ' Both files go to the folder chosen with Button3; with TextBox2 empty the paths begin
            ' with a backslash and so name files at the root of the current drive.
            txtFile2 = TextBox2.Text & "\" & "db1.txt"
            txtFile = TextBox2.Text & "\" & "databaseConnection.txt"
            ' The wait cursor is reset on the connection-failure exit and again at the very end.
            Me.Cursor = Cursors.WaitCursor

            Dim strServerName As String
            Dim strDatabaseName As String
            Dim strUserName As String
            Dim strPassword As String

            strServerName = TextBox1.Text
            strDatabaseName = ComboBox1.Text
            strUserName = TextBox3.Text
            strPassword = TextBox4.Text
            str = ComboBox1.Text

            ' Values are joined into the string as they stand; AddDatabaseTables builds the same
            ' string again from the same controls.
            ConnectionString = "Server=" & (strServerName) & ";" & "Database=" & (strDatabaseName) & ";" & "User Id=" & (strUserName) & ";" & "Password=" & (strPassword) & ";"

            ' Opening first checks server, database and login before either file is rewritten;
            ' a failed login is shown and leaves both files untouched.
            Try
                con = New SqlConnection(ConnectionString)
                con.Open()
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MsgBox(ex.Message, MsgBoxStyle.Critical, "RUIS Database Creator")
                Exit Sub
            End Try
            cmd1 = con.CreateCommand()

            Dim dbConnectionString As String = "Server=" & (strServerName) & ";" & "Database=" & (strDatabaseName) & ";" & "UID=" & (strUserName) & ";" & "Password=" & (strPassword) & ";"
            ' FileMode.Create replaces any existing db1.txt, so it holds just the one connection
            ' line of the latest save, with UID as the login keyword.
            Dim db1FileStrm As FileStream = New FileStream(txtFile2, FileMode.Create, FileAccess.Write, FileShare.None)
            Dim StrmWriter As StreamWriter = New StreamWriter(db1FileStrm)
            StrmWriter.WriteLine(dbConnectionString)

            If Not (StrmWriter Is Nothing) Then
                StrmWriter.Flush()
                StrmWriter.Close()
            End If

            db1FileStrm = Nothing
            StrmWriter = Nothing
            dbConnectionString = Nothing
            'End Code
            j = 0
            i = 0
            ReDim Preserve Fields(1, j)
            ' This file is read only after db1.txt has already been replaced; a folder that has
            ' none yet reads as an empty file.
            If System.IO.File.Exists(txtFile) Then
                Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(txtFile)
                    MyReader.TextFieldType = FileIO.FieldType.Delimited
                    ' Tab is the delimiter, so a line without tabs comes back as one field holding
                    ' the whole line; a value containing a tab splits the line, and only its last
                    ' piece is kept.
                    MyReader.SetDelimiters(vbTab)
                    Dim currentRow As String()
                    Dim currentField As String

                    'Loop through all fields in the file.
                    'If any lines are corrupt, skip them and continue parsing.
                    While Not MyReader.EndOfData
                        Try
                            currentRow = MyReader.ReadFields()
                            ' k stays 1, so a line's only field lands in Fields(1, j); the first bound
                            ' of 1 is enough.
                            k = 1
                            i = i + 1
                            For Each currentField In currentRow
                                Fields(k, j) = currentField
                            Next
                        Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                            j = j + 1
                        End Try
                        j = j + 1
                        ReDim Preserve Fields(1, j)
                    End While

                End Using
            End If

            ' Six fields matching the indexes Form1_Load reads back: 0 "@n", 1 server, 2 database,
            ' 3 login, 4 password, 5 "0". Load's array stops at index 5, so adding a field here
            ' means widening it there too; SettingsField keeps a comma in a value from adding one.
            Dim ConfigString As String = "@" & j & "," & SettingsField(strServerName) & "," & SettingsField(strDatabaseName) & "," & SettingsField(strUserName) & "," & SettingsField(strPassword) & ",0"

            Dim file As System.IO.StreamWriter
            Dim ColValue1 As Integer
            Dim ColValue2, ColValue3, ColValue4 As String

            Dim ColValue As String

            ColValue1 = j - 2
            ' Opening with FileMode.Create empties the file at once, which is why its old lines
            ' were read into Fields first; if writing then fails, only what was written before the
            ' failure remains.
            Dim FileStrm As FileStream = New FileStream(txtFile, FileMode.Create, FileAccess.Write, FileShare.None)
            file = New System.IO.StreamWriter(FileStrm)
            Try
                ' The range stops at j - 2, leaving out row j - 1, the last line read, which in a
                ' file written here is the old @End. With no file j is 0 and the loop, 0 To -2,
                ' runs zero times. Example: j = 2 copies row 0 only.
                For ColValue1 = 0 To j - 2
                    ColValue = Fields(1, ColValue1)
                    ColValue2 = Mid(ColValue, 1, 4)
                    ' Any other line starting with @End is dropped too, so the only @End written
                    ' is the one added below.
                    If ColValue2 = "@End" Then
                    Else
                        ColValue3 = ColValue
                        file.WriteLine(ColValue3.ToString())
                    End If
                Next
                ' The new settings line goes after all old ones, even when the same database is
                ' already listed; Form1_Load treats the last listed line as the current one.
                file.WriteLine(ConfigString)
                file.WriteLine("@End")
            Catch ex As Exception
            Finally
                ' Any exception in the loop is swallowed; this still flushes and closes the
                ' writer, which also closes FileStrm.
                If Not (file Is Nothing) Then
                    file.Flush()
                    file.Close()
                End If
            End Try

            ' This connection only proved the login; AddDatabaseTables opens its own from the
            ' form's current values.
            con.Close()
            AddDatabaseTables()
            Me.Cursor = Cursors.Default
        End If
   End Sub

    ''' <summary>
    ''' A value as one field of a settings line: enclosed in quotes, its own quotes doubled, when it
    ''' holds a comma or a quote, so that the comma-delimited parser in Form1_Load reads it back whole.
    ''' </summary>
    Private Function SettingsField(ByVal value As String) As String
        ' Example: a,b is written as "a,b" and x"y as "x""y"; a value with neither character is
        ' returned unchanged.
        If value.Contains(",") Or value.Contains("""") Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function

    ''' <summary>
    ''' Upgrades the database named in ComboBox1 on one connection. It creates five tables, adds
    ''' nullable columns to existing ones, fills those columns in every existing row and inserts one
    ''' default dashboard row. Each ALTERed or UPDATEd table must already exist; a missing one makes
    ''' its statement fail and the whole run roll back.
    ''' </summary>
    Public Sub AddDatabaseTables()

        Dim ConnectionString As String
        Dim con As SqlConnection
        Dim cmd1 As SqlCommand

        Dim strServerName As String
        Dim strDatabaseName As String
        Dim strUserName As String
        Dim strPassword As String
        Dim dbName As String

        strServerName = TextBox1.Text
        strDatabaseName = ComboBox1.Text
        strUserName = TextBox3.Text
        strPassword = TextBox4.Text
        dbName = ComboBox1.Text

        ConnectionString = "Server=" & (strServerName) & ";" & "Database=" & (strDatabaseName) & ";" & "User Id=" & (strUserName) & ";" & "Password=" & (strPassword) & ";"
        con = New SqlConnection(ConnectionString)
        ' Open runs before the transaction and outside its Try, so only failures of the statements
        ' below reach the rollback and its message.
        con.Open()
        cmd1 = con.CreateCommand()
        Dim tran As SqlTransaction = con.BeginTransaction()
        ' SqlClient refuses to run a command on a connection with a pending local transaction
        ' unless the command is enlisted in it, so every statement below reuses cmd1 with this
        ' transaction set.
        cmd1.Transaction = tran

        Dim queryString As String
        ' All statements run in one transaction; the first failure jumps to the Catch, which rolls
        ' back everything already applied, so the conversion can be run again. Because the first
        ' CREATE TABLE fails once the table exists, a second run stops there and changes nothing.
        Try

            ' IDENTITY primary keys are numbered by the server, starting at 1 with the default
            ' seed, so rows inserted later need no key value.
            queryString = " CREATE TABLE [EVENT TYPE]("
            queryString = queryString + " [EventTypeID] [int] PRIMARY KEY IDENTITY NOT NULL,"
            queryString = queryString + " [MasterEventTypeID] [int] NULL,"
            queryString = queryString + " [Name] [varchar](256) NULL,"
            queryString = queryString + " [PlanningPeriodID] [int] NULL"
            queryString = queryString + " )"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '----------
            queryString = " CREATE TABLE [MASTER EVENT TYPE]("
            queryString = queryString + " [EventTypeID] [int] PRIMARY KEY IDENTITY NOT NULL,"
            queryString = queryString + " [Name] [varchar](256) NULL"
            queryString = queryString + " )"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '----------
            queryString = " CREATE TABLE [EVENT PROFILE]("
            queryString = queryString + " [EventProfileID] [int] PRIMARY KEY IDENTITY NOT NULL,"
            queryString = queryString + " [ObjectID] [varchar](256) NULL,"
            queryString = queryString + " [Capacity] [int] NULL"
            queryString = queryString + " )"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '----------
            queryString = " CREATE TABLE [FILTER DAY]("
            queryString = queryString + " [FilterDayID] [int] PRIMARY KEY IDENTITY NOT NULL,"
            queryString = queryString + " [FilterID] [int] NULL,"
            queryString = queryString + " [TheDayID] [int] NULL,"
            queryString = queryString + " [TheStart] [varchar](256) NULL,"
            queryString = queryString + " [TheEnd] [varchar](256) NULL"
            queryString = queryString + " )"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()


            '----------
            queryString = " CREATE TABLE [DASHBOARD SETTING]("
            queryString = queryString + " [DashboardSettingID] [int] PRIMARY KEY IDENTITY NOT NULL,"
            queryString = queryString + " [UtilisationTargetID] [int] NULL,"
            queryString = queryString + " [FilterID] [int] NULL,"
            queryString = queryString + " [PlanningPeriodID] [int] NULL,"
            queryString = queryString + " [ByLoadingID] [int] NULL,"
            queryString = queryString + " [Chart3ObjectID] [int] NULL,"
            queryString = queryString + " [Chart5ObjectID] [int] NULL,"
            queryString = queryString + " [Chart6ObjectID] [int] NULL,"
            queryString = queryString + " [Chart3Type] [int] NULL,"
            queryString = queryString + " [Chart6Type] [int] NULL,"
            queryString = queryString + " [DashboardSet] [bit] NULL,"
            queryString = queryString + " [Week] [int] NULL,"
            queryString = queryString + " [TotalWeek] [int] NULL,"
            queryString = queryString + " [StartWeek] [int] NULL,"
            queryString = queryString + " [FinishWeek] [int] NULL,"
            queryString = queryString + " [Title] [varchar](256) NULL"
            queryString = queryString + " )"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            'FILTER ALTER---------------
            queryString = "ALTER TABLE [FILTER] ADD [EventTypeIDStr] [varchar](256) NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [FILTER] ADD [IsFilterByDay] [bit] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            'SYSTEM PARAMETER ALTER---------------
            queryString = "ALTER TABLE [SYSTEM PARAMETER] ADD [ShowActualArea] [bit] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [SYSTEM PARAMETER] ADD [ShowDiffArea] [bit] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [SYSTEM PARAMETER] ADD [ShowRoomCapacity] [bit] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [SYSTEM PARAMETER] ADD [ShowChartRoomCapacity] [bit] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [SYSTEM PARAMETER] ADD [ShowChartSOFCapacity] [bit] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [SYSTEM PARAMETER] ADD [Enable3D] [int] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()
            'Report STORAGE ALTER--------------

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize1] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize2] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize3] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize4] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize5] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize6] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize7] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize1Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize2Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize3Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize4Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize5Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize6Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT STORAGE] ADD [ChartEventSize7Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            'EVENT ALTER--------------
            queryString = "ALTER TABLE [EVENT] ADD [EventTypeID] [int] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '---
            queryString = "ALTER TABLE [EVENT FILTER] ADD [EventTypeID] [int] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()
          
            '---
            queryString = "ALTER TABLE [EVENT FILTER1] ADD [EventTypeID] [int] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '---
            queryString = "ALTER TABLE [EVENT FILTER2] ADD [EventTypeID] [int] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '---
            queryString = "ALTER TABLE [EVENT FILTER3] ADD [EventTypeID] [int] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '---
            queryString = "ALTER TABLE [EVENT FILTER4] ADD [EventTypeID] [int] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            'REPORT SAVE ALTER--------------
            queryString = "ALTER TABLE [REPORT SAVE] ADD [Footer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT SAVE] ADD [Title] [varchar](500) NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT SAVE] ADD [Link] [varchar](50) NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            'REPORT TEMPLATE ALTER--------------
            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize1] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize2] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize3] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize4] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize5] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize6] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize7] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize1Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize2Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize3Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize4Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize5Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize6Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            queryString = "ALTER TABLE [REPORT TEMPLATE] ADD [ChartEventSize7Printer] [text] NULL"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            'FILTER UPDATE
            queryString = "UPDATE [FILTER] SET EventTypeIDStr='', IsFilterByDay=0"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            'SYSTEM PARAMETER
            queryString = "UPDATE [SYSTEM PARAMETER] SET ShowActualArea=1, ShowDiffArea=1, ShowRoomCapacity=1, ShowChartRoomCapacity=1, ShowChartSOFCapacity=1, Enable3D=0"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            'Report STORAGE
            queryString = "UPDATE [REPORT STORAGE] SET ChartEventSize1='', ChartEventSize2='', ChartEventSize3='', ChartEventSize4='', ChartEventSize5='', ChartEventSize6='', ChartEventSize7='', ChartEventSize1Printer='', ChartEventSize2Printer='', ChartEventSize3Printer='', ChartEventSize4Printer='', ChartEventSize5Printer='', ChartEventSize6Printer='', ChartEventSize7Printer=''"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            'EVENT UPDATE--------------
            queryString = "UPDATE [EVENT] SET EventTypeID=0"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '---
            queryString = "UPDATE [EVENT FILTER] SET EventTypeID=0"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '---
            queryString = "UPDATE [EVENT FILTER1] SET EventTypeID=0"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '---
            queryString = "UPDATE [EVENT FILTER2] SET EventTypeID=0 "
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '---
            queryString = "UPDATE [EVENT FILTER2] SET EventTypeID=0 "
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '---
            queryString = "UPDATE [EVENT FILTER3] SET EventTypeID=0 "
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            '---
            queryString = "UPDATE [EVENT FILTER4] SET EventTypeID=0"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            'REPORT SAVE
            queryString = "UPDATE [REPORT SAVE] SET Footer='', Title='', Link=''"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            'REPORT TEMPLATE
            queryString = "UPDATE [REPORT TEMPLATE] SET ChartEventSize1='', ChartEventSize2='', ChartEventSize3='', ChartEventSize4='', ChartEventSize5='', ChartEventSize6='', ChartEventSize7='', ChartEventSize1Printer='', ChartEventSize2Printer='', ChartEventSize3Printer='', ChartEventSize4Printer='', ChartEventSize5Printer='', ChartEventSize6Printer='', ChartEventSize7Printer=''"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            ''Set Default Dashboard---
            queryString = "INSERT INTO [DASHBOARD SETTING](FilterID, Title) VALUES(0,'Dashboard')"
            cmd1.CommandText = queryString
            cmd1.ExecuteNonQuery()

            ' Nothing above becomes permanent until this commit, and the success message is shown
            ' only after it returns.
            tran.Commit()
            MsgBox("Database: " & strDatabaseName & " has been converted successfully!", vbInformation + vbOKOnly, "RUIS Database Manager")
        Catch ex As Exception
            ' SQL Server rolls back schema changes as well as data, so the created tables and
            ' added columns are undone too; the message names the database but not the error.
            tran.Rollback()
            MsgBox("Database: " & strDatabaseName & " could not be converted!", vbCritical + vbOKOnly, "RUIS Database Manager")
        End Try

        ' Reached after both the commit path and the rollback path, closing the one connection
        ' this method opened.
        con.Close()
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Closes every open form and ends the application's message loop.
        Application.Exit()
    End Sub


    ''' <summary>
    ''' Sets TextBox2 to the folder where Button1_Click writes db1.txt and databaseConnection.txt;
    ''' cancelling leaves the previous folder in place.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Folder As String
        Dim FolderBrowserDialog1 As New FolderBrowserDialog
        With FolderBrowserDialog1
            ' Sets the dialog description
            .Description = "Please Select A Folder For The RUIS Database"
            ' The dialog opens on the application folder, which Form1_Load reads from; if setting
            ' it throws, the dialog falls back to the desktop as its root.
            Try
                Folder = My.Application.Info.DirectoryPath
                .SelectedPath = Folder
            Catch
                .RootFolder = System.Environment.SpecialFolder.Desktop
            End Try

            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                TextBox2.Text = .SelectedPath
            Else
                Exit Sub
            End If
        End With
    End Sub
End Class
