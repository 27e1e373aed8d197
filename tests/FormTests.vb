Imports System.IO
Imports RUIS_Database_Converter_v2._3
Imports Xunit

Public Class FormTests

    ''' <summary>
    ''' Start-up settings are read from this folder, which ConvertTests also writes to, so these
    ''' files are shared between test classes.
    ''' </summary>
    Private Shared ReadOnly ProgramFolder As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location)

    ''' <summary>
    ''' The cast lets a test call members such as PerformClick or Items on a top-level control found
    ''' by name.
    ''' </summary>
    Friend Shared Function Box(Of T As Control)(form As Form1, name As String) As T
        Return DirectCast(form.Controls(name), T)
    End Function

    <Fact>
    Public Sub StartListsEveryDatabaseAndFillsTheBoxesFromTheLastSettingsLine()
        ' The boxes take the last numbered line before @End, here @2, while the combo box lists
        ' the database of every line.
        File.WriteAllLines(Path.Combine(ProgramFolder, "databaseConnection.txt"),
                           {"@1,srv1,Alpha,user1,pw1,0", "@2,srv2,Beta,user2,pw2,0", "@End"})
        Using form As New Form1()
            form.Show()
            Assert.Equal({"Alpha", "Beta"}, Box(Of ComboBox)(form, "ComboBox1").Items.Cast(Of String)())
            Assert.Equal({"srv2", "Beta", "user2", "pw2"},
                         {"TextBox1", "ComboBox1", "TextBox3", "TextBox4"}.Select(Function(name) form.Controls(name).Text))
        End Using
    End Sub

    <Fact>
    Public Sub FolderButtonTakesTheChosenFolderAndKeepsTheBoxOnCancel()
        Using form As New Form1()
            form.Show()
            Dim folderBox = form.Controls("TextBox2")
            folderBox.Text = "kept"
            ' The answer is set up before the click, because the folder dialog is modal and blocks
            ' until a button is pressed.
            Using New DialogAnswer("Cancel")
                Box(Of Button)(form, "Button3").PerformClick()
            End Using
            Assert.Equal("kept", folderBox.Text)
            Using New DialogAnswer("OK")
                Box(Of Button)(form, "Button3").PerformClick()
            End Using
            ' Pressing OK without choosing a folder gives the program folder.
            Assert.Equal(ProgramFolder, folderBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheForm()
        Dim form As New Form1()
        form.Show()
        ' Button2 must dispose the form, not just hide it.
        Box(Of Button)(form, "Button2").PerformClick()
        Assert.True(form.IsDisposed)
        ' Application.Exit also posts a quit message; it is taken here so that it ends no later box.
        Application.DoEvents()
    End Sub
End Class
