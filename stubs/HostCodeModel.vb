' Plain stand-in of the Visual Studio text and code model (EnvDTE TextDocument, EditPoint, TextSelection,
' FileCodeModel, CodeElement): computed from the file on disk with Roslyn; not the real thing.
Namespace VSHost

    ''' <summary>The text of one file, lines 1-based as in the editor (a trailing line break starts an empty last line).</summary>
    Public Class TextBuf
        Public ReadOnly Text As Microsoft.CodeAnalysis.Text.SourceText

        Public Sub New(path As String)
            Text = Microsoft.CodeAnalysis.Text.SourceText.From(IO.File.ReadAllText(path))
        End Sub

        Public ReadOnly Property LineCount As Integer
            Get
                Return Text.Lines.Count
            End Get
        End Property

        Public Function LineOf(position As Integer) As Integer
            Return Text.Lines.GetLineFromPosition(position).LineNumber + 1
        End Function

        ''' <summary>Lines First to ExclusiveEnd-1 with the breaks between them; throws outside the document.</summary>
        Public Function GetLines(first As Integer, exclusiveEnd As Integer) As String
            If first < 1 OrElse exclusiveEnd < first OrElse exclusiveEnd > LineCount + 1 Then
                Throw New ArgumentException("Line range " & first & "-" & exclusiveEnd & " is outside the document")
            End If
            If exclusiveEnd = first Then Return ""
            Return Text.ToString(Microsoft.CodeAnalysis.Text.TextSpan.FromBounds(Text.Lines(first - 1).Start, Text.Lines(exclusiveEnd - 2).End))
        End Function
    End Class

    ''' <summary>A point at the start of a line; serves as TextPoint, VirtualPoint and EditPoint.</summary>
    Public Class Pt
        Implements EnvDTE.EditPoint, EnvDTE.VirtualPoint
        Private ReadOnly m_Buf As TextBuf
        Private m_Line As Integer

        Public Sub New(buf As TextBuf, line As Integer)
            m_Buf = buf
            m_Line = line
        End Sub

        Public ReadOnly Property Line As Integer Implements EnvDTE.TextPoint.Line
            Get
                Return m_Line
            End Get
        End Property

        Public Function CreateEditPoint() As EnvDTE.EditPoint Implements EnvDTE.TextPoint.CreateEditPoint
            Return New Pt(m_Buf, m_Line)
        End Function

        Public Function GetLines(Start As Integer, ExclusiveEnd As Integer) As String Implements EnvDTE.EditPoint.GetLines
            Return m_Buf.GetLines(Start, ExclusiveEnd)
        End Function

        Public Sub StartOfDocument() Implements EnvDTE.EditPoint.StartOfDocument
            m_Line = 1
        End Sub

        ''' <summary>
        ''' The point moves to the start of the last line; in Visual Studio EndOfDocument moves it
        ''' to the very end of the text, after the last character.
        ''' </summary>
        Public Sub EndOfDocument() Implements EnvDTE.EditPoint.EndOfDocument
            m_Line = m_Buf.LineCount
        End Sub

        Public Sub MoveToPoint(Point As EnvDTE.TextPoint, Optional Extend As Boolean = False) Implements EnvDTE.EditPoint.MoveToPoint
            m_Line = Point.Line
        End Sub

        ''' <summary>
        ''' Offset is ignored, so the point stays at the start of Line; in Visual Studio the point
        ''' moves to that character offset within the line.
        ''' </summary>
        Public Sub MoveToLineAndOffset(Line As Integer, Offset As Integer, Optional Extend As Boolean = False) Implements EnvDTE.EditPoint.MoveToLineAndOffset
            If Line < 1 OrElse Line > m_Buf.LineCount Then Throw New ArgumentException("Line " & Line & " is outside the document")
            m_Line = Line
        End Sub
    End Class

    Public Class TextDoc
        Implements EnvDTE.TextDocument
        Private ReadOnly m_Buf As TextBuf

        Public Sub New(buf As TextBuf)
            m_Buf = buf
        End Sub

        Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE.TextDocument.StartPoint
            Get
                Return New Pt(m_Buf, 1)
            End Get
        End Property

        Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE.TextDocument.EndPoint
            Get
                Return New Pt(m_Buf, m_Buf.LineCount)
            End Get
        End Property
    End Class

    ''' <summary>Whole lines FirstLine..LastLine selected; the caret (ActivePoint) and TopPoint are on FirstLine. LastLine below FirstLine: nothing selected.</summary>
    Public Class Selection
        Implements EnvDTE.TextSelection
        Public ReadOnly Buf As TextBuf
        Public ReadOnly FirstLine As Integer
        Public ReadOnly LastLine As Integer

        Public Sub New(buf As TextBuf, firstLine As Integer, lastLine As Integer)
            Me.Buf = buf
            Me.FirstLine = firstLine
            Me.LastLine = lastLine
            If lastLine >= firstLine Then buf.GetLines(firstLine, lastLine + 1) ' throws for lines outside the document
        End Sub

        Public ReadOnly Property ActivePoint As EnvDTE.VirtualPoint Implements EnvDTE.TextSelection.ActivePoint, EnvDTE.TextSelection.TopPoint
            Get
                Return New Pt(Buf, FirstLine)
            End Get
        End Property

        Public Property Text As String Implements EnvDTE.TextSelection.Text
            Get
                Return If(LastLine < FirstLine, "", Buf.GetLines(FirstLine, LastLine + 1))
            End Get
            Set(value As String)
                ' Assigning Text always throws here; in Visual Studio it replaces the selected
                ' text in the editor.
                Throw New NotSupportedException("The stand-in does not edit text")
            End Set
        End Property
    End Class

    ''' <summary>A 1-based collection (index or name) of code elements.</summary>
    Public Class Elems
        Inherits Coll(Of EnvDTE.CodeElement)
        Implements EnvDTE.CodeElements

        Public ReadOnly Property Count As Integer Implements EnvDTE.CodeElements.Count
            Get
                Return List.Count
            End Get
        End Property

        Public Function Item(index As Object) As EnvDTE.CodeElement Implements EnvDTE.CodeElements.Item
            Return Find(index, Function(e) e.Name)
        End Function
    End Class

    Public Class CodeModel
        Implements EnvDTE.FileCodeModel
        Public Const LanguageVB As String = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
        Public Const LanguageCSharp As String = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
        Public ReadOnly Item As EnvDTE.ProjectItem
        Public ReadOnly Buf As TextBuf
        Private ReadOnly m_Language As String
        Private ReadOnly m_Elements As New Elems

        ''' <summary>Parses the file; VB full names start with the project's root namespace, as in Visual Studio.</summary>
        Public Sub New(item As EnvDTE.ProjectItem, buf As TextBuf, rootNamespace As String)
            Me.Item = item
            Me.Buf = buf
            If item.Name.EndsWith(".vb", StringComparison.OrdinalIgnoreCase) Then
                m_Language = LanguageVB
                Dim unit = DirectCast(Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText(buf.Text).GetRoot(), VbSyntax.CompilationUnitSyntax)
                Dim top As New List(Of Microsoft.CodeAnalysis.SyntaxNode)
                top.AddRange(unit.Options)
                top.AddRange(unit.Imports)
                top.AddRange(unit.Attributes)
                top.AddRange(unit.Members)
                AddVB(top, m_Elements, rootNamespace)
            Else
                m_Language = LanguageCSharp
                Dim unit = DirectCast(Microsoft.CodeAnalysis.CSharp.CSharpSyntaxTree.ParseText(buf.Text).GetRoot(), CsSyntax.CompilationUnitSyntax)
                Dim top As New List(Of Microsoft.CodeAnalysis.SyntaxNode)
                top.AddRange(unit.Usings)
                top.AddRange(unit.AttributeLists)
                top.AddRange(unit.Members)
                AddCS(top, m_Elements, "")
            End If
        End Sub

        Public ReadOnly Property Language As String Implements EnvDTE.FileCodeModel.Language
            Get
                Return m_Language
            End Get
        End Property

        Public ReadOnly Property CodeElements As EnvDTE.CodeElements Implements EnvDTE.FileCodeModel.CodeElements
            Get
                Return m_Elements
            End Get
        End Property

        ''' <summary>The innermost element of that kind around the point's line, or Nothing.</summary>
        Public Function CodeElementFromPoint(Point As EnvDTE.TextPoint, Scope As EnvDTE.vsCMElement) As EnvDTE.CodeElement Implements EnvDTE.FileCodeModel.CodeElementFromPoint
            Dim found As Elem = Nothing
            Dim walk As Action(Of Elems) = Sub(list)
                                               For Each e As Elem In list
                                                   If e.Kind = Scope AndAlso e.AttrLine <= Point.Line AndAlso Point.Line <= e.EndLine Then found = e
                                                   walk(e.Children)
                                               Next
                                           End Sub
            walk(m_Elements)
            ' When no element of that kind encloses the line, this stub returns Nothing; in Visual
            ' Studio CodeElementFromPoint throws a COMException instead.
            Return found
        End Function

        Private Function NewElem(kind As EnvDTE.vsCMElement, name As String, prefix As String, node As Microsoft.CodeAnalysis.SyntaxNode,
                                 Optional wholeStart As Integer = -1, Optional bodyOpen As Integer = -1, Optional bodyClose As Integer = -1) As Elem
            Dim e As Elem
            Select Case kind
                Case EnvDTE.vsCMElement.vsCMElementNamespace : e = New NamespaceElem
                Case EnvDTE.vsCMElement.vsCMElementClass, EnvDTE.vsCMElement.vsCMElementModule : e = New ClassElem
                Case EnvDTE.vsCMElement.vsCMElementStruct : e = New StructElem
                Case EnvDTE.vsCMElement.vsCMElementInterface : e = New InterfaceElem
                Case EnvDTE.vsCMElement.vsCMElementEnum : e = New EnumElem
                Case EnvDTE.vsCMElement.vsCMElementDelegate : e = New DelegateElem
                Case EnvDTE.vsCMElement.vsCMElementFunction : e = New FunctionElem
                Case EnvDTE.vsCMElement.vsCMElementProperty : e = New PropertyElem
                Case EnvDTE.vsCMElement.vsCMElementParameter : e = New ParameterElem
                Case Else : e = New Elem
            End Select
            e.Model = Me
            e.Kind = kind
            e.Name = name
            e.FullName = If(prefix = "" OrElse kind = EnvDTE.vsCMElement.vsCMElementImportStmt OrElse kind = EnvDTE.vsCMElement.vsCMElementOptionStmt OrElse
                              kind = EnvDTE.vsCMElement.vsCMElementAttribute OrElse kind = EnvDTE.vsCMElement.vsCMElementParameter, name, prefix & "." & name)
            e.AttrLine = Buf.LineOf(node.SpanStart)
            e.StartLine = If(wholeStart < 0, e.AttrLine, Buf.LineOf(wholeStart))
            e.EndLine = Buf.LineOf(node.Span.End)
            If bodyOpen >= 0 AndAlso bodyClose >= 0 Then
                e.BodyStart = Buf.LineOf(bodyOpen) + 1
                e.BodyEnd = Buf.LineOf(bodyClose)
            End If
            Return e
        End Function

        ' ---- Visual Basic ----
        Private Sub AddVB(nodes As IEnumerable(Of Microsoft.CodeAnalysis.SyntaxNode), list As Elems, prefix As String)
            For Each n In nodes
                Dim e As Elem = Nothing
                If TypeOf n Is VbSyntax.NamespaceBlockSyntax Then
                    Dim b = DirectCast(n, VbSyntax.NamespaceBlockSyntax)
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementNamespace, b.NamespaceStatement.Name.ToString(), prefix, n, , b.NamespaceStatement.Span.End, b.EndNamespaceStatement.SpanStart)
                    AddVB(b.Members, e.Children, e.FullName)
                ElseIf TypeOf n Is VbSyntax.TypeBlockSyntax Then
                    Dim b = DirectCast(n, VbSyntax.TypeBlockSyntax)
                    Dim k = If(TypeOf n Is VbSyntax.ModuleBlockSyntax, EnvDTE.vsCMElement.vsCMElementModule,
                            If(TypeOf n Is VbSyntax.StructureBlockSyntax, EnvDTE.vsCMElement.vsCMElementStruct,
                            If(TypeOf n Is VbSyntax.InterfaceBlockSyntax, EnvDTE.vsCMElement.vsCMElementInterface, EnvDTE.vsCMElement.vsCMElementClass)))
                    e = NewElem(k, b.BlockStatement.Identifier.ValueText, prefix, n, , b.BlockStatement.Span.End, b.EndBlockStatement.SpanStart)
                    AddVB(b.Members, e.Children, e.FullName)
                ElseIf TypeOf n Is VbSyntax.EnumBlockSyntax Then
                    Dim b = DirectCast(n, VbSyntax.EnumBlockSyntax)
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementEnum, b.EnumStatement.Identifier.ValueText, prefix, n, , b.EnumStatement.Span.End, b.EndEnumStatement.SpanStart)
                    AddVB(b.Members, e.Children, e.FullName)
                ElseIf TypeOf n Is VbSyntax.EnumMemberDeclarationSyntax Then
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementVariable, DirectCast(n, VbSyntax.EnumMemberDeclarationSyntax).Identifier.ValueText, prefix, n)
                ElseIf TypeOf n Is VbSyntax.DelegateStatementSyntax Then
                    Dim d = DirectCast(n, VbSyntax.DelegateStatementSyntax)
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementDelegate, d.Identifier.ValueText, prefix, n)
                    AddParametersVB(e, d.ParameterList)
                ElseIf TypeOf n Is VbSyntax.MethodBlockBaseSyntax Then
                    Dim b = DirectCast(n, VbSyntax.MethodBlockBaseSyntax)
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementFunction, MethodNameVB(b.BlockStatement), prefix, n, , b.BlockStatement.Span.End, b.EndBlockStatement.SpanStart)
                    AddParametersVB(e, b.BlockStatement.ParameterList)
                ElseIf TypeOf n Is VbSyntax.MethodStatementSyntax OrElse TypeOf n Is VbSyntax.DeclareStatementSyntax Then
                    Dim s = DirectCast(n, VbSyntax.MethodBaseSyntax)
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementFunction, MethodNameVB(s), prefix, n)
                    AddParametersVB(e, s.ParameterList)
                ElseIf TypeOf n Is VbSyntax.PropertyBlockSyntax Then
                    Dim b = DirectCast(n, VbSyntax.PropertyBlockSyntax)
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementProperty, b.PropertyStatement.Identifier.ValueText, prefix, n, , b.PropertyStatement.Span.End, b.EndPropertyStatement.SpanStart)
                ElseIf TypeOf n Is VbSyntax.PropertyStatementSyntax Then
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementProperty, DirectCast(n, VbSyntax.PropertyStatementSyntax).Identifier.ValueText, prefix, n)
                ElseIf TypeOf n Is VbSyntax.EventBlockSyntax Then
                    Dim b = DirectCast(n, VbSyntax.EventBlockSyntax)
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementEvent, b.EventStatement.Identifier.ValueText, prefix, n, , b.EventStatement.Span.End, b.EndEventStatement.SpanStart)
                ElseIf TypeOf n Is VbSyntax.EventStatementSyntax Then
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementEvent, DirectCast(n, VbSyntax.EventStatementSyntax).Identifier.ValueText, prefix, n)
                ElseIf TypeOf n Is VbSyntax.FieldDeclarationSyntax Then
                    For Each d In DirectCast(n, VbSyntax.FieldDeclarationSyntax).Declarators
                        For Each id In d.Names
                            list.List.Add(NewElem(EnvDTE.vsCMElement.vsCMElementVariable, id.Identifier.ValueText, prefix, n))
                        Next
                    Next
                ElseIf TypeOf n Is VbSyntax.ImportsStatementSyntax Then
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementImportStmt, DirectCast(n, VbSyntax.ImportsStatementSyntax).ImportsClauses.ToString(), prefix, n)
                ElseIf TypeOf n Is VbSyntax.OptionStatementSyntax Then
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementOptionStmt, n.ToString(), prefix, n)
                ElseIf TypeOf n Is VbSyntax.AttributesStatementSyntax Then
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementAttribute, n.ToString(), prefix, n)
                End If
                If e IsNot Nothing Then list.List.Add(e)
            Next
        End Sub

        Private Shared Function MethodNameVB(s As VbSyntax.MethodBaseSyntax) As String
            If TypeOf s Is VbSyntax.MethodStatementSyntax Then Return DirectCast(s, VbSyntax.MethodStatementSyntax).Identifier.ValueText
            If TypeOf s Is VbSyntax.DeclareStatementSyntax Then Return DirectCast(s, VbSyntax.DeclareStatementSyntax).Identifier.ValueText
            If TypeOf s Is VbSyntax.OperatorStatementSyntax Then Return DirectCast(s, VbSyntax.OperatorStatementSyntax).OperatorToken.ValueText
            Return "New"
        End Function

        Private Sub AddParametersVB(e As Elem, parameters As VbSyntax.ParameterListSyntax)
            If parameters Is Nothing Then Return
            For Each p In parameters.Parameters
                Dim pe = NewElem(EnvDTE.vsCMElement.vsCMElementParameter, p.Identifier.Identifier.ValueText, "", p)
                pe.TypeName = If(p.AsClause Is Nothing, "Object", p.AsClause.Type.ToString())
                e.Children.List.Add(pe)
            Next
        End Sub

        ' ---- C# ----
        Private Sub AddCS(nodes As IEnumerable(Of Microsoft.CodeAnalysis.SyntaxNode), list As Elems, prefix As String)
            For Each n In nodes
                Dim e As Elem = Nothing
                Dim m = TryCast(n, CsSyntax.MemberDeclarationSyntax)
                ' C# wholes start after the attributes, as in Visual Studio.
                Dim whole As Integer = -1
                If m IsNot Nothing AndAlso m.AttributeLists.Count > 0 Then whole = m.AttributeLists.Last().GetLastToken().GetNextToken().SpanStart
                If TypeOf n Is CsSyntax.BaseNamespaceDeclarationSyntax Then
                    Dim b = DirectCast(n, CsSyntax.BaseNamespaceDeclarationSyntax)
                    Dim block = TryCast(n, CsSyntax.NamespaceDeclarationSyntax)
                    e = If(block Is Nothing, NewElem(EnvDTE.vsCMElement.vsCMElementNamespace, b.Name.ToString(), prefix, n, whole),
                           NewElem(EnvDTE.vsCMElement.vsCMElementNamespace, b.Name.ToString(), prefix, n, whole, block.OpenBraceToken.SpanStart, block.CloseBraceToken.SpanStart))
                    AddCS(b.Usings, e.Children, e.FullName)
                    AddCS(b.Members, e.Children, e.FullName)
                ElseIf TypeOf n Is CsSyntax.BaseTypeDeclarationSyntax Then
                    Dim b = DirectCast(n, CsSyntax.BaseTypeDeclarationSyntax)
                    Dim k = If(TypeOf n Is CsSyntax.StructDeclarationSyntax, EnvDTE.vsCMElement.vsCMElementStruct,
                            If(TypeOf n Is CsSyntax.InterfaceDeclarationSyntax, EnvDTE.vsCMElement.vsCMElementInterface,
                            If(TypeOf n Is CsSyntax.EnumDeclarationSyntax, EnvDTE.vsCMElement.vsCMElementEnum, EnvDTE.vsCMElement.vsCMElementClass)))
                    e = NewElem(k, b.Identifier.ValueText, prefix, n, whole, b.OpenBraceToken.SpanStart, b.CloseBraceToken.SpanStart)
                    If TypeOf n Is CsSyntax.TypeDeclarationSyntax Then AddCS(DirectCast(n, CsSyntax.TypeDeclarationSyntax).Members, e.Children, e.FullName)
                    If TypeOf n Is CsSyntax.EnumDeclarationSyntax Then AddCS(DirectCast(n, CsSyntax.EnumDeclarationSyntax).Members, e.Children, e.FullName)
                ElseIf TypeOf n Is CsSyntax.EnumMemberDeclarationSyntax Then
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementVariable, DirectCast(n, CsSyntax.EnumMemberDeclarationSyntax).Identifier.ValueText, prefix, n, whole)
                ElseIf TypeOf n Is CsSyntax.DelegateDeclarationSyntax Then
                    Dim d = DirectCast(n, CsSyntax.DelegateDeclarationSyntax)
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementDelegate, d.Identifier.ValueText, prefix, n, whole)
                    AddParametersCS(e, d.ParameterList)
                ElseIf TypeOf n Is CsSyntax.BaseMethodDeclarationSyntax Then
                    Dim b = DirectCast(n, CsSyntax.BaseMethodDeclarationSyntax)
                    e = If(b.Body Is Nothing, NewElem(EnvDTE.vsCMElement.vsCMElementFunction, MethodNameCS(b), prefix, n, whole),
                           NewElem(EnvDTE.vsCMElement.vsCMElementFunction, MethodNameCS(b), prefix, n, whole, b.Body.OpenBraceToken.SpanStart, b.Body.CloseBraceToken.SpanStart))
                    AddParametersCS(e, b.ParameterList)
                ElseIf TypeOf n Is CsSyntax.BasePropertyDeclarationSyntax AndAlso Not TypeOf n Is CsSyntax.EventDeclarationSyntax Then
                    Dim b = DirectCast(n, CsSyntax.BasePropertyDeclarationSyntax)
                    Dim name = If(TypeOf n Is CsSyntax.PropertyDeclarationSyntax, DirectCast(n, CsSyntax.PropertyDeclarationSyntax).Identifier.ValueText, "this")
                    e = If(b.AccessorList Is Nothing, NewElem(EnvDTE.vsCMElement.vsCMElementProperty, name, prefix, n, whole),
                           NewElem(EnvDTE.vsCMElement.vsCMElementProperty, name, prefix, n, whole, b.AccessorList.OpenBraceToken.SpanStart, b.AccessorList.CloseBraceToken.SpanStart))
                ElseIf TypeOf n Is CsSyntax.EventDeclarationSyntax Then
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementEvent, DirectCast(n, CsSyntax.EventDeclarationSyntax).Identifier.ValueText, prefix, n, whole)
                ElseIf TypeOf n Is CsSyntax.BaseFieldDeclarationSyntax Then
                    Dim k = If(TypeOf n Is CsSyntax.EventFieldDeclarationSyntax, EnvDTE.vsCMElement.vsCMElementEvent, EnvDTE.vsCMElement.vsCMElementVariable)
                    For Each v In DirectCast(n, CsSyntax.BaseFieldDeclarationSyntax).Declaration.Variables
                        list.List.Add(NewElem(k, v.Identifier.ValueText, prefix, n, whole))
                    Next
                ElseIf TypeOf n Is CsSyntax.UsingDirectiveSyntax Then
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementImportStmt, DirectCast(n, CsSyntax.UsingDirectiveSyntax).Name.ToString(), prefix, n)
                ElseIf TypeOf n Is CsSyntax.AttributeListSyntax Then
                    e = NewElem(EnvDTE.vsCMElement.vsCMElementAttribute, n.ToString(), prefix, n)
                End If
                If e IsNot Nothing Then list.List.Add(e)
            Next
        End Sub

        Private Shared Function MethodNameCS(b As CsSyntax.BaseMethodDeclarationSyntax) As String
            If TypeOf b Is CsSyntax.MethodDeclarationSyntax Then Return DirectCast(b, CsSyntax.MethodDeclarationSyntax).Identifier.ValueText
            If TypeOf b Is CsSyntax.ConstructorDeclarationSyntax Then Return DirectCast(b, CsSyntax.ConstructorDeclarationSyntax).Identifier.ValueText
            If TypeOf b Is CsSyntax.DestructorDeclarationSyntax Then Return "~" & DirectCast(b, CsSyntax.DestructorDeclarationSyntax).Identifier.ValueText
            If TypeOf b Is CsSyntax.OperatorDeclarationSyntax Then Return "operator " & DirectCast(b, CsSyntax.OperatorDeclarationSyntax).OperatorToken.ValueText
            Return "operator " & DirectCast(b, CsSyntax.ConversionOperatorDeclarationSyntax).Type.ToString()
        End Function

        Private Sub AddParametersCS(e As Elem, parameters As CsSyntax.ParameterListSyntax)
            For Each p In parameters.Parameters
                Dim pe = NewElem(EnvDTE.vsCMElement.vsCMElementParameter, p.Identifier.ValueText, "", p)
                pe.TypeName = If(p.Type Is Nothing, "", p.Type.ToString())
                e.Children.List.Add(pe)
            Next
        End Sub
    End Class

    ''' <summary>A code element. Lines: AttrLine (with attributes), StartLine (whole), EndLine (End X or closing brace), body lines (0 = no body).</summary>
    Public Class Elem
        Implements EnvDTE.CodeElement
        Public Model As CodeModel
        Public AttrLine, StartLine, EndLine, BodyStart, BodyEnd As Integer
        Public TypeName As String
        ''' <summary>Members, or the parameters of a function or delegate.</summary>
        Public ReadOnly Children As New Elems

        ''' <summary>
        ''' Setting Name here only changes the stored string, so FullName, Children and the file
        ''' stay as they were; in Visual Studio setting a code element's Name renames it in the
        ''' source.
        ''' </summary>
        Public Property Name As String Implements EnvDTE.CodeElement.Name
        Public Property FullName As String Implements EnvDTE.CodeElement.FullName
        Public Property Kind As EnvDTE.vsCMElement Implements EnvDTE.CodeElement.Kind

        Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE.CodeElement.IsCodeType
            Get
                Return TypeOf Me Is EnvDTE.CodeType
            End Get
        End Property

        Public ReadOnly Property Language As String Implements EnvDTE.CodeElement.Language
            Get
                Return Model.Language
            End Get
        End Property

        Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE.CodeElement.StartPoint
            Get
                Return New Pt(Model.Buf, StartLine)
            End Get
        End Property

        Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE.CodeElement.EndPoint
            Get
                Return New Pt(Model.Buf, EndLine)
            End Get
        End Property

        Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE.CodeElement.ProjectItem
            Get
                Return Model.Item
            End Get
        End Property

        ''' <summary>Throws for the body of an element that has none (interface and MustOverride members, auto properties, fields).</summary>
        Public Function GetStartPoint(Optional Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeElement.GetStartPoint
            Select Case Part
                Case EnvDTE.vsCMPart.vsCMPartBody, EnvDTE.vsCMPart.vsCMPartBodyWithDelimiter
                    If BodyEnd < BodyStart OrElse BodyStart = 0 Then Throw New Runtime.InteropServices.COMException("The element has no body")
                    Return New Pt(Model.Buf, BodyStart)
                Case EnvDTE.vsCMPart.vsCMPartWholeWithAttributes, EnvDTE.vsCMPart.vsCMPartHeaderWithAttributes, EnvDTE.vsCMPart.vsCMPartAttributes, EnvDTE.vsCMPart.vsCMPartAttributesWithDelimiter
                    Return New Pt(Model.Buf, AttrLine)
                Case Else
                    Return New Pt(Model.Buf, StartLine)
            End Select
        End Function

        Public Function GetEndPoint(Optional Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeElement.GetEndPoint
            If Part = EnvDTE.vsCMPart.vsCMPartBody OrElse Part = EnvDTE.vsCMPart.vsCMPartBodyWithDelimiter Then
                If BodyEnd < BodyStart OrElse BodyStart = 0 Then Throw New Runtime.InteropServices.COMException("The element has no body")
                Return New Pt(Model.Buf, BodyEnd)
            End If
            Return New Pt(Model.Buf, EndLine)
        End Function
    End Class

    Public Class NamespaceElem
        Inherits Elem
        Implements EnvDTE.CodeNamespace

        Public ReadOnly Property Members As EnvDTE.CodeElements Implements EnvDTE.CodeNamespace.Members
            Get
                Return Children
            End Get
        End Property
    End Class

    Public Class TypeElem
        Inherits Elem
        Implements EnvDTE.CodeType

        Public ReadOnly Property Members As EnvDTE.CodeElements Implements EnvDTE.CodeType.Members
            Get
                Return Children
            End Get
        End Property
    End Class

    ''' <summary>A class, or a VB Module (Kind vsCMElementModule).</summary>
    Public Class ClassElem
        Inherits TypeElem
        Implements EnvDTE.CodeClass
    End Class

    Public Class StructElem
        Inherits TypeElem
        Implements EnvDTE.CodeStruct
    End Class

    Public Class InterfaceElem
        Inherits TypeElem
        Implements EnvDTE.CodeInterface
    End Class

    Public Class EnumElem
        Inherits TypeElem
        Implements EnvDTE.CodeEnum
    End Class

    ''' <summary>A delegate; its parameters are kept in Children, so it has no members.</summary>
    Public Class DelegateElem
        Inherits Elem
        Implements EnvDTE.CodeDelegate

        Public ReadOnly Property Members As EnvDTE.CodeElements Implements EnvDTE.CodeType.Members
            Get
                Return New Elems
            End Get
        End Property
    End Class

    Public Class FunctionElem
        Inherits Elem
        Implements EnvDTE.CodeFunction

        Public ReadOnly Property Parameters As EnvDTE.CodeElements Implements EnvDTE.CodeFunction.Parameters
            Get
                Return Children
            End Get
        End Property
    End Class

    Public Class PropertyElem
        Inherits Elem
        Implements EnvDTE.CodeProperty
    End Class

    Public Class ParameterElem
        Inherits Elem
        Implements EnvDTE.CodeParameter

        Public Property Type As EnvDTE.CodeTypeRef Implements EnvDTE.CodeParameter.Type
            Get
                Return New TypeRef With {.AsString = TypeName}
            End Get
            Set(value As EnvDTE.CodeTypeRef)
                ' Assigning Type always throws here; in Visual Studio it changes the parameter's
                ' declared type in the source.
                Throw New NotSupportedException("The stand-in does not edit code")
            End Set
        End Property
    End Class

    ''' <summary>A parameter's type as written in the source ("Integer", "int").</summary>
    Public Class TypeRef
        Implements EnvDTE.CodeTypeRef
        Public Property AsString As String Implements EnvDTE.CodeTypeRef.AsString
    End Class
End Namespace
