Imports System.Threading

''' <summary>
''' Runs the program's forms on one thread, as the program does, and answers its dialogs: a timer
''' on that thread looks at the open forms and hands each one that a test waits for to its answer.
''' </summary>
Public Module UI
    Private ReadOnly Work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private UiThread As Thread
    Private ReadOnly Answers As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly Answered As New HashSet(Of Form)
    Public ReadOnly Seen As New List(Of String)
    Private WithEvents Poll As System.Windows.Forms.Timer

    ''' <summary>Runs the action on the forms' thread and waits for it.</summary>
    Public Sub Run(ByVal action As Action)
        If Thread.CurrentThread Is UiThread Then
            action()
            Return
        End If
        If UiThread Is Nothing Then
            UiThread = New Thread(Sub()
                                      Poll = New System.Windows.Forms.Timer With {.Interval = 100}
                                      Poll.Start()
                                      For Each job In Work.GetConsumingEnumerable()
                                          job()
                                      Next
                                  End Sub)
            UiThread.IsBackground = True
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
        End If
        Dim failure As Exception = Nothing
        Using finished As New ManualResetEventSlim(False)
            Work.Add(Sub()
                         Try
                             action()
                         Catch ex As Exception
                             failure = ex
                         Finally
                             finished.Set()
                         End Try
                     End Sub)
            If Not finished.Wait(TimeSpan.FromSeconds(90)) Then
                ' Closes the dialogs left open (the main window would ask to exit), so the forms'
                ' thread is free for the next test.
                Dim shown = String.Join(" | ", Seen)
                For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().Where(Function(w) Not TypeOf w Is Form_CaltaTor).ToList()
                    f.BeginInvoke(New Action(AddressOf f.Close))
                Next
                finished.Wait(TimeSpan.FromSeconds(30))
                Throw New TimeoutException("The forms' thread did not finish: " & shown)
            End If
        End Using
        If failure IsNot Nothing Then Throw New Exception("On the forms' thread: " & failure.ToString(), failure)
    End Sub

    ''' <summary>Answers the next form whose title starts with the text.</summary>
    Public Sub Answer(ByVal title As String, ByVal handler As Action(Of Form))
        Answer(Function(f) f.Text.StartsWith(title), handler)
    End Sub

    Public Sub Answer(ByVal match As Func(Of Form, Boolean), ByVal handler As Action(Of Form))
        SyncLock Answers
            Answers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(match, handler))
        End SyncLock
    End Sub

    ''' <summary>Answers the next message box with that title by its button.</summary>
    Public Sub AnswerBox(ByVal title As String, ByVal button As String)
        Answer(Function(f) f.Text = title AndAlso f.GetType().Name = "MessageBoxForm", Sub(f) Click(f, button))
    End Sub

    Public Sub ClearAnswers()
        SyncLock Answers
            Answers.Clear()
        End SyncLock
        Seen.Clear()
    End Sub

    Public Function Pending() As Integer
        SyncLock Answers
            Return Answers.Count
        End SyncLock
    End Function

    Private Sub Poll_Tick(sender As Object, e As EventArgs) Handles Poll.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse Answered.Contains(f) Then Continue For
            Dim title As String = f.GetType().Name & ":" & f.Text & If(MessageText(f) = "", "", " [" & MessageText(f) & "]")
            If Not Seen.Contains(title) Then Seen.Add(title)
            Dim handler As Action(Of Form) = Nothing
            SyncLock Answers
                For i As Integer = 0 To Answers.Count - 1
                    If Answers(i).Key(f) Then
                        handler = Answers(i).Value
                        Answers.RemoveAt(i)
                        Exit For
                    End If
                Next
            End SyncLock
            If handler IsNot Nothing Then
                ' Answered after the tick returns, so the timer also ticks in dialogs the answer opens.
                Answered.Add(f)
                f.BeginInvoke(New Action(Sub()
                                             Try
                                                 handler(f)
                                             Finally
                                                 Answered.Remove(f)
                                             End Try
                                         End Sub))
                Exit For
            End If
        Next
    End Sub

    ''' <summary>The text of a message box (Mono keeps it in a private field); "" for other forms.</summary>
    Public Function MessageText(ByVal f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(field Is Nothing, "", CStr(field.GetValue(f)))
    End Function

    ''' <summary>Clicks the button with that text, anywhere in the form.</summary>
    Public Sub Click(ByVal f As Control, ByVal text As String)
        Dim b = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(c) c.Text.Replace("&", "") = text)
        If b Is Nothing Then Throw New InvalidOperationException("No button " & text & " in " & f.Text)
        b.PerformClick()
    End Sub

    ''' <summary>Clicks the link label's link as the user does.</summary>
    Public Sub ClickLink(ByVal link As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    Public Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function

    ''' <summary>Lets the forms' thread handle its messages for a while.</summary>
    Public Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do While Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub
End Module

''' <summary>Answers Mono's open and save file dialogs with a path.</summary>
Public Module FileDialogs
    Public Sub AnswerFileDialog(ByVal title As String, ByVal path As String)
        UI.Answer(title, Sub(f)
                             Dim name = UI.AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                             name.Text = path
                             Dim button = UI.AllControls(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save" OrElse b.Text.Replace("&", "") = "Open")
                             button.PerformClick()
                         End Sub)
    End Sub

    ''' <summary>Answers Mono's folder dialog: the folder as its choice, then OK.</summary>
    Public Sub AnswerFolderDialog(ByVal path As String)
        UI.Answer(Function(f) UI.AllControls(f).Any(Function(c) c.GetType().Name = "FolderBrowserTreeView"),
                  Sub(f)
                      Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                      Dim dialog = f.GetType().GetField("owner", flags).GetValue(f)
                      GetType(FolderBrowserDialog).GetField("selectedPath", flags).SetValue(dialog, path)
                      UI.Click(f, "OK")
                  End Sub)
    End Sub
End Module
