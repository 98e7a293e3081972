''' <summary>
''' Times one span at a time and appends the result to the same log file clsTrace writes, so timing
''' lines and trace lines interleave.
''' </summary>
Public Class clsStopwatch
#Region "Private Data Members"
    Private m_Stopwatch As New Stopwatch
    ''' <summary>
    ''' Shared, so each new instance replaces the switches for every instance.
    ''' </summary>
    Private Shared m_TraceCalls As BooleanSwitch
    Private Shared m_TraceDetails As TraceSwitch
    Private m_TraceListener As TextWriterTraceListener = _
                New TextWriterTraceListener("c:\" & _
                My.Application.Info.AssemblyName & ".log")
#End Region
    Friend Sub New()
        Trace.AutoFlush = True

        'TraceCalls switch Is used To enable or disable tracing.
        'To enable, set to 1, to disable, set to 0.
        m_TraceCalls = New BooleanSwitch("TraceCalls", _
                           "Used for tracing procedure calls and exits")

        'TraceDetails switch Is used To enable different levels Of tracing.
        'To enable, set to 1, to disable, set to 0.
        m_TraceDetails = New TraceSwitch("TraceDetails", _
                           "Used for detailed tracing")
    End Sub

#Region " Private Methods "
    Private Sub Log(ByVal message As String)
        Dim w As System.IO.StreamWriter = Nothing

        ' The file is opened and closed for each message. A failure shows a message box instead of
        ' throwing.
        If m_TraceCalls.Enabled Then
            Try
                w = System.IO.File.AppendText( _
                    "c:\vsnetcodeprint.log")
                w.WriteLine(Now & " " & message)
                ' Update the underlying file.
                w.Flush()
            Catch ex As Exception
                MsgBox("File could not be opened or written to." & _
                       vbCrLf & _
                       "Please verify that the filename is correct, " & _
                       "and that you have read permissions for the " & _
                       "desired directory." & vbCrLf & vbCrLf & _
                       "Exception: " & ex.Message)
            Finally
                If Not w Is Nothing Then
                    w.Close()
                End If

            End Try
        End If
    End Sub
#End Region

#Region " Public Methods "
    Public Sub Start()
        ' Start the perf timer.
        m_Stopwatch.Start()
    End Sub
    Public Sub LogElaspedTime(ByVal ComponentName As String, _
                              ByVal MemberName As String, _
                              ByVal TracePoint As String)
        ' Stop the perf timer.
        m_Stopwatch.Stop()
        Dim message As String
        With m_Stopwatch.Elapsed
            ' Milliseconds are divided by ten with integer division, so 456 ms gives 45, which
            ' is shown as 45 hundredths.
            message = _
                String.Format("{0:00}:{1:00}:{2:00}.{3:00}:  " & _
                              "{4}  {5}   {6}", _
                              .Hours, .Minutes, .Seconds, _
                              .Milliseconds \ 10, ComponentName, _
                              MemberName, TracePoint)
        End With
        ' The timer is reset after logging so the next Start begins at zero. Without the reset,
        ' spans would add up.
        Log(message)
        ' Reset the perf timer
        m_Stopwatch.Reset()

    End Sub
#End Region

End Class
