''' <summary>
''' Works a shown Form1 as a user does: reaches its controls by name and answers the modal
''' windows that a click opens.
''' </summary>
Friend Module Ui
    Function Find(Of T)(form As Form, name As String) As T
        Return CType(form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
    End Function

    ''' <summary>Raises a key on a control, as the keyboard does.</summary>
    Sub Press(target As Control, key As Keys, Optional up As Boolean = False)
        GetType(Control).GetMethod(If(up, "OnKeyUp", "OnKeyDown"), BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>
    ''' Runs action. Each modal window that it opens takes the next answer: a DialogResult, or a
    ''' full path for the Open and Save dialogs. Returns the texts of the message boxes.
    ''' </summary>
    Function Answer(action As Action, ParamArray answers() As Object) As List(Of String)
        Dim texts As New List(Of String)
        Dim pending As New Queue(Of Object)(answers)
        Dim handled As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(o) Not TypeOf o Is htmlViewer2.Form1 AndAlso handled.Add(o)).ToArray()
                    Dim given = If(pending.Count > 0, pending.Dequeue(), DialogResult.Cancel)
                    Dim textField = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If textField IsNot Nothing Then texts.Add(CStr(textField.GetValue(f)))
                    If TypeOf given Is String Then
                        Dim nameLabel = f.Controls.OfType(Of Label)().First(Function(l) l.Text = "File name:")
                        f.Controls.OfType(Of ComboBox)().First(Function(c) c.Top = nameLabel.Top).Text = CStr(given)
                        f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                    Else
                        f.DialogResult = CType(given, DialogResult)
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
        Return texts
    End Function
End Module
