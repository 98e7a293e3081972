Namespace Global.ctrlDecimal

    ''' <summary>
    ''' The decimal entry box of the Options form (margins, line-number step): a NumericUpDown whose
    ''' ValueChanged event hands over the new value. It is raised once the box is on screen (has its
    ''' handle), so the values the designer code sets while the form is built raise nothing.
    ''' </summary>
    Public Class ctrlDecimal
        Inherits NumericUpDown

        Public Shadows Event ValueChanged(ByVal value As Decimal)

        Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
            MyBase.OnValueChanged(e)
            If IsHandleCreated Then RaiseEvent ValueChanged(Value)
        End Sub

    End Class

End Namespace
