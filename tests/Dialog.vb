Imports System.Reflection
Imports ZwSoft.ZwCAD.DatabaseServices

''' <summary>
''' Runs VbaArchColumn as the CAD program does and drives the dialog it opens from a timer, as a
''' user would: the steps run in turn on the open dialog, and each message box is answered with the
''' next of Answers (OK when none is left) and its text kept in Messages.
''' </summary>
Public Class Dialog
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Answers As New Queue(Of DialogResult)
    Private ReadOnly Steps As New Queue(Of Action(Of Form))
    Private Deadline As Date
    Private Failure As Exception

    Public Sub New(ParamArray answerList As DialogResult())
        For Each reply In answerList
            Answers.Enqueue(reply)
        Next
    End Sub

    ''' <summary>
    ''' The return value of VbaArchColumn; the last step must close the dialog.
    ''' </summary>
    Public Function Run(ParamArray stepList As Action(Of Form)()) As Integer
        For Each [step] In stepList
            Steps.Enqueue([step])
        Next
        Return Answering(Function() Cfg.VbaColumn(New ResultBuffer()))
    End Function

    ''' <summary>
    ''' Calls work that may show message boxes, and answers them.
    ''' </summary>
    Public Function Answering(Of T)(work As Func(Of T)) As T
        Deadline = Date.Now.AddSeconds(30)
        ' A timer does not tick again while its own Tick runs, so the message boxes that a step
        ' opens are answered from a second timer.
        Using stepTimer As New Timer With {.Interval = 50}, boxTimer As New Timer With {.Interval = 50}
            AddHandler stepTimer.Tick, AddressOf NextStep
            AddHandler boxTimer.Tick, AddressOf AnswerMessageBox
            stepTimer.Start()
            boxTimer.Start()
            Answering = work()
        End Using
        If Failure IsNot Nothing Then Throw New Exception("the dialog failed", Failure)
    End Function

    Private Sub AnswerMessageBox(sender As Object, e As EventArgs)
        Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
        If box Is Nothing Then Return
        Messages.Add(CStr(Field(box, "msgbox_text")))
        Dim wanted = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
        Dim buttons = DirectCast(Field(box, "buttons"), Button()).Where(Function(b) b IsNot Nothing)
        Dim button = buttons.FirstOrDefault(Function(b) b.Text = wanted.ToString())
        If button Is Nothing Then
            If Failure Is Nothing Then Failure = New InvalidOperationException("no " & wanted.ToString() & " for: " & Messages.Last())
            button = buttons.First()
        End If
        button.PerformClick()
    End Sub

    ''' <summary>
    ''' Mono's message box keeps its text and buttons in fields of its own.
    ''' </summary>
    Private Shared Function Field(box As Form, name As String) As Object
        Return box.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
    End Function

    Private Sub NextStep(sender As Object, e As EventArgs)
        Dim form = Application.OpenForms.OfType(Of UserForm1)().FirstOrDefault()
        If form Is Nothing OrElse Not form.Visible Then Return
        Try
            If Date.Now > Deadline Then Throw New TimeoutException("the dialog did not close")
            If Steps.Count > 0 Then Steps.Dequeue()(form)
        Catch ex As Exception
            Failure = ex
            form.Dispose()
        End Try
    End Sub

    Public Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    Public Shared Function Text(form As Form, name As String) As String
        Return Find(Of TextBox)(form, name).Text
    End Function

    ''' <summary>
    ''' Types text into a box and leaves it for the Help button, which validates it.
    ''' </summary>
    Public Shared Sub Type(form As Form, name As String, text As String)
        Dim box = Find(Of TextBox)(form, name)
        box.Focus()
        box.Text = text
        Find(Of Button)(form, "Help").Focus()
    End Sub

    Public Shared Sub Click(form As Form, name As String)
        Find(Of Button)(form, name).PerformClick()
    End Sub
End Class
