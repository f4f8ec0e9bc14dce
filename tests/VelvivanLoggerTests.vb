Imports PririLia
Imports PririLia.velvivanLogger

''' <summary>
''' Each test runs its body through Ui.Run, so the trace window, the message loop and the asserts
''' share one thread. Tracing state lives in shared members that keep their values from test to
''' test, so each test first sets the state it relies on.
''' </summary>
Public Class VelvivanLoggerTests

    ''' <summary>
    ''' Looks the window up by its form name in Application.OpenForms, so this returns Nothing once
    ''' the window is closed, which the cancel test checks.
    ''' </summary>
    Private Shared Function TraceWindow() As velvivanLogger
        Return CType(Application.OpenForms("velvivanLogger"), velvivanLogger)
    End Function

    ''' <summary>
    ''' Each call fetches the window again, so it only works while the trace window is open.
    ''' </summary>
    Private Shared Function Lines() As List(Of String)
        Return TraceWindow().LBTrace.Items.Cast(Of String).ToList
    End Function

    ''' <summary>
    ''' A new settings instance separate from the logger's own, so the asserts read what was saved
    ''' rather than only what the logger holds.
    ''' </summary>
    Private Shared Function Saved() As PririLia.My.MySettings
        Return New PririLia.My.MySettings()
    End Function

    ''' <summary>
    ''' Each test's first write goes to the trace window that the later asserts read.
    ''' </summary>
    Private Shared Sub StartTracing(ByVal pLevel As VELVIVANLogLevel)
        TracingOn = True
        TraceLevel = pLevel
    End Sub

    <Fact>
    Public Sub WriteShowsOnlyTheLevelsUpToTheChosenOne()
        Ui.Run(Sub()
                   ' With the level at Critical, the critical and application lines must both
                   ' appear and the exception line between them must not.
                   StartTracing(VELVIVANLogLevel.Critical)
                   write("a critical line", VELVIVANLogLevel.Critical)
                   write("an exception line", VELVIVANLogLevel.Exception)
                   write("an application line", VELVIVANLogLevel.Application)
                   ' Lines.Count - 2 is the second to last line, where the critical line sits
                   ' because the exception line written after it was dropped.
                   Assert.EndsWith("a critical line", Lines()(Lines.Count - 2))
                   Assert.EndsWith("an application line", Lines().Last)
                   Assert.DoesNotContain(Lines(), Function(l) l.EndsWith("an exception line"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ALineWithDetailsEnablesMoreDetailsWhichShowsThem()
        Ui.Run(Sub()
                   StartTracing(VELVIVANLogLevel.Exception)
                   ' The third argument carries details, and a line that has them enables
                   ' btMoreDetails.
                   write("a line with details", VELVIVANLogLevel.Information, "the details")
                   Assert.True(TraceWindow.btMoreDetails.Enabled)
                   Dim caption As String = ""
                   ' The watch starts before the click because the details box is modal:
                   ' PerformClick returns only after the callback closes the box, so caption is
                   ' filled in by the time of the assert.
                   Ui.WhenShown("Error details", Sub(box)
                                                     caption = box.Text
                                                     box.Close()
                                                 End Sub)
                   TraceWindow.btMoreDetails.PerformClick()
                   Assert.Equal("Error details", caption)
                   ' A later line without details must disable the button again.
                   write("a line without details")
                   Assert.False(TraceWindow.btMoreDetails.Enabled)
               End Sub)
    End Sub

    Private Sub ReportOneOfEach()
        reportApplicationError("bad input")
        reportException("file missing")
        reportCriticalError("cannot go on")
    End Sub

    <Fact>
    Public Sub ReportsNameTheCallerAndAreCounted()
        Ui.Run(Sub()
                   StartTracing(VELVIVANLogLevel.Exception)
                   ' The counters are shared, so they are zeroed here so each report must raise
                   ' its own count by exactly one.
                   ErrorCount = 0
                   ExceptionCount = 0
                   CriticalCount = 0
                   ReportOneOfEach()
                   ' Skip(Count - 3) keeps the last three lines, one per report, in the order they
                   ' were called.
                   Dim last As List(Of String) = Lines().Skip(Lines.Count - 3).ToList
                   Assert.EndsWith("VelvivanLoggerTests>>ReportOneOfEach error: bad input", last(0))
                   Assert.EndsWith("VelvivanLoggerTests>>ReportOneOfEach exception: file missing", last(1))
                   ' A critical report is written with the word error, like an application error,
                   ' yet it must raise CriticalCount.
                   Assert.EndsWith("VelvivanLoggerTests>>ReportOneOfEach error: cannot go on", last(2))
                   Assert.Equal({1, 1, 1}, {ErrorCount, ExceptionCount, CriticalCount})
               End Sub)
    End Sub

    <Fact>
    Public Sub DebugWriteWritesOnlyOnceEnabled()
        Ui.Run(Sub()
                   StartTracing(VELVIVANLogLevel.Exception)
                   EnableDebugWrite(False)
                   DebugWrite("a hidden debug line")
                   EnableDebugWrite(True)
                   DebugWrite("a shown debug line")
                   EnableDebugWrite(False)
                   Assert.DoesNotContain(Lines(), Function(l) l.EndsWith("a hidden debug line"))
                   Assert.EndsWith("a shown debug line", Lines().Last)
               End Sub)
    End Sub

    <Fact>
    Public Sub TheLogFileIsNamedInTheWindowAndTakesEveryLineWithTracingOnOrOff()
        Ui.Run(Sub()
                   StartTracing(VELVIVANLogLevel.Exception)
                   LogFileOn = True
                   Dim line As String = "a logged line " & Guid.NewGuid.ToString
                   write(line)
                   Dim logFilename As String = TraceWindow.tbLogFilename.Text
                   ' The file name must be this root followed by eight digits, an underscore, six
                   ' digits and .txt, for example root & "12345678_123456.txt".
                   Dim root As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & LogFileRoot
                   Assert.Matches("^\d{8}_\d{6}\.txt$", logFilename.Substring(root.Length))
                   Assert.StartsWith(root, logFilename)
                   ' Closing the window turns tracing off, as the cancel test checks, yet the next
                   ' line must still reach the log file.
                   TraceWindow.Close()
                   Dim untraced As String = "an untraced line " & Guid.NewGuid.ToString
                   write(untraced)
                   ' FileShare.ReadWrite lets the test read the file while the logger may still
                   ' have it open for writing.
                   Using reader As New IO.StreamReader(New IO.FileStream(logFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
                       Dim logged As String = reader.ReadToEnd
                       Assert.Contains(line, logged)
                       Assert.Contains(untraced, logged)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub TheLevelButtonsChangeAndSaveTheLevel()
        Ui.Run(Sub()
                   StartTracing(VELVIVANLogLevel.Exception)
                   write("a line to open the window")
                   TraceWindow.RBCritical.PerformClick()
                   Assert.Equal(VELVIVANLogLevel.Critical, TraceLevel)
                   Assert.Equal(VELVIVANLogLevel.Critical, CType(Saved.TraceLevel, VELVIVANLogLevel))
                   ' The All button must set the level to Information, both in memory and in the
                   ' saved settings.
                   TraceWindow.RBAll.PerformClick()
                   Assert.Equal(VELVIVANLogLevel.Information, TraceLevel)
                   Assert.Equal(VELVIVANLogLevel.Information, CType(Saved.TraceLevel, VELVIVANLogLevel))
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearMarkerAndCopyWorkOnTheLines()
        Ui.Run(Sub()
                   StartTracing(VELVIVANLogLevel.Exception)
                   write("a line to open the window")
                   TraceWindow.BTClear.PerformClick()
                   write("a line to clear", VELVIVANLogLevel.Information, "its details")
                   ' The second clear removes the line with details, which is why btMoreDetails
                   ' must be disabled afterwards.
                   TraceWindow.BTClear.PerformClick()
                   Assert.Empty(Lines())
                   TraceWindow.btMarker.PerformClick()
                   ' The marker adds exactly one line, which contains a row of equal signs.
                   Assert.Contains("==================", Lines().Single)
                   Assert.False(TraceWindow.btMoreDetails.Enabled)
                   TraceWindow.BTCopyToClipboard.PerformClick()
                   ' The copied text is a title, an underline and a blank line, then each line
                   ' followed by a line break.
                   Assert.Equal("Trace Information" & vbCrLf & "==========================" & vbCrLf & vbCrLf & Lines().Single & vbCrLf, Clipboard.GetText)
               End Sub)
    End Sub

    <Fact>
    Public Sub CancelTracingAndClosingTurnTracingOffAndSaveIt()
        Ui.Run(Sub()
                   StartTracing(VELVIVANLogLevel.Exception)
                   write("a line to open the window")
                   ' Cancel must close the window, turn tracing off and save that setting.
                   TraceWindow.BTCancelTracing.PerformClick()
                   Assert.Null(TraceWindow)
                   Assert.False(TracingOn)
                   Assert.False(Saved.TracingOn)

                   StartTracing(VELVIVANLogLevel.Exception)
                   write("a line to open the window again")
                   Dim window As velvivanLogger = TraceWindow()
                   ' The location set just before closing must be saved as the window's location.
                   window.Location = New Point(40, 50)
                   window.Close()
                   Assert.False(TracingOn)
                   Assert.False(Saved.TracingOn)
                   Assert.Equal(New Point(40, 50), Saved.Location)
               End Sub)
    End Sub

    <Fact>
    Public Sub SettingsSetFromCodeAreSaved()
        Ui.Run(Sub()
                   ' Setting these members from code must store them in the settings even when no
                   ' window is open.
                   TracingOn = True
                   TraceLevel = VELVIVANLogLevel.Application
                   LogFileOn = False
                   Assert.True(Saved.TracingOn)
                   Assert.Equal(CInt(VELVIVANLogLevel.Application), Saved.TraceLevel)
                   Assert.False(Saved.LoggingOn)
                   LogFileOn = True
                   Assert.True(Saved.LoggingOn)
               End Sub)
    End Sub

End Class
