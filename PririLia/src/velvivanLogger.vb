' Keeps one shared trace window, an optional timestamped log file and per-level counters behind
' shared methods, so callers log through write and the report helpers without holding an instance.
' Each call to write opens the log file on first need and compares the message level with the
' current trace level. A line that passes gets the time as a prefix and is added to the window
' list and appended to the file. Tracing, file logging and trace level are read from My.Settings
' at startup and written back whenever a property setter, radio button or form close changes them.
Imports System.IO

''' <summary>
''' The class is itself the trace form; with a private constructor, the only instances are the ones
''' the shared members create and keep in theTraceWindow.
''' </summary>
Public Class velvivanLogger
    ''' <summary>
    ''' The numeric values matter: write lets a line through only when its value is at or below the
    ''' current trace level.
    ''' </summary>
    Public Enum VELVIVANLogLevel
        Information = 0
        Application = 1
        Critical = 2
        Exception = 3
    End Enum
    ''' <summary>
    ''' Prefix of the log file name under the user's Documents folder; a change only affects files
    ''' opened afterwards, since the writer is created once.
    ''' </summary>
    Public Shared LogFileRoot As String = "eaFormsLogFile"

    Private Shared debugWriteFlag As Boolean = False
    ''' <summary>
    ''' Created when the class is first used; write and EnsureTraceWindowAvailable replace it when
    ''' it is Nothing or disposed.
    ''' </summary>
    Private Shared theTraceWindow As New velvivanLogger
    Private Shared _logFileNameRoot As String = ""
    Private Shared _logFileName As String = ""
    ''' <summary>
    ''' These initial values come from My.Settings and are read again in the constructor, so each
    ''' new window picks up the saved state.
    ''' </summary>
    Private Shared _LogFileOn As Boolean = My.Settings.LoggingOn
    Private Shared _TracingOn As Boolean = My.Settings.TracingOn
    Private Shared _TraceLevel As VELVIVANLogLevel = My.Settings.TraceLevel
    Private Shared _criticalcount As Integer = 0
    Private Shared _errorcount As Integer = 0
    Private Shared _exceptioncount As Integer = 0
    Private Shared _infocount As Integer = 0
    ''' <summary>
    ''' Opened by the first write while file logging is on and then kept for the session; AutoFlush
    ''' pushes each line to disk at once.
    ''' </summary>
    Private Shared myStreamWriter As StreamWriter
    ''' <summary>
    ''' Maps a trace list index to its extra details text; it is cleared together with the list so
    ''' the indices stay aligned.
    ''' </summary>
    Private detailsDictionary As New Dictionary(Of Integer, String)

    Private Sub New()
        InitializeComponent()
        _TracingOn = My.Settings.TracingOn
        _TraceLevel = CType(My.Settings.TraceLevel, VELVIVANLogLevel)
        _LogFileOn = My.Settings.LoggingOn
    End Sub

    '-----------------------------------------------------------------
    ' Public methods of VELVIVANLogger class
    '-----------------------------------------------------------------
    Public Shared Sub ShowTraceWindow(ByVal pShow As Boolean)
        ' Showing first makes sure a live window exists; hiding does not, so hiding with no window
        ' does nothing.
        If (pShow) Then
            EnsureTraceWindowAvailable()
            ShowWindow(True)
        Else
            ShowWindow(False)
        End If

    End Sub

    Private Shared Sub EnsureTraceWindowAvailable()
        ' A window closed after Show is disposed and cannot be shown again, so a fresh one
        ' replaces it, with an empty trace list.
        If Not (theTraceWindow Is Nothing) Then
            If theTraceWindow.IsDisposed Then
                theTraceWindow = New velvivanLogger
            End If
        Else
            theTraceWindow = New velvivanLogger
        End If
    End Sub

    Private Shared Sub ShowWindow(ByVal pShow As Boolean)
        If (theTraceWindow Is Nothing) Then
            Exit Sub
        End If

        If (pShow) Then
            theTraceWindow.Show()
        Else
            theTraceWindow.Hide()
        End If
    End Sub

    Public Shared Sub EnableDebugWrite(ByVal pState As Boolean)
        debugWriteFlag = pState
    End Sub

    ''' <summary>
    ''' Diagnostic lines can be switched on and off as a group; when on they go through write at
    ''' Information level and are filtered like any other line.
    ''' </summary>
    Public Shared Sub DebugWrite(ByVal pInfo As String)
        If (debugWriteFlag) Then
            write(pInfo)
        End If
    End Sub

    Public Shared Sub write(ByVal s As String,
                            Optional ByVal level As VELVIVANLogLevel = VELVIVANLogLevel.Information,
                            Optional ByVal details As String = "")
        Try
            ' Counted on every call, before any filtering, so InfoCount counts calls rather than
            ' lines shown; the header check below depends on this.
            _infocount += 1
            ' Does writing trace line depend on trace level?
            ' Yes
            If (theTraceWindow Is Nothing) Then
                theTraceWindow = New velvivanLogger
            End If
            'Ensure log file is opened
            If _LogFileOn And myStreamWriter Is Nothing Then
                ' The name joins the Documents path, LogFileRoot and a yyyyMMdd_HHmmss stamp, so
                ' each session gets its own file; the True argument appends if that file already
                ' exists.
                _logFileNameRoot = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & LogFileRoot
                _logFileName = _logFileNameRoot & String.Format("{0:yyyyMMdd_HHmmss}.txt", DateTime.Now)
                myStreamWriter = New StreamWriter(_logFileName, True, System.Text.Encoding.UTF8)
                myStreamWriter.AutoFlush = True
                myStreamWriter.WriteLine("Starting log file session @ " & Now.ToString)
                theTraceWindow.tbLogFilename.Text = _logFileName
            End If
            ' Example: with the trace level at Application (1), an Information (0) or Application
            ' (1) line passes while a Critical (2) line is dropped from both the window and the
            ' file.
            If (level <= _TraceLevel) Then
                ' Should trace to list
                '  then we further filter on trace level
                s = CStr(Now) & " -  " & s
                If (_TracingOn) Then
                    ' Show window
                    Call EnsureTraceWindowAvailable()
                    If InfoCount = 1 Then
                        Dim company As String = My.Application.Info.CompanyName
                        Dim copyright As String = My.Application.Info.Copyright
                        Dim osV = Environment.OSVersion.ToString
                        Dim machineName = "Machine Name = " + Environment.MachineName
                        theTraceWindow.LBTrace.Items.Add(copyright)
                        theTraceWindow.LBTrace.Items.Add(company)
                        theTraceWindow.LBTrace.Items.Add(osV)
                        theTraceWindow.LBTrace.Items.Add(machineName)

                    End If
                    theTraceWindow.LBTrace.Items.Add(s)
                    ' Selecting the new last line raises LBTrace_SelectedIndexChanged, which
                    ' disables the details button because nothing is stored for that index yet;
                    ' addDetails below turns it back on.
                    theTraceWindow.LBTrace.SelectedIndex = theTraceWindow.LBTrace.Items.Count - 1
                    If details <> "" Then
                        theTraceWindow.addDetails(details)
                    End If
                    theTraceWindow.Refresh()
                End If
                '
                ' Also write information to a file if required, whether or not tracing is on
                If _LogFileOn And Not myStreamWriter Is Nothing Then
                    ' With this vbCrLf plus the line end from WriteLine, each entry is followed by
                    ' an empty line in the file.
                    s = s & vbCrLf
                    myStreamWriter.WriteLine(s)
                    theTraceWindow.tbLogFilename.Text = _logFileName
                End If
                ' Keeps the window's visibility in step with _TracingOn after every accepted line.
                ShowWindow(_TracingOn)
            End If
        Catch ex As Exception
            ' Logging failures go only to the debugger output, so they never reach the caller.
            Debug.Write(ex.ToString)
        End Try
    End Sub
    Private Sub addDetails(ByVal s As String)
        btMoreDetails.Enabled = True
        ' Called right after the line is added, so Count - 1 is that line's index; Add throws on a
        ' duplicate index, which clearing both collections together avoids.
        detailsDictionary.Add(LBTrace.Items.Count - 1, s)
    End Sub
    Public Shared Sub reportApplicationError(ByVal s As String, Optional ByVal errorString As String = "")
        Try
            _errorcount += 1
            ' Define string for information helpers
            Dim strIsWhat As String
            Dim strWhereAmI As String
            ' Frame 0 is this method and frame 1 its caller, so a call from method Save in class
            ' Orders is logged as Orders>>Save error: followed by the message.
            Dim st As New StackTrace()
            strWhereAmI = st.GetFrame(1).GetMethod.Name
            strIsWhat = st.GetFrame(1).GetMethod.ReflectedType.Name
            write(strIsWhat & ">>" & strWhereAmI & " error: " & s, VELVIVANLogLevel.Application, errorString)
        Catch ex As Exception
            ' If the caller lookup fails, the failure itself is recorded as a Critical line with
            ' the exception text as its details.
            write("VELVIVANLogger: reportApplication exception", VELVIVANLogLevel.Critical, ex.ToString)
        End Try
    End Sub
    Public Shared Sub reportException(ByVal s As String, Optional ByVal errorString As String = "")
        Try
            _exceptioncount += 1
            ' Define string for information helpers
            Dim strIsWhat As String
            Dim strWhereAmI As String
            ' Same caller lookup as reportApplicationError; the line is written at Application
            ' level with the word exception in its text.
            Dim st As New StackTrace()
            strWhereAmI = st.GetFrame(1).GetMethod.Name
            strIsWhat = st.GetFrame(1).GetMethod.ReflectedType.Name
            write(strIsWhat & ">>" & strWhereAmI & " exception: " & s, VELVIVANLogLevel.Application, errorString)
        Catch ex As Exception
            write("VELVIVANLogger: reportException exception", VELVIVANLogLevel.Critical, ex.ToString)
        End Try
    End Sub
    Public Shared Sub reportCriticalError(ByVal s As String, Optional ByVal errorString As String = "")
        Try
            _criticalcount += 1
            ' Define string for information helpers
            Dim strIsWhat As String
            Dim strWhereAmI As String
            ' Written at Critical (2), so it passes only when the trace level is Critical or
            ' Exception.
            Dim st As New StackTrace()
            strWhereAmI = st.GetFrame(1).GetMethod.Name
            strIsWhat = st.GetFrame(1).GetMethod.ReflectedType.Name
            write(strIsWhat & ">>" & strWhereAmI & " error: " & s, VELVIVANLogLevel.Critical, errorString)
        Catch ex As Exception
            write("VELVIVANLogger: Error reporting error", VELVIVANLogLevel.Critical, ex.ToString)
        End Try
    End Sub
    Private Shared Sub outputInfo()
        Try
            Dim copyright As String = My.Application.Info.Copyright
            Dim company As String = My.Application.Info.CompanyName
            Dim osV = Environment.OSVersion.ToString
            Dim machineName = "Machine Name = " + Environment.MachineName

            ' Each line uses the current trace level, which always satisfies the level check in
            ' write.
            write(copyright, _TraceLevel)
            write(company, _TraceLevel)
            write(osV, _TraceLevel)
            write(machineName, _TraceLevel)
        Catch ex As Exception
            Debug.Write(ex.ToString)
        End Try

    End Sub

    '-----------------------------------------------------------------
    ' Getters and setters for VELVIVAN Logger class
    '-----------------------------------------------------------------
    Public Shared Property TracingOn As Boolean
        Get
            Return _TracingOn
        End Get
        Set
            ' Setting this saves the value at once and shows or hides the window to match.
            _TracingOn = Value
            My.Settings.TracingOn = Value
            My.Settings.Save()
            ShowTraceWindow(_TracingOn)
        End Set
    End Property

    Public Shared Property TraceLevel As VELVIVANLogLevel
        Get
            Return _TraceLevel
        End Get
        Set
            _TraceLevel = Value
            My.Settings.TraceLevel = Value
            My.Settings.Save()
        End Set
    End Property
    Public Shared Property LogFileOn As Boolean
        Get
            Return _LogFileOn
        End Get
        Set(value As Boolean)
            ' Turning logging on does not open the file here; the next write does, and until then
            ' the text box shows an empty name.
            _LogFileOn = value
            My.Settings.LoggingOn = value
            My.Settings.Save()
            If theTraceWindow IsNot Nothing Then
                theTraceWindow.tbLogFilename.Text = If(value, _logFileName, "Logging file not enabled")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting InfoCount back to 0 makes the next write count 1 again and re-add the header lines.
    ''' </summary>
    Public Shared Property InfoCount As Integer
        Get
            Return _infocount
        End Get
        Set(ByVal value As Integer)
            _infocount = value
        End Set
    End Property
    Public Shared Property ErrorCount As Integer
        Get
            Return _errorcount
        End Get
        Set(ByVal value As Integer)
            _errorcount = value
        End Set
    End Property
    Public Shared Property CriticalCount As Integer
        Get
            Return _criticalcount
        End Get
        Set(ByVal value As Integer)
            _criticalcount = value
        End Set
    End Property
    Public Shared Property ExceptionCount As Integer
        Get
            Return _exceptioncount
        End Get
        Set(ByVal value As Integer)
            _exceptioncount = value
        End Set
    End Property
    '--------------------------------------------------
    ' Private methods for VELVIVANLogger GUI
    '--------------------------------------------------
    Private Sub velvivanLogger_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Goes through the property, so the off state is saved and ShowTraceWindow(False) hides
        ' the window.
        TracingOn = False
    End Sub
    ' =====================================================================
    ' Description:
    '       Initialise form
    ' =====================================================================
    Private Sub VELVIVANLogger_Load( _
                    ByVal sender As System.Object, _
                    ByVal e As System.EventArgs _
                    ) Handles MyBase.Load

        Me.Text = "DorviBex Logger"
        Me.Location = My.Settings.Location
        tbLogFilename.Text = "No log file"
        ' Checking a radio button here raises its CheckedChanged handler, which saves the same
        ' level again and enables the marker button.
        Select Case _TraceLevel
            Case VELVIVANLogLevel.Critical
                RBCritical.Checked = True
                btMarker.Enabled = True
            Case VELVIVANLogLevel.Application
                RBApplication.Checked = True
                btMarker.Enabled = True
            Case VELVIVANLogLevel.Information
                RBAll.Checked = True
                btMarker.Enabled = True
            Case VELVIVANLogLevel.Exception
                RBException.Checked = True
                btMarker.Enabled = True
        End Select
    End Sub

    'Handle form closing - ensure settings are saved in user.config file ready for next program run
    Private Sub velvivanLogger_FormClosed( _
                    ByVal sender As System.Object, _
                    ByVal e As System.Windows.Forms.FormClosedEventArgs _
                    ) Handles Me.FormClosed
        ' Saves the window position and the three switches so the next run starts in the same
        ' state.
        My.Settings.Location = Me.Location
        My.Settings.LoggingOn = _LogFileOn
        My.Settings.TracingOn = _TracingOn
        My.Settings.TraceLevel = _TraceLevel
        My.Settings.Save()
    End Sub

    Private Sub BTCancelTracing_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles BTCancelTracing.Click
        ' Clearing the reference first means the FormClosing path finds no window to hide; the
        ' next write or ShowTraceWindow(True) builds a new one.
        theTraceWindow = Nothing
        _TracingOn = False
        Me.Close()
    End Sub

    Private Sub BTClear_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles BTClear.Click
        LBTrace.Items.Clear()
        ' The details are keyed by line index, so they go with the lines.
        detailsDictionary.Clear()
    End Sub


    Private Sub RBException_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBException.CheckedChanged
        ' Each radio handler updates the shared level that write reads and saves it to settings
        ' immediately.
        _TraceLevel = VELVIVANLogLevel.Exception
        My.Settings.TraceLevel = VELVIVANLogLevel.Exception
        My.Settings.Save()
        btMarker.Enabled = True
    End Sub

    Private Sub RBCritical_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBCritical.CheckedChanged
        _TraceLevel = VELVIVANLogLevel.Critical
        My.Settings.TraceLevel = VELVIVANLogLevel.Critical
        My.Settings.Save()
        btMarker.Enabled = True
    End Sub

    Private Sub RBApplication_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBApplication.CheckedChanged
        _TraceLevel = VELVIVANLogLevel.Application
        My.Settings.TraceLevel = VELVIVANLogLevel.Application
        My.Settings.Save()
        btMarker.Enabled = True
    End Sub

    Private Sub RBAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBAll.CheckedChanged
        _TraceLevel = VELVIVANLogLevel.Information
        My.Settings.TraceLevel = VELVIVANLogLevel.Information
        My.Settings.Save()
        btMarker.Enabled = True
    End Sub

    Private Sub BTCopyToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTCopyToClipboard.Click
        Dim s As String = "Trace Information" & vbCrLf & "==========================" & vbCrLf & vbCrLf
        Dim traceLine As String

        ' Items are added only as strings by write, so each one converts directly into the copied
        ' text.
        For Each traceLine In LBTrace.Items
            s = s & traceLine & vbCrLf
        Next
        Clipboard.Clear()
        Clipboard.SetText(s)

    End Sub

    Private Sub btMoreDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMoreDetails.Click
        ' Details appear only for a selected line that has a stored entry; any other click does
        ' nothing.
        Dim currentIndex As Integer = LBTrace.SelectedIndex
        ' SelectedIndex -1, meaning nothing is selected, is skipped.
        If currentIndex <> -1 Then
            If detailsDictionary.ContainsKey(currentIndex) Then
                MsgBox(detailsDictionary(currentIndex), MsgBoxStyle.SystemModal, "Error details")
            End If
        End If
    End Sub

    Private Sub btMarker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMarker.Click
        Try
            ' Information is the lowest value, so this separator line passes the level check at
            ' any trace level.
            write("================== " & DateTime.Now.ToString() & "======================", VELVIVANLogLevel.Information)
        Catch ex As Exception
            Debug.Write(ex.ToString)
        End Try

    End Sub

    Private Sub LBTrace_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBTrace.SelectedIndexChanged
        Dim currentIndex As Integer = LBTrace.SelectedIndex
        ' The button is enabled only when the selected line has stored details.
        btMoreDetails.Enabled = If(currentIndex <> -1, _
                                detailsDictionary.ContainsKey(currentIndex),
                                False)
    End Sub
End Class
