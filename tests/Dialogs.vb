' The tests share the one running application that AppRef answers for: run them one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Answers the modal dialogs (message boxes, input boxes, pickers) that a call opens, as
''' a user would: each new visible form is handed to the answer.</summary>
Public Module Dialogs

    Public Sub Answering(ByVal answer As Action(Of Form), ByVal body As Action)
        Dim seen As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each form As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If form.Visible AndAlso Not seen.Contains(form) Then
                                           seen.Add(form)
                                           answer(form)
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            body()
        Finally
            timer.Dispose()
        End Try
    End Sub

    ''' <summary>All controls of a form, nested ones included.</summary>
    Public Function Controls(ByVal parent As Control) As List(Of Control)
        Controls = New List(Of Control)
        For Each child As Control In parent.Controls
            Controls.Add(child)
            Controls.AddRange(Dialogs.Controls(child))
        Next
    End Function

    ''' <summary>Clicks the form's button whose text is given (OK, Cancel, Yes, No).</summary>
    Public Sub Click(ByVal form As Form, ByVal text As String)
        CType(Controls(form).First(Function(c) TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text), Button).PerformClick()
    End Sub

    ''' <summary>A form's title and label texts; for Mono's message box, which draws its message
    ''' itself, its message too.</summary>
    Public Function Message(ByVal form As Form) As String
        Dim text = form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return form.Text & " " & If(text Is Nothing, "", text.GetValue(form)) & " " & String.Join(" ", Controls(form).OfType(Of Label).Select(Function(c) c.Text))
    End Function

End Module
