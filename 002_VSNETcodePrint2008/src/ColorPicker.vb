Namespace Global.Belvenex.ColorPicker

    Public Class ColorEventArgs
        Inherits EventArgs

        Public ReadOnly Property Color As System.Drawing.Color

        Public Sub New(ByVal Color As System.Drawing.Color)
            Me.Color = Color
        End Sub
    End Class

    ''' <summary>
    ''' A colour swatch of the Options form. A click opens the colour dialog; a chosen colour is
    ''' shown and raises ColorChanged. Setting Color from code raises nothing.
    ''' </summary>
    Public Class ColorPicker
        Inherits Button

        Private m_Color As System.Drawing.Color

        Public Event ColorChanged(ByVal sender As Object, ByVal e As ColorEventArgs)

        Public Property Color As System.Drawing.Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As System.Drawing.Color)
                m_Color = value
                BackColor = System.Drawing.Color.FromArgb(255, value)
            End Set
        End Property

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Using dlg As New ColorDialog With {.Color = m_Color}
                If dlg.ShowDialog(Me) = DialogResult.OK Then
                    Color = dlg.Color
                    RaiseEvent ColorChanged(Me, New ColorEventArgs(dlg.Color))
                End If
            End Using
        End Sub

    End Class

End Namespace
