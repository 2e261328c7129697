Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms on one UI thread, as the program does (its default form instances
''' belong to a thread), and answers its modal message boxes and file dialogs from a timer, as a
''' user would: each box's text is kept in Messages and the next queued reply is pressed.
''' </summary>
Friend Module Ui

    Private ReadOnly work As New BlockingCollection(Of Action)()
    Private uiThread As Thread
    Private WithEvents answerTimer As System.Windows.Forms.Timer
    Private answering As Boolean

    ''' <summary>Texts of the message boxes answered since the last Reset.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Button texts for message boxes ("OK" when empty), or a path / "Cancel" for file dialogs.</summary>
    Public ReadOnly Replies As New Queue(Of String)

    Public Sub Run(ByVal body As Action)
        If uiThread Is Nothing Then
            uiThread = New Thread(AddressOf Pump) With {.IsBackground = True}
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
        End If
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim done As New ManualResetEventSlim()
        work.Add(Sub()
                     Try
                         Messages.Clear()
                         Replies.Clear()
                         body()
                     Catch ex As Exception
                         failure = ExceptionDispatchInfo.Capture(ex)
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        If Not done.Wait(TimeSpan.FromSeconds(90)) Then Throw New TimeoutException("UI thread did not finish")
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Private Sub Pump()
        answerTimer = New System.Windows.Forms.Timer() With {.Interval = 50}
        answerTimer.Start()
        For Each job In work.GetConsumingEnumerable()
            job()
        Next
    End Sub

    ''' <summary>Lets the form handle what is waiting (focus, painting, dialogs).</summary>
    Public Sub Settle()
        For i = 1 To 5
            Application.DoEvents()
            Thread.Sleep(10)
        Next
    End Sub

    Private Sub answerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles answerTimer.Tick
        If answering Then Exit Sub
        answering = True
        Try
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If Not f.Visible Then Continue For
                If f.GetType().Name = "MessageBoxForm" Then
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                    Press(f, If(Replies.Count > 0, Replies.Dequeue(), "OK"))
                    Exit For
                End If
                Dim ok = If(FindButton(f, "Open"), FindButton(f, "Save"))
                If ok IsNot Nothing Then
                    Dim reply = If(Replies.Count > 0, Replies.Dequeue(), "Cancel")
                    If reply = "Cancel" Then
                        Press(f, "Cancel")
                    Else
                        Dim name = Controls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                        name.Text = reply
                        ok.PerformClick()
                    End If
                    Exit For
                End If
            Next
        Finally
            answering = False
        End Try
    End Sub

    Private Sub Press(ByVal f As Form, ByVal text As String)
        FindButton(f, text).PerformClick()
    End Sub

    Private Function FindButton(ByVal f As Control, ByVal text As String) As Button
        Return Controls(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = text)
    End Function

    Public Function Controls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

End Module
