Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Answers the modal dialogs that the add-in opens, from a timer that runs in the dialogs' own
''' message loop on the test's thread.
''' </summary>
Friend Module Dialogs

    ''' <summary>Runs action, answering each form it shows, in turn, with the next answer.</summary>
    Public Sub Answering(action As Action, ParamArray answers() As Action(Of Form))
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim seen As New List(Of Form)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                For Each form As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If form.Visible AndAlso Not seen.Contains(form) AndAlso pending.Count > 0 Then
                        seen.Add(form)
                        pending.Dequeue()(form)
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Assert.Empty(pending)
    End Sub

    Public Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>Types the file name into the open-file dialog and opens it.</summary>
    Public Function ChooseFile(file As String) As Action(Of Form)
        Return Sub(form)
                   AllControls(form).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   AllControls(form).OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
               End Sub
    End Function

    ''' <summary>Chooses the chart of that index, or the entire presentation for -1, and inserts.</summary>
    Public Function InsertChart(index As Integer) As Action(Of Form)
        Return Sub(form)
                   If index < 0 Then
                       AllControls(form).OfType(Of RadioButton).First(Function(r) r.Text = "Entire Presentation").Checked = True
                   Else
                       AllControls(form).OfType(Of ComboBox).Single().SelectedIndex = index
                   End If
                   AllControls(form).OfType(Of Button).First(Function(b) b.Text = "Insert").PerformClick()
               End Sub
    End Function

    ''' <summary>Keeps the message box's text in messages and closes it.</summary>
    Public Function ReadMessage(messages As List(Of String)) As Action(Of Form)
        Return Sub(form)
                   messages.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)))
                   form.Close()
               End Sub
    End Function
End Module
