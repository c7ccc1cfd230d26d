Imports System.Reflection
Imports System.Windows.Forms

' Forms are made on the test thread: one test at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal windows that a handler opens, as tests/UiDriver.cs does for the C# tests.
''' </summary>
Module Ui
    ''' <summary>The message boxes of the last Run (each answered OK), and every window seen.</summary>
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Seen As New List(Of Form)

    ''' <summary>
    ''' Runs action; each time another modal window comes to the top (a new one, or one whose
    ''' child closed), the next answer gets it. With no answer left, a window is cancelled.
    ''' </summary>
    Sub Run(ByVal action As Action, ByVal ParamArray answers() As Action(Of Form))
        Dim queue As New Queue(Of Action(Of Form))(answers)
        Messages.Clear()
        Seen.Clear()
        Dim last As Form = Nothing
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 30}
        AddHandler timer.Tick,
            Sub()
                Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                If f Is Nothing OrElse f Is last Then Return
                last = f
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                If text IsNot Nothing Then
                    Messages.Add(CStr(text.GetValue(f)))
                    f.DialogResult = DialogResult.OK
                    Return
                End If
                Seen.Add(f)
                If queue.Count = 0 Then
                    f.DialogResult = DialogResult.Cancel
                    Return
                End If
                ' Answered after this tick, so that the windows it opens are answered too. A failed
                ' answer closes its window, cancels the rest and is thrown at the end.
                Dim answer As Action(Of Form) = queue.Dequeue()
                f.BeginInvoke(New Action(
                    Sub()
                        Try
                            answer(f)
                        Catch ex As Exception
                            If failure Is Nothing Then failure = ex
                            queue.Clear()
                            f.DialogResult = DialogResult.Cancel
                        End Try
                    End Sub))
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw failure
    End Sub
End Module
