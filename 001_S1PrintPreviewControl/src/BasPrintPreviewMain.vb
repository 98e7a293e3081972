''' <summary>
''' Shared definitions of the preview control: the kinds of connecting line drawn beside a source line,
''' tracing, and error reporting.
''' </summary>
Public Module BasPrintPreviewMain

    ''' <summary>
    ''' The part of a connecting line drawn on one source line. The e* and *_LINE names are the ones the
    ''' add-in uses for the same kinds.
    ''' </summary>
    Public Enum LineConnectionType
        None = 0
        Open = 1
        OpenClose = 2
        Continuous = 3
        Close = 4
        eNone = None
        eStart = Open
        eMiddle = OpenClose
        eEnd = Close
        INDENTED_LINE = None
        START_LINE = Open
        MIDDLE_LINE = OpenClose
        END_LINE = Close
        Closed = None
    End Enum

    ''' <summary>
    ''' Writes trace lines to System.Diagnostics.Trace.
    ''' </summary>
    Public NotInheritable Class TraceLog
        Public Shared Sub Log(ByVal Component As String, ByVal Context As String, ByVal Message As String)
            System.Diagnostics.Trace.WriteLine(Component & ": " & Context & " " & Message)
        End Sub
        Public Shared Sub Write(ByVal Component As String, ByVal Context As String, ByVal Message As String)
            Log(Component, Context, Message)
        End Sub
    End Class

    Friend App_Graphics As System.Drawing.Graphics

    ''' <summary>
    ''' The resource table is not in the repository: like My.StringResolver, this returns an opaque marker
    ''' of the name.
    ''' </summary>
    Friend Function GetResourceString(ByVal Name As String) As String
        Return "#" & Name
    End Function

    ''' <summary>
    ''' The first control below Parent (at any depth) of the given type, or Nothing.
    ''' </summary>
    Friend Function C1FindControlOfType(ByVal Parent As System.Windows.Forms.Control, ByVal ControlType As System.Type) As System.Windows.Forms.Control
        For Each c As System.Windows.Forms.Control In Parent.Controls
            If ControlType.IsInstanceOfType(c) Then Return c
            Dim found As System.Windows.Forms.Control = C1FindControlOfType(c, ControlType)
            If Not found Is Nothing Then Return found
        Next
        Return Nothing
    End Function

    Friend Sub C1Log(ByVal ex As System.Exception, ByVal ProcedureName As String)
        TraceLog.Log("S1PrintPreviewControl", ProcedureName, ex.ToString())
    End Sub

    Friend Sub ShowError(ByVal ex As System.Exception, ByVal ProcedureName As String)
        C1Log(ex, ProcedureName)
        MsgBox(ProcedureName & ": " & ex.Message, MsgBoxStyle.Exclamation)
    End Sub

End Module
