' Preview window that restores its saved position and size from the options when loaded, and on
' closing writes the position, size and preview zoom mode back and saves the options. A cancel
' click sets a flag that the preview control's long-operation handler reads to cancel the running
' operation, with messages pumped so the click can be handled meanwhile.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports C1.Win.C1Preview
Imports C1.C1Report

Friend Class frmPreview
	Inherits System.Windows.Forms.Form
    Const COMPONENT_NAME As String = "frmPreview"

	Private m_CancelOperation As Boolean

    Private Sub frmPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim stCallStack As String = ""
        Try

            Call g_objTrace.SetContext(COMPONENT_NAME, "frmPreview_Load", "")

            Dim strPreviewSettings As String

            strPreviewSettings = ""

            With Me
                Text = g_ProductDisplayName
            End With

            g_ClosePreview = False
            m_CancelOperation = False

            ' The appended comma turns a stored "10,20,300,400" into five items and an empty
            ' string into two, so restoring only happens when at least four values were saved.
            Dim arrSettings As String() = Split(g_objOptions.Preview.WindowCoordinates & ",", ",")
            If arrSettings.Length > 3 Then
                With Me
                    .Left = Integer.Parse(arrSettings(0))
                    .Top = Integer.Parse(arrSettings(1))
                    .Height = Integer.Parse(arrSettings(2))
                    .Width = Integer.Parse(arrSettings(3))
                    ' Negative positions are clamped to zero, while a height or width under 200 is
                    ' replaced by 400 or 500 rather than by 200.
                    If .Left < 0 Then .Left = 0
                    If .Top < 0 Then .Top = 0
                    If .Height < 200 Then .Height = 400
                    If .Width < 200 Then .Width = 500
                End With
            End If

        Catch ex As Exception
            ShowError(ex, stCallStack)
        End Try
    End Sub

    Private Sub frmPreview_Closing(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles MyBase.FormClosing
        ' Same order that load parses: left, top, height, width.
        g_objOptions.Preview.WindowCoordinates = Me.Left & "," & Me.Top & "," & Me.Height & "," & Me.Width
        g_objOptions.Preview.ZoomMode = Me.S1PrintPreviewControl.ZoomMode
        Me.S1PrintPreviewControl.Document = Nothing
        g_objOptions.SaveOptions()
    End Sub

    Private Sub S1PrintPreviewControl_LongOperation(ByVal sender As System.Object, ByVal e As C1.C1Preview.LongOperationEventArgs) Handles S1PrintPreviewControl.LongOperation
        If m_CancelOperation Then
            e.Cancel = True
        End If
        DoEvents()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_CancelOperation = True
    End Sub

    Private Sub frmPreview_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        g_objMessages.LoadFormControls(Me.Name, Me, True)
    End Sub
End Class
