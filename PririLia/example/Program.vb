''' <summary>
''' Shows what a caller of the logger does: it turns tracing and the log file on, writes at each
''' level, and leaves the trace window open until the user closes it.
''' </summary>
Module Program

    Sub Main()
        velvivanLogger.TracingOn = True
        velvivanLogger.LogFileOn = True
        velvivanLogger.TraceLevel = velvivanLogger.VELVIVANLogLevel.Exception

        velvivanLogger.write("An information line")
        velvivanLogger.write("An application line", velvivanLogger.VELVIVANLogLevel.Application)
        velvivanLogger.write("A critical line with details", velvivanLogger.VELVIVANLogLevel.Critical, "Select this line and press More details....")
        velvivanLogger.write("An exception line", velvivanLogger.VELVIVANLogLevel.Exception)

        velvivanLogger.EnableDebugWrite(True)
        velvivanLogger.DebugWrite("A debug line")

        velvivanLogger.reportApplicationError("the input was not valid", "What the application found")
        Try
            Throw New System.IO.FileNotFoundException("example.xml")
        Catch ex As Exception
            velvivanLogger.reportException(ex.Message, ex.ToString)
        End Try
        velvivanLogger.reportCriticalError("the example cannot go on")

        Application.Run(Application.OpenForms("velvivanLogger"))
    End Sub

End Module
