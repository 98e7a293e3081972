' Builds the options form's designer controls when constructed and, on disposal, frees
' designer-held components before the base form cleans up.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Utils

Imports Microsoft.VisualBasic
Imports System
Imports System.drawing
Partial Public Class frmOptions
	Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim m_FontKeys As Collection = New Collection
    Dim m_colSource As Collection = New Collection

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are freed only on explicit disposal, not from the finalizer, and only if the
        ' designer created any.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
