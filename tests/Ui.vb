<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a screen as the program runs it, on a thread of its own, while a timer hands each form
''' that comes on top, in turn, to the next answer: Mono's MessageBox and OpenFileDialog are forms
''' in Application.OpenForms while they are shown.
''' </summary>
Friend Module Ui
    Sub Answering(ByVal show As Action, ByVal ParamArray answers() As Action(Of Form))
        Dim failure As Exception = Nothing, answered As Integer
        Dim thread As New Threading.Thread(
            Sub()
                Dim seen As New List(Of Form)
                Dim timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick,
                    Sub()
                        Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                        If answered = answers.Length OrElse top Is Nothing OrElse seen.Contains(top) Then Exit Sub
                        seen.Add(top) : answered += 1
                        ' A dialog that closed may be shown again, as the same form, before the next tick.
                        AddHandler top.VisibleChanged, Sub() seen.Remove(top)
                        ' Posted, so that the modal loop wakes up and sees the answer once it ran.
                        Dim answer As Action(Of Form) = answers(answered - 1)
                        top.BeginInvoke(Sub()
                                            Try
                                                answer(top)
                                            Catch ex As Exception
                                                If failure Is Nothing Then failure = ex
                                                top.Close()
                                            End Try
                                        End Sub)
                    End Sub
                timer.Start()
                Try
                    show()
                Catch ex As Exception
                    If failure Is Nothing Then failure = ex
                End Try
                timer.Dispose()
            End Sub)
        thread.IsBackground = True
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        If Not thread.Join(60000) Then Throw New TimeoutException("The screen was still open after a minute.")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        Assert.Equal(answers.Length, answered)
    End Sub

    ''' <summary>Answers a message box, after checking its text where one is given, with the button of that caption.</summary>
    Function Reply(ByVal text As String, ByVal button As String) As Action(Of Form)
        Return Sub(box)
                   If text IsNot Nothing Then Assert.Equal(text, box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                   box.Controls.OfType(Of Button).First(Function(b) b.Text = button).PerformClick()
               End Sub
    End Function

    ''' <summary>Answers an open file dialog as a user does: goes to the file's folder, finds the file listed, and opens it.</summary>
    Function Pick(ByVal file As String) As Action(Of Form)
        Return Sub(dialog)
                   Dim name As ComboBox = dialog.Controls.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                   Dim open As Button = dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Open")
                   name.Text = Path.GetDirectoryName(file)
                   open.PerformClick()
                   Dim listed As ListView = dialog.Controls.OfType(Of ListView).Single()
                   ' The list fills in posted messages, which may take more than one round.
                   For round As Integer = 1 To 50
                       Application.DoEvents()
                       If listed.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = Path.GetFileName(file)) Then Exit For
                       Threading.Thread.Sleep(20)
                   Next
                   Assert.Contains(Path.GetFileName(file), listed.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                   name.Text = Path.GetFileName(file)
                   open.PerformClick()
               End Sub
    End Function

    ''' <summary>A new empty folder for one test.</summary>
    Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return folder
    End Function
End Module
