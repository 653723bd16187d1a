''' <summary>
''' Runs code that shows modal boxes: each tick of a timer started before the call records the
''' text of an open message box and closes it, and hands any other open form to onForm.
''' </summary>
Public Class Dialogs
    Public Shared Function Run(ByVal action As Action, Optional ByVal onForm As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim busy As Boolean = False
        Using timer As New Timer() With {.Interval = 150}
            AddHandler timer.Tick,
                Sub()
                    If busy Then Return
                    busy = True
                    Try
                        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                            If f.GetType().Name = "MessageBoxForm" Then
                                texts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                f.Close()
                            ElseIf onForm IsNot Nothing AndAlso f.Modal Then
                                onForm(f)
                            End If
                        Next
                    Finally
                        busy = False
                    End Try
                End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>Lets the form's queued events and timers run for the given time.</summary>
    Public Shared Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub
End Class
