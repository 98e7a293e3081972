''' <summary>
''' Writes timestamped trace lines to a log file while the TraceCalls switch is enabled; otherwise
''' it only records state. All fields are Shared, so every instance shares the switches and the
''' current component, member and context. SetContext sets these before a routine's trace lines, and
''' LogTrace, which TraceMemberEntry and TraceMemberExit call, prefixes each line with the component
''' and member names. Each constructor call creates the switches again, replacing the shared ones.
''' </summary>
Friend Class clsTrace
    Private Shared m_TraceCalls As BooleanSwitch
    Private Shared m_TraceDetails As TraceSwitch
    Private Shared m_ComponentName As String
    Private Shared m_MemberName As String
    Private Shared m_Context As String

    Friend Sub New()
        'TraceCalls switch Is used To enable or disable tracing.
        'To enable, set to 1, to disable, set to 0.
        m_TraceCalls = New BooleanSwitch("TraceCalls", _
                           "Used for tracing procedure calls and exits")
        'TraceDetails switch Is used To enable different levels Of tracing.
        'To enable, set to 1, to disable, set to 0.
        m_TraceDetails = New TraceSwitch("TraceDetails", _
                           "Used for detailed tracing")

    End Sub
    ''' <summary>
    ''' Trace and SetTrace both set the switch at run time, overriding its configured value.
    ''' </summary>
    Friend Property Trace() As Boolean
        Get
            Return m_TraceCalls.Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_TraceCalls.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Logs Context right away. With the default empty string, the line holds only the time, the
    ''' component and the member name.
    ''' </summary>
    Friend Sub SetContext(ByVal Component As String, _
                          ByVal Member As String, _
                          Optional ByVal Context As String = "")
        m_ComponentName = Component
        m_MemberName = Member
        m_Context = Context
        LogTrace(Context)
    End Sub
    Friend Sub TraceMemberEntry(ByVal msg As String)
        If m_TraceCalls.Enabled Then
            LogTrace(m_ComponentName & " Enter " & _
                     m_MemberName & " " & msg)
        End If
    End Sub
    Friend Sub TraceMemberExit(ByVal msg As String)
        If m_TraceCalls.Enabled Then
            LogTrace(m_ComponentName & " Exit  " & _
                     m_MemberName & " " & msg)
        End If
    End Sub
    ''' <summary>
    ''' m_Context takes msg even when tracing is off. Each call opens the log for appending, writes
    ''' one line and closes the writer in Finally, so the line is on disk when the call returns. A
    ''' write failure shows a message box instead of throwing.
    ''' </summary>
    Friend Sub LogTrace(ByVal msg As String)
        m_Context = msg
        Dim w As System.IO.StreamWriter = Nothing

        If m_TraceCalls.Enabled Then
            Try
                w = System.IO.File.AppendText( _
                    "c:\vsnetcodeprint.log")
                w.WriteLine(Now & " " & m_ComponentName & vbTab & _
                            vbTab & m_MemberName & ": " & msg)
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
    Public WriteOnly Property SetTrace() As Boolean
        Set(ByVal value As Boolean)
            m_TraceCalls.Enabled = value
        End Set
    End Property
    Public Property Context() As String
        Get
            Return m_Context
        End Get
        Set(ByVal value As String)
            ' Setting Context also logs the new value.
            m_Context = value
            LogTrace(Context)
        End Set
    End Property
End Class
