Imports System.IO
Imports Mono.Data.Sqlite
Imports RUIS_Database_Converter_v2._3
Imports Xunit

''' <summary>
''' Convert Database against the SQL Server stand-in, started as the README says: a fresh Planning
''' database, login sa, password Secret-23.
''' </summary>
Public Class ConvertTests
    Implements IDisposable

    Private Const Password As String = "Secret-23"
    ''' <summary>
    ''' Form1 reads databaseConnection.txt from this folder when it starts, so a file copied here is
    ''' what the next new form loads.
    ''' </summary>
    Private Shared ReadOnly ProgramFolder As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location)
    Private Shared ReadOnly DatabaseFile As String = Path.Combine(ProgramFolder, "..", "..", "..", "..", "stubs", "SqlServer", "DATA", "Planning.db")
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own empty output folder, and
    ''' Dispose deletes it.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ''' <summary>
    ''' The boxes are filled after Show, because showing the form fills them from the settings file
    ''' and would overwrite earlier values. Each test then changes only the box it examines.
    ''' </summary>
    Private Function FilledForm() As Form1
        Dim form As New Form1()
        form.Show()
        form.Controls("TextBox1").Text = "localhost"
        form.Controls("ComboBox1").Text = "Planning"
        form.Controls("TextBox3").Text = "sa"
        form.Controls("TextBox4").Text = Password
        form.Controls("TextBox2").Text = Folder
        Return form
    End Function

    ' The message of the box that the click shows, answered OK.
    Private Shared Function Convert(form As Form1) As String
        ' The answer must exist before the click, because PerformClick does not return while the
        ' modal box is open. The answer's timer clicks OK from inside that box's message loop.
        Using answer As New DialogAnswer("OK")
            FormTests.Box(Of Button)(form, "Button1").PerformClick()
            Return answer.Shown
        End Using
    End Function

    ''' <summary>
    ''' Every column of every row goes into one flat list, in order. A statement without rows, such
    ''' as ALTER TABLE, gives an empty list, so the same helper also runs changes.
    ''' </summary>
    Private Shared Function Values(sql As String) As List(Of Object)
        Using db As New SqliteConnection("Data Source=" & DatabaseFile), command = db.CreateCommand()
            db.Open()
            command.CommandText = sql
            Dim found As New List(Of Object)
            Using reader = command.ExecuteReader()
                While reader.Read()
                    For i = 0 To reader.FieldCount - 1
                        found.Add(reader.GetValue(i))
                    Next
                End While
            End Using
            Return found
        End Using
    End Function

    <Theory>
    <InlineData("TextBox1", "Please Enter A Server Name")>
    <InlineData("TextBox3", "Please Enter A SQL Server Login Name")>
    <InlineData("TextBox4", "Please Enter A SQL Server Password")>
    Public Sub AnEmptyBoxIsAskedForAndNothingIsWritten(box As String, message As String)
        Using form = FilledForm()
            form.Controls(box).Text = ""
            Assert.Equal(message, Convert(form))
        End Using
        ' Neither the settings file nor db1.txt may appear when a box was left empty.
        Assert.Empty(Directory.GetFiles(Folder))
    End Sub

    <Fact>
    Public Sub ConvertRecordsTheConnectionAndConvertsTheDatabaseOnce()
        Dim saved = {"@1,old1,Alpha,user1,pw1,0", "@2,old2,Beta,user2,pw2,0"}
        Using form = FilledForm()
            ' A server with its port after a comma.
            form.Controls("TextBox1").Text = "localhost,1433"
            ' A statement that fails midway (a missing table) leaves the database as it was; the
            ' folder had no settings file yet and now holds the new line.
            Values("ALTER TABLE [REPORT TEMPLATE] RENAME TO [MISSING]")
            ' With REPORT TEMPLATE renamed away, a later statement fails. EVENT TYPE being absent
            ' shows that the tables the conversion had already added were undone.
            Assert.Equal("Database: Planning could not be converted!", Convert(form))
            Assert.DoesNotContain("EVENT TYPE", Values("SELECT name FROM sqlite_master"))
            ' The server contains a comma, so it is quoted. The line is numbered @0 because the
            ' folder had no settings file.
            Assert.Equal({"@0,""localhost,1433"",Planning,sa," & Password & ",0", "@End"},
                         File.ReadAllLines(Path.Combine(Folder, "databaseConnection.txt")))
            ' The table gets its name back so that the next conversion can succeed.
            Values("ALTER TABLE [MISSING] RENAME TO [REPORT TEMPLATE]")

            ' Two saved lines are seeded first, so the new line must be appended as @3 with those
            ' two kept as they were.
            File.WriteAllLines(Path.Combine(Folder, "databaseConnection.txt"), saved.Append("@End"))
            Assert.Equal("Database: Planning has been converted successfully!", Convert(form))
            Assert.Equal({"Server=localhost,1433;Database=Planning;UID=sa;Password=" & Password & ";"},
                         File.ReadAllLines(Path.Combine(Folder, "db1.txt")))
            Assert.Equal(saved.Concat({"@3,""localhost,1433"",Planning,sa," & Password & ",0", "@End"}),
                         File.ReadAllLines(Path.Combine(Folder, "databaseConnection.txt")))
            ' The next start reads the new line back whole.
            File.Copy(Path.Combine(Folder, "databaseConnection.txt"), Path.Combine(ProgramFolder, "databaseConnection.txt"), True)
            ' A freshly started form must read the quoted server back as one value and not split
            ' it at its comma.
            Using started As New Form1()
                started.Show()
                Assert.Equal({"localhost,1433", "Planning", "sa", Password},
                             {"TextBox1", "ComboBox1", "TextBox3", "TextBox4"}.Select(Function(name) started.Controls(name).Text))
            End Using
            Dim tables = Values("SELECT name FROM sqlite_master")
            For Each table In {"EVENT TYPE", "MASTER EVENT TYPE", "EVENT PROFILE", "FILTER DAY", "DASHBOARD SETTING"}
                Assert.Contains(table, tables)
            Next
            ' Every v2.1.4 row is filled, so a NULL is an added column that no UPDATE set.
            For Each table In {"FILTER", "SYSTEM PARAMETER", "REPORT STORAGE", "EVENT", "EVENT FILTER", "EVENT FILTER1",
                               "EVENT FILTER2", "EVENT FILTER3", "EVENT FILTER4", "REPORT SAVE", "REPORT TEMPLATE"}
                ' Values flattens whole rows, so one DBNull anywhere in a table fails the test.
                Assert.DoesNotContain(DBNull.Value, Values("SELECT * FROM [" & table & "]"))
            Next
            Assert.Equal({"Dashboard"}, Values("SELECT Title FROM [DASHBOARD SETTING]"))

            ' A second run on the database it has already converted fails, and the dashboard row
            ' stays as it was.
            Assert.Equal("Database: Planning could not be converted!", Convert(form))
            Assert.Equal({"Dashboard"}, Values("SELECT Title FROM [DASHBOARD SETTING]"))
        End Using
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsShownAndLeavesBothFiles()
        ' Existing files are written first to prove that a refused login overwrites neither of
        ' them.
        File.WriteAllText(Path.Combine(Folder, "db1.txt"), "earlier")
        File.WriteAllText(Path.Combine(Folder, "databaseConnection.txt"), "@1,old1,Alpha,user1,pw1,0" & vbLf & "@End")
        Using form = FilledForm()
            form.Controls("TextBox4").Text = "wrong"
            Assert.StartsWith("Login failed for user 'sa'.", Convert(form))
            ' The cursor must be set back even when the conversion fails.
            Assert.Equal(Cursors.Default, form.Cursor)
        End Using
        Assert.Equal("earlier", File.ReadAllText(Path.Combine(Folder, "db1.txt")))
        Assert.Equal("@1,old1,Alpha,user1,pw1,0" & vbLf & "@End", File.ReadAllText(Path.Combine(Folder, "databaseConnection.txt")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub
End Class
