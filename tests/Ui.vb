Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test bodies on one thread with a message loop, as the program runs its windows, and
''' answers the modal windows that the code under test opens.
''' </summary>
Friend Module Ui
    Private ReadOnly Ready As New ManualResetEvent(False)
    Private Marshaller As Control
    Private Stuck As Boolean

    Private Sub MessageLoop()
        Marshaller = New Control()
        Dim unused As IntPtr = Marshaller.Handle
        Ready.Set()
        Application.Run()
    End Sub

    ''' <summary>
    ''' A body still running after a minute, such as one left in an unanswered dialog, fails its
    ''' test and every later one.
    ''' </summary>
    Friend Sub Run(ByVal body As Action)
        If Marshaller Is Nothing Then
            Dim loopThread As New Thread(AddressOf MessageLoop) With {.IsBackground = True}
            loopThread.SetApartmentState(ApartmentState.STA)
            loopThread.Start()
            Ready.WaitOne()
        End If
        Assert.False(Stuck, "An earlier test left the window thread waiting")
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEvent(False)
        Marshaller.BeginInvoke(Sub()
                                   Try
                                       body()
                                   Catch ex As Exception
                                       failure = ex
                                   End Try
                                   done.Set()
                               End Sub)
        Stuck = Not done.WaitOne(60000)
        Assert.False(Stuck, "The test did not end within a minute")
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Calls pAnswer with the first shown window whose caption is pCaption, once the code under
    ''' test opens it; a modal window goes on waiting until pAnswer closes it. Disposing the
    ''' returned timer stops the watch.
    ''' </summary>
    Friend Function WhenShown(ByVal pCaption As String, ByVal pAnswer As Action(Of Form)) As Windows.Forms.Timer
        Dim poll As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler poll.Tick, Sub()
                                  Dim shown As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = pCaption)
                                  If shown IsNot Nothing Then
                                      poll.Dispose()
                                      pAnswer(shown)
                                  End If
                              End Sub
        poll.Start()
        Return poll
    End Function

    ''' <summary>
    ''' Types pFilename into the file dialog captioned pCaption and presses its Open or Save button.
    ''' </summary>
    Friend Sub ChooseFile(ByVal pCaption As String, ByVal pFilename As String)
        WhenShown(pCaption, Sub(dialog)
                                Dim all As List(Of Control) = AllControls(dialog)
                                all.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = pFilename
                                all.OfType(Of Button).First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                            End Sub)
    End Sub

    Friend Function AllControls(ByVal pParent As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each child As Control In pParent.Controls
            found.Add(child)
            found.AddRange(AllControls(child))
        Next
        Return found
    End Function

    Friend Function TempPath(ByVal pName As String) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "eaFormsTests", Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Return IO.Path.Combine(folder, pName)
    End Function
End Module
