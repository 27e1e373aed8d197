Imports System.Reflection

''' <summary>
''' Answers the next modal box (MsgBox or a dialog) that the form opens, as a user would, by clicking
''' the button with the given text; keeps the message the box showed (its title for a dialog).
''' </summary>
Friend Class DialogAnswer
    Implements IDisposable

    Public Shown As String
    Private ReadOnly poll As New Timer With {.Interval = 100}

    Public Sub New(buttonText As String)
        AddHandler poll.Tick,
            Sub()
                For Each box As Form In Application.OpenForms
                    If box.Modal Then
                        poll.Stop()
                        ' Mono's message box draws its text, so it is read from the box's own field.
                        Dim message = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        Shown = If(message Is Nothing, box.Text, CStr(message.GetValue(box)))
                        box.Controls.OfType(Of Button)().First(Function(b) b.Text = buttonText).PerformClick()
                        Exit For
                    End If
                Next
            End Sub
        poll.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        poll.Dispose()
    End Sub
End Class
