' Shows a progress window with three bars (project, project item, member) and a separate feedback
' panel with a bar running from 1 to 100. Callers open a meter with StartProgress, which sets its
' range and title, move it forward with ShowProgress and close it with EndProgress. SetTitle,
' SetSubTitle and the write-only properties change only text and leave the bars as they are. Each
' of the five progress methods swallows any exception, so a display error never reaches the
' caller. The Cancel button only raises Cancelled; stopping the work is left to whoever handles
' the event.
Option Compare Text
Option Strict On
Option Explicit On
Public Class frmProgress
    ''' <summary>
    ''' Raised only by the Cancel button, and always with True.
    ''' </summary>
    Public Event Cancelled(ByVal ShowOutput As Boolean)

    Friend Sub StartProgress(ByVal ProgressMeter As Main.enProgressMeter, ByVal Max As Long, ByVal Title As String)
        Dim pb As ProgressBar = Nothing
        Dim txtObjectName As TextBox = Nothing

        Try
            Select Case ProgressMeter
                Case Main.enProgressMeter.pmPROJECT
                    pb = pbrProject
                    txtObjectName = txtProject
                    pnlProgress.Visible = True
                    pnlFeedback.Visible = False

                Case Main.enProgressMeter.pmPROJECT_ITEM
                    pb = pbrProjectItem
                    txtObjectName = txtProjectItem
                    pnlProgress.Visible = True
                    pnlFeedback.Visible = False

                Case Main.enProgressMeter.pmMEMBER
                    pb = pbrMember
                    txtObjectName = txtMember
                    pnlProgress.Visible = True
                    pnlFeedback.Visible = False
                    pbrMember.Visible = True
                    txtMember.Visible = True
                    lblMember.Visible = True

                Case Main.enProgressMeter.pmFEEDBACK
                    pnlProgress.Visible = True
                    pnlFeedback.Visible = True
                    lblFeedbackSubTitle.Text = ""
                    If Title <> "" Then
                        lblFeedbackTitle.Text = Title & ". Please wait..."
                    End If
                    ' Both panels are visible at this point, so the feedback panel has to be
                    ' brought in front to be seen.
                    Me.pnlFeedback.BringToFront()

                    Main.DoEvents()

            End Select

            If ProgressMeter = Main.enProgressMeter.pmFEEDBACK Then
                With pbrGenerate
                    .Minimum = 1
                    .Maximum = 100
                    .Visible = True
                    .Value = 1
                    .Step = 1
                End With

            Else
                Dim lProgressMaximum As Long
                ' The range runs from 1 to Max + 1 because ShowProgress sets only values below
                ' Maximum. For example, Max = 10 gives Maximum 11, so a value of 10 can still be
                ' shown.
                lProgressMaximum = Max + 1

                ' A Max of 0 or less still gives a range of 1 to 2, which keeps Minimum below
                ' Maximum.
                If lProgressMaximum <= 1 Then lProgressMaximum = 2

                With pb
                    .Minimum = 1
                    ' If the value is beyond Integer range, CInt throws and the Catch leaves the
                    ' bar half set up.
                    .Maximum = CInt(lProgressMaximum)
                    .Visible = True
                    .Value = 1
                    .Step = 1
                End With

                ' Only the bar meters take the title here. The feedback title was set above, and
                ' only when it was not empty.
                txtObjectName.Text = Title
            End If

        Catch ex As Exception
        End Try

    End Sub

    Friend Sub ShowProgress(ByVal ProgressMeter As Main.enProgressMeter, ByVal CurrentValue As Integer, ByVal SubTitle As String)
        Dim pb As ProgressBar = Nothing
        Dim txtObjectName As TextBox = Nothing

        Try
            Select Case ProgressMeter
                Case Main.enProgressMeter.pmPROJECT
                    pb = pbrProject
                    txtObjectName = txtProject

                Case Main.enProgressMeter.pmPROJECT_ITEM
                    pb = pbrProjectItem
                    txtObjectName = txtProjectItem

                Case Main.enProgressMeter.pmMEMBER
                    pb = pbrMember
                    txtObjectName = txtMember

                Case Main.enProgressMeter.pmFEEDBACK
                    If SubTitle <> "" Then
                        lblFeedbackSubTitle.Text = SubTitle
                    End If
                    ' Values outside the bar range of 1 to 100 are held to the nearest end.
                    pbrGenerate.Value = Math.Max(pbrGenerate.Minimum, Math.Min(pbrGenerate.Maximum, CurrentValue))
                    ' Clearing pb keeps the bar update below from also acting on the feedback
                    ' meter.
                    pb = Nothing
            End Select

            ' Zero is raised to 1 because every bar's Minimum is 1. A negative value still throws,
            ' and the Catch absorbs it.
            If CurrentValue = 0 Then CurrentValue = 1

            If Not pb Is Nothing Then
                ' Values at or above Maximum are ignored. With Maximum 11, the value 10 is shown
                ' and 11 is dropped.
                If CurrentValue < pb.Maximum Then
                    pb.Value = CInt(CurrentValue)
                End If
            End If

            Main.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only the project and feedback meters hide panels; ending the item or member meter does
    ''' nothing. The bars keep their last values.
    ''' </summary>
    Friend Sub EndProgress(ByVal ProgressMeter As Main.enProgressMeter)
        Dim pb As ProgressBar = Nothing

        Try
            Select Case ProgressMeter
                Case Main.enProgressMeter.pmPROJECT
                    pb = pbrProject
                    pnlProgress.Visible = False

                Case Main.enProgressMeter.pmFEEDBACK
                    pnlFeedback.Visible = False
                    pnlProgress.Visible = False

                Case Main.enProgressMeter.pmPROJECT_ITEM
                Case Main.enProgressMeter.pmMEMBER

            End Select
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub SetTitle(ByVal ProgressMeter As Main.enProgressMeter, ByVal Title As String)

        Dim txtObjectName As TextBox = Nothing

        Try
            ' An empty title leaves the text unchanged. A Nothing title makes Equals throw, and
            ' the Catch absorbs it.
            If Not Title.Equals("") Then
                Select Case ProgressMeter
                    Case Main.enProgressMeter.pmPROJECT
                        txtProject.Text = Title

                    Case Main.enProgressMeter.pmPROJECT_ITEM
                        txtProjectItem.Text = Title

                    Case Main.enProgressMeter.pmMEMBER
                        txtMember.Text = Title

                    Case Main.enProgressMeter.pmFEEDBACK
                        lblFeedbackTitle.Text = Title
                End Select
            End If

        Catch ex As Exception
        End Try

    End Sub

    Friend Sub SetSubTitle(ByVal ProgressMeter As Main.enProgressMeter, ByVal Text As String)

        Try
            ' Only the feedback meter has a subtitle, so the other meters ignore this call.
            If Not Text.Equals("") Then
                Select Case ProgressMeter
                    Case Main.enProgressMeter.pmFEEDBACK
                        lblFeedbackSubTitle.Text = Text
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        RaiseEvent Cancelled(True)
    End Sub

    ''' <summary>
    ''' These properties write the name boxes directly and leave the bar values untouched.
    ''' </summary>
    Friend WriteOnly Property setProjectName() As String
        Set(ByVal Value As String)
            txtProject.Text = Value

        End Set
    End Property

    Friend WriteOnly Property setProjectItemName() As String
        Set(ByVal Value As String)
            txtProjectItem.Text = Value

        End Set
    End Property

    Friend WriteOnly Property setMemberName() As String
        Set(ByVal Value As String)
            txtMember.Text = Value

        End Set
    End Property

    Private Sub frmProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both panels stay hidden until StartProgress shows them.
        pnlProgress.Visible = False
        pnlFeedback.Visible = False

        Me.Text = Main.g_ProductName & " " & Main.g_ProductVersion
    End Sub

    Private Sub frmProgress_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Runs on Shown rather than Load, after the form is first displayed.
        Main.g_objMessages.LoadFormControls(Me.Name, Me, True)
    End Sub


End Class
