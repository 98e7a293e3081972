Option Strict On

Imports System.Collections.Generic

Namespace Geometry

    ' The kinds of shape the tools know.
    Public Enum ShapeKind
        Circle = 1
        Square = 2
    End Enum

    ' A point on the drawing.
    Public Structure Point
        Public X As Integer
        Public Y As Integer
    End Structure

    ' What every shape can tell.
    Public Interface IShape
        ReadOnly Property Kind() As ShapeKind
        Function Area() As Double
    End Interface

    ' A circle around a centre point.
    Public Class Circle
        Implements IShape

#Region "Fields"
        Private m_Centre As Point
        Private m_Radius As Double
#End Region

        ' Makes a circle of the given radius.
        Public Sub New(ByVal centre As Point, ByVal radius As Double)
            m_Centre = centre
            m_Radius = radius
        End Sub

        ' The radius, never below zero.
        Public Property Radius() As Double
            Get
                Return m_Radius
            End Get
            Set(ByVal value As Double)
                m_Radius = Math.Max(0, value)
            End Set
        End Property

        Public ReadOnly Property Kind() As ShapeKind Implements IShape.Kind
            Get
                Return ShapeKind.Circle
            End Get
        End Property

        ' The area: pi times the radius squared.
        Public Function Area() As Double Implements IShape.Area
            Return Math.PI * m_Radius * m_Radius
        End Function
    End Class

End Namespace
