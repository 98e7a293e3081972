Imports ShapesVB.Geometry

' Helpers that work on many shapes at once.
Public Module ShapeTools

    ' Adds up the areas of all shapes.
    Public Function TotalArea(ByVal shapes As IEnumerable(Of IShape)) As Double
        Dim total As Double = 0
        For Each s As IShape In shapes
            total += s.Area()
        Next
        Return total
    End Function

    ' Counts the shapes of one kind.
    Public Function CountOf(ByVal shapes As IEnumerable(Of IShape), ByVal kind As ShapeKind) As Integer
        Dim n As Integer = 0
        For Each s As IShape In shapes
            If s.Kind = kind Then n += 1
        Next
        Return n
    End Function

End Module
