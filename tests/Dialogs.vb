''' <summary>
''' Runs code that shows modal boxes: each tick of a timer started before the call records the
''' text of an open message box and closes it, and hands any other modal form to onForm, which
''' answers it as a user would.
''' </summary>
Public Class Dialogs
    Public Shared Function Run(ByVal action As Action, Optional ByVal onForm As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim answering As New HashSet(Of Form)
        Using timer As New Timer() With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                        If f.GetType().Name = "MessageBoxForm" Then
                            texts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                            f.Close()
                        ElseIf onForm IsNot Nothing AndAlso f.Modal AndAlso answering.Add(f) Then
                            ' Answered from the form's own loop, so that ticks go on closing the
                            ' boxes that the answer opens.
                            f.BeginInvoke(Sub()
                                              Try
                                                  onForm(f)
                                              Finally
                                                  answering.Remove(f)
                                              End Try
                                          End Sub)
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>Lets queued events and timers run for the given time, or until done is True.</summary>
    Public Shared Sub Pump(ByVal milliseconds As Integer, Optional ByVal done As Func(Of Boolean) = Nothing)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        While Now < until AndAlso (done Is Nothing OrElse Not done())
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>The named control of a form or control, as a user finds it on screen.</summary>
    Public Shared Function Find(Of T As Control)(ByVal owner As Control, ByVal name As String) As T
        Return CType(owner.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Raises a control's event as the user's key or mouse would, through its On... method.</summary>
    Public Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        Dim t As Type = target.GetType()
        Dim m As Reflection.MethodInfo = Nothing
        While m Is Nothing
            m = t.GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            t = t.BaseType
        End While
        m.Invoke(target, New Object() {e})
    End Sub
End Class
