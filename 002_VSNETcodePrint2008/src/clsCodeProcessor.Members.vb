Option Compare Text
Option Strict Off
Option Explicit On
Imports EnvDTE
Imports EnvDTE80
Imports System.Text
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Partial Friend Class clsCodeProcessor
    Implements IDisposable

    'sorted list of members in the current document

    ''' <summary>
    ''' Recursively records code elements into m_Members, a SortedList keyed by each element's
    ''' StartLine. Only namespaces, classes and modules are walked into. Structures, interfaces,
    ''' delegates, functions, properties and events are recorded without their children, so a
    ''' function inside a structure is never recorded. Variables and all other kinds are ignored.
    ''' m_Members has to exist before the first call. Errors go to ShowError and are not rethrown.
    ''' </summary>
    Private Sub getCodeElementMembers(ByVal thisCodeElement As EnvDTE.CodeElement)
        Dim ProcedureName As String = ""

        'find members of a code element in the current document
        'and add them to the member's sorted list
        'based on the explanation in the MS Visual Studio
        'webpage on the structure/hierarchy of code elements

        Dim cC As EnvDTE.CodeElement
        Dim cEs As EnvDTE.CodeElements
        Dim blkMember As CodeElementMember
        Dim strPartialName As String
        Dim strRootNamespace As String
        Dim objProject As EnvDTE.Project

        Try
            ' The trace context is set before the Nothing check, so even a call with Nothing
            ' updates it.
            g_objTrace.SetContext(COMPONENT_NAME, "getCodeElementMembers", "")
            '20060618
            'no member exists, and reference is nothing, so
            'dont try and access any object properties (kind)
            If thisCodeElement Is Nothing Then Exit Sub
            'set the code element collection to nothing
            '20060618
            cEs = Nothing
            ' Reset on every call, since each recursive call has its own locals and every recorded
            ' branch assigns it before use.
            strPartialName = ""

            Try
                Select Case thisCodeElement.Kind

                    Case EnvDTE.vsCMElement.vsCMElementNamespace
                        Dim cN As EnvDTE.CodeNamespace
                        cN = CType(thisCodeElement, EnvDTE.CodeNamespace)
                        'create a new code element member object
                        blkMember = New CodeElementMember
                        'populate the new code element member object
                        'set the member name
                        blkMember.MemberName = cN.Name
                        'set the start line for the member
                        blkMember.StartLine = cN.StartPoint.Line
                        blkMember.EndLine = cN.EndPoint.Line

                        blkMember.Kind = cN.Kind
                        objProject = cN.ProjectItem.ContainingProject
                        'try and get the root namespace value. If we can't find it for some
                        'reason, just set this var to an empty string
                        Try
                            ' If the project has no RootNamespace property, or reading it fails
                            ' for any reason, the fallback is an empty string, and the full name
                            ' is then used unchanged.
                            strRootNamespace = objProject.Properties.Item("RootNamespace").Value.ToString
                        Catch ex As Exception
                            strRootNamespace = ""
                        End Try
                        'by default the namespace path will be the same as the fullname of the
                        'namespace object (example: MyNamespace.SnippetNamespace)
                        'BUT if the root namespace property is not blank (it usually isn't),
                        'then, for consistency's sake, we run the namespace through a check to see
                        'if the first part of the namespace matches the root namespace value
                        If strRootNamespace.Equals("") Then
                            'default to the fullname
                            strPartialName = cN.FullName
                        Else
                            'remove the root namespace from a partial string first
                            strPartialName = After(cN.FullName, strRootNamespace + ".")
                        End If
                        ' The path is the project name, the item name and the partial name joined
                        ' with ".". Dots in the item name become tabs, so the file name stays a
                        ' single dot-separated segment. Example with no root namespace: project
                        ' "P", item "A.vb", full name "N.C" gives "P.A" & vbTab & "vb.N.C".
                        blkMember.Path = _
                                 objProject.Name _
                            & "." & cN.ProjectItem.Name.Replace(".", vbTab) _
                            & "." & strPartialName
                        blkMember.CodeElement = cN
                        blkMember.ProjectName = cN.ProjectItem.ContainingProject.Name
                        blkMember.ProjectItemName = cN.ProjectItem.Name
                        'add the new code element member object to the list
                        'of members
                        Try
                            ' Keys are start lines, so two elements starting on the same line
                            ' collide, and SortedList.Add throws ArgumentException on a duplicate
                            ' key. The retry adds only when the key is free, so the element already
                            ' on that line keeps it and this element's children are still walked.
                            m_Members.Add(blkMember.StartLine, blkMember)
                        Catch ex As Exception
                            'if the add fails, likely because the startline key
                            'is already in the list, generate an error and get the
                            'member details. Then force a resort of the list so it's
                            'in the right order.
                            getDuplicateMemberDetails(blkMember)
                            If Not m_Members.ContainsKey(blkMember.StartLine) Then m_Members.Add(blkMember.StartLine, blkMember)
                        End Try
                        'get this namespace's members
                        cEs = cN.Members
                        ' Recursing here records nested elements after their namespace, each under
                        ' its own start line. The sorted keys keep the list in line order whatever
                        ' the walk order.
                        For Each cC In cEs
                            getCodeElementMembers(cC)
                        Next

                    Case EnvDTE.vsCMElement.vsCMElementClass
                        Dim cCl As EnvDTE.CodeClass
                        Dim edpClassStart As EnvDTE.EditPoint

                        cCl = CType(thisCodeElement, EnvDTE.CodeClass)
                        blkMember = New CodeElementMember
                        Dim intClassDefLine As Integer

                        Dim cP As EnvDTE.Property
                        'if using generics, then even the first
                        'line of the class has to be checked. 
                        'ie. public class test<t>
                        edpClassStart = thisCodeElement.StartPoint.CreateEditPoint
                        ' Start from StartPoint's line. When the header-with-attributes point is
                        ' available it replaces that line, so attribute lines above the class fall
                        ' inside its range and the key moves up with them. If GetStartPoint
                        ' throws, the StartPoint line stands.
                        intClassDefLine = edpClassStart.Line
                        Try
                            edpClassStart.MoveToPoint(cCl.GetStartPoint(vsCMPart.vsCMPartHeaderWithAttributes))
                            intClassDefLine = edpClassStart.Line
                        Catch ex As Exception

                        End Try

                        'set the member name
                        blkMember.MemberName = cCl.Name
                        'set the start line for the member
                        blkMember.StartLine = intClassDefLine
                        blkMember.EndLine = cCl.EndPoint.Line
                        blkMember.Kind = cCl.Kind

                        objProject = cCl.ProjectItem.ContainingProject
                        'try and get the root namespace value. If we can't find it for some
                        'reason, just set this var to an empty string
                        Try
                            cP = objProject.Properties.Item("RootNamespace")
                            strRootNamespace = cP.Value.ToString
                        Catch ex As Exception
                            strRootNamespace = ""
                        End Try
                        'by default the namespace path will be the same as the fullname of the
                        'namespace object (example: MyNamespace.SnippetNamespace)
                        'BUT if the root namespace property is not blank (it usually isn't),
                        'then, for consistency's sake, we run the namespace through a check to see
                        'if the first part of the namespace matches the root namespace value
                        If strRootNamespace.Equals("") Then
                            'default to the fullname
                            strPartialName = cCl.FullName
                        Else
                            'remove the root namespace from a partial string first
                            strPartialName = After(cCl.FullName, strRootNamespace & ".")
                        End If
                        blkMember.Path = _
                                 objProject.Name _
                            & "." & cCl.ProjectItem.Name.Replace(".", vbTab) _
                            & "." & strPartialName
                        blkMember.CodeElement = cCl
                        blkMember.ProjectName = cCl.ProjectItem.ContainingProject.Name
                        blkMember.ProjectItemName = cCl.ProjectItem.Name
                        'add the new code element member object to the list
                        'of members
                        Try
                            m_Members.Add(blkMember.StartLine, blkMember)
                        Catch ex As Exception
                            'if the add fails, likely because the startline key
                            'is already in the list, generate an error and get the
                            'member details. Then force a resort of the list so it's
                            'in the right order.
                            getDuplicateMemberDetails(blkMember)
                            If Not m_Members.ContainsKey(blkMember.StartLine) Then m_Members.Add(blkMember.StartLine, blkMember)
                        End Try

                        'get this class's members
                        cEs = cCl.Members
                        ' Nested classes, functions, properties and the like are recorded by the
                        ' recursive calls; a nested element keeps its own start line as its key.
                        For Each cC In cEs
                            getCodeElementMembers(cC)
                        Next

                    Case EnvDTE.vsCMElement.vsCMElementModule
                        Dim cCl As EnvDTE.CodeClass
                        cCl = CType(thisCodeElement, EnvDTE.CodeClass)
                        blkMember = New CodeElementMember
                        'set the member name
                        blkMember.MemberName = cCl.Name
                        'set the start line for the member
                        blkMember.StartLine = cCl.StartPoint.Line
                        blkMember.EndLine = cCl.EndPoint.Line
                        blkMember.Kind = cCl.Kind

                        objProject = cCl.ProjectItem.ContainingProject
                        'try and get the root namespace value. If we can't find it for some
                        'reason, just set this var to an empty string
                        Try
                            strRootNamespace = objProject.Properties.Item("RootNamespace").Value.ToString
                        Catch ex As Exception
                            strRootNamespace = ""
                        End Try
                        'by default the namespace path will be the same as the fullname of the
                        'namespace object (example: MyNamespace.SnippetNamespace)
                        'BUT if the root namespace property is not blank (it usually isn't),
                        'then, for consistency's sake, we run the namespace through a check to see
                        'if the first part of the namespace matches the root namespace value
                        If strRootNamespace.Equals("") Then
                            'default to the fullname
                            strPartialName = cCl.FullName
                        Else
                            'remove the root namespace from a partial string first
                            strPartialName = After(cCl.FullName, strRootNamespace & ".")
                        End If
                        blkMember.Path = objProject.Name _
                            & "." & cCl.ProjectItem.Name.Replace(".", vbTab) _
                            & "." & strPartialName
                        blkMember.CodeElement = cCl
                        blkMember.ProjectName = cCl.ProjectItem.ContainingProject.Name
                        blkMember.ProjectItemName = cCl.ProjectItem.Name
                        'add the new code element member object to the list
                        'of members
                        Try
                            m_Members.Add(blkMember.StartLine, blkMember)
                        Catch ex As Exception
                            'if the add fails, likely because the startline key
                            'is already in the list, generate an error and get the
                            'member details. Then force a resort of the list so it's
                            'in the right order.
                            getDuplicateMemberDetails(blkMember)
                            If Not m_Members.ContainsKey(blkMember.StartLine) Then m_Members.Add(blkMember.StartLine, blkMember)
                        End Try

                        'get this module's members
                        cEs = cCl.Members
                        For Each cC In cEs
                            getCodeElementMembers(cC)
                        Next

                    ' Structures are recorded, but their Members are not walked.
                    Case EnvDTE.vsCMElement.vsCMElementStruct
                        Dim cS As EnvDTE.CodeStruct
                        cS = CType(thisCodeElement, EnvDTE.CodeStruct)
                        blkMember = New CodeElementMember
                        'set the member name
                        blkMember.MemberName = cS.Name
                        'set the start line for the member
                        blkMember.StartLine = cS.StartPoint.Line
                        blkMember.EndLine = cS.EndPoint.Line
                        blkMember.Kind = cS.Kind
                        objProject = cS.ProjectItem.ContainingProject
                        'try and get the root namespace value. If we can't find it for some
                        'reason, just set this var to an empty string
                        Try
                            strRootNamespace = objProject.Properties.Item("RootNamespace").Value.ToString
                        Catch ex As Exception
                            strRootNamespace = ""
                        End Try
                        'by default the namespace path will be the same as the fullname of the
                        'namespace object (example: MyNamespace.SnippetNamespace)
                        'BUT if the root namespace property is not blank (it usually isn't),
                        'then, for consistency's sake, we run the namespace through a check to see
                        'if the first part of the namespace matches the root namespace value
                        If strRootNamespace.Equals("") Then
                            'default to the fullname
                            strPartialName = cS.FullName
                        Else
                            'remove the root namespace from a partial string first
                            strPartialName = After(cS.FullName, strRootNamespace + ".")
                        End If
                        blkMember.Path = _
                                 objProject.Name _
                            & "." & cS.ProjectItem.Name.Replace(".", vbTab) _
                            & "." & strPartialName

                        blkMember.CodeElement = cS
                        blkMember.ProjectName = cS.ProjectItem.ContainingProject.Name
                        blkMember.ProjectItemName = cS.ProjectItem.Name
                        'add the new code element member object to the list
                        'of members
                        Try
                            m_Members.Add(blkMember.StartLine, blkMember)
                        Catch ex As Exception
                            'if the add fails, likely because the startline key
                            'is already in the list, generate an error and get the
                            'member details. Then force a resort of the list so it's
                            'in the right order.
                            getDuplicateMemberDetails(blkMember)
                            If Not m_Members.ContainsKey(blkMember.StartLine) Then m_Members.Add(blkMember.StartLine, blkMember)
                        End Try

                    ' Interfaces are recorded, but their Members are not walked.
                    Case EnvDTE.vsCMElement.vsCMElementInterface
                        Dim cI As EnvDTE.CodeInterface
                        cI = CType(thisCodeElement, EnvDTE.CodeInterface)
                        blkMember = New CodeElementMember
                        'set the member name
                        blkMember.MemberName = cI.Name
                        'set the start line for the member
                        blkMember.StartLine = cI.StartPoint.Line
                        blkMember.EndLine = cI.EndPoint.Line
                        blkMember.Kind = cI.Kind
                        objProject = cI.ProjectItem.ContainingProject
                        'try and get the root namespace value. If we can't find it for some
                        'reason, just set this var to an empty string
                        Try
                            strRootNamespace = objProject.Properties.Item("RootNamespace").Value.ToString
                        Catch ex As Exception
                            strRootNamespace = ""
                        End Try
                        'by default the namespace path will be the same as the fullname of the
                        'namespace object (example: MyNamespace.SnippetNamespace)
                        'BUT if the root namespace property is not blank (it usually isn't),
                        'then, for consistency's sake, we run the namespace through a check to see
                        'if the first part of the namespace matches the root namespace value
                        If strRootNamespace.Equals("") Then
                            'default to the fullname
                            strPartialName = cI.FullName
                        Else
                            'remove the root namespace from a partial string first
                            strPartialName = After(cI.FullName, strRootNamespace & ".")
                        End If
                        blkMember.Path = _
                                 objProject.Name _
                            & "." & cI.ProjectItem.Name.Replace(".", vbTab) _
                            & "." & strPartialName
                        blkMember.CodeElement = cI
                        blkMember.ProjectName = cI.ProjectItem.ContainingProject.Name
                        blkMember.ProjectItemName = cI.ProjectItem.Name
                        'add the new code element member object to the list
                        'of members
                        Try
                            m_Members.Add(blkMember.StartLine, blkMember)
                        Catch ex As Exception
                            'if the add fails, likely because the startline key
                            'is already in the list, generate an error and get the
                            'member details. Then force a resort of the list so it's
                            'in the right order.
                            getDuplicateMemberDetails(blkMember)
                            If Not m_Members.ContainsKey(blkMember.StartLine) Then m_Members.Add(blkMember.StartLine, blkMember)
                        End Try
                    ' Delegates get no header or body adjustment; StartPoint and EndPoint are used
                    ' as they are.
                    Case EnvDTE.vsCMElement.vsCMElementDelegate
                        Dim cD As EnvDTE.CodeDelegate
                        cD = CType(thisCodeElement, EnvDTE.CodeDelegate)
                        blkMember = New CodeElementMember
                        'set the member name
                        blkMember.MemberName = cD.Name
                        'set the start line for the member
                        blkMember.StartLine = cD.StartPoint.Line
                        blkMember.EndLine = cD.EndPoint.Line
                        blkMember.Kind = cD.Kind
                        objProject = cD.ProjectItem.ContainingProject
                        'try and get the root namespace value. If we can't find it for some
                        'reason, just set this var to an empty string
                        Try
                            strRootNamespace = objProject.Properties.Item("RootNamespace").Value.ToString
                        Catch ex As Exception
                            strRootNamespace = ""
                        End Try
                        'by default the namespace path will be the same as the fullname of the
                        'namespace object (example: MyNamespace.SnippetNamespace)
                        'BUT if the root namespace property is not blank (it usually isn't),
                        'then, for consistency's sake, we run the namespace through a check to see
                        'if the first part of the namespace matches the root namespace value
                        If strRootNamespace.Equals("") Then
                            'default to the fullname
                            strPartialName = cD.FullName
                        Else
                            'remove the root namespace from a partial string first
                            strPartialName = After(cD.FullName, strRootNamespace & ".")
                        End If
                        blkMember.Path = _
                            objProject.Name _
                            & "." & cD.ProjectItem.Name.Replace(".", vbTab) _
                            & "." & strPartialName
                        blkMember.CodeElement = cD
                        blkMember.ProjectName = cD.ProjectItem.ContainingProject.Name
                        blkMember.ProjectItemName = cD.ProjectItem.Name
                        'add the new code element member object to the list
                        'of members
                        Try
                            m_Members.Add(blkMember.StartLine, blkMember)
                        Catch ex As Exception
                            'if the add fails, likely because the startline key
                            'is already in the list, generate an error and get the
                            'member details. Then force a resort of the list so it's
                            'in the right order.
                            getDuplicateMemberDetails(blkMember)
                            If Not m_Members.ContainsKey(blkMember.StartLine) Then m_Members.Add(blkMember.StartLine, blkMember)
                        End Try
                    Case EnvDTE.vsCMElement.vsCMElementFunction
                        Dim strParamList As String = ""
                        'set the body start line to a flag, so we
                        'know in a moment if we found it or not
                        Dim intBodyStartLine As Integer = -1
                        Dim edpStart As EnvDTE.EditPoint
                        Dim intStartLine As Integer
                        ' Both start lines begin at StartPoint's line, and one edit point is
                        ' reused for both moves. If the header move fails, the body fallback that
                        ' follows is StartPoint's line, not the header's.
                        edpStart = thisCodeElement.StartPoint.CreateEditPoint
                        intStartLine = edpStart.Line
                        Dim cF As EnvDTE.CodeFunction
                        cF = CType(thisCodeElement, EnvDTE.CodeFunction)
                        'if we can, move to the start of the function header
                        '20060408
                        'Attributes with parameters, like for example [TestMethod()], may
                        'have their (parantheses) picked up as a kind of parameter delimiter.
                        'If you have attributes with parantheses, you will need to create a
                        'better Regex routine to evaluate wether you are within the attribute
                        'or not before proceeding with correcting the function start line.
                        Try
                            'get the function header start
                            edpStart.MoveToPoint(cF.GetStartPoint(vsCMPart.vsCMPartHeaderWithAttributes))
                            intStartLine = edpStart.Line
                        Catch ex As Exception
                        End Try

                        'get the actual body start line
                        intBodyStartLine = edpStart.Line

                        '20060319
                        'if we can move to the actual start of the body, let's
                        'do that, then we have the actual body line where we can place
                        'our bookmarks and cursors without "stepping into" the coming
                        'code body
                        Try
                            'get the function body start line
                            edpStart.MoveToPoint(cF.GetStartPoint(vsCMPart.vsCMPartBody))
                            ' If the body point cannot be found, BodyStartLine keeps the header
                            ' line. The -1 set above never survives to the member, because the
                            ' fallback is assigned before this Try.
                            intBodyStartLine = edpStart.Line
                        Catch ex As Exception

                        End Try


                        blkMember = New CodeElementMember
                        'set the member name
                        blkMember.MemberName = cF.Name
                        'set the start line for the member
                        blkMember.StartLine = intStartLine
                        blkMember.EndLine = cF.EndPoint.Line
                        'set the "body" start line
                        'so that we can paste our output in on it's own line, after the opening brace
                        blkMember.BodyStartLine = intBodyStartLine
                        blkMember.Kind = cF.Kind
                        objProject = cF.ProjectItem.ContainingProject
                        'try and get the root namespace value. If we can't find it for some
                        'reason, just set this var to an empty string
                        Try
                            strRootNamespace = objProject.Properties.Item("RootNamespace").Value.ToString
                        Catch ex As Exception
                            strRootNamespace = ""
                        End Try
                        'by default the namespace path will be the same as the fullname of the
                        'namespace object (example: MyNamespace.SnippetNamespace)
                        'BUT if the root namespace property is not blank (it usually isn't),
                        'then, for consistency's sake, we run the namespace through a check to see
                        'if the first part of the namespace matches the root namespace value
                        If strRootNamespace.Equals("") Then
                            'default to the fullname
                            strPartialName = cF.FullName
                        Else
                            'remove the root namespace from a partial string first
                            strPartialName = After(cF.FullName, strRootNamespace & ".")
                        End If
                        ' strPartialName is reused to hold the whole path prefix; the parameter
                        ' list is appended to it below.
                        strPartialName = _
                              objProject.Name _
                         & "." & cF.ProjectItem.Name.Replace(".", vbTab) _
                         & "." & strPartialName
                        'also get the params, to help if there's an overload of this function
                        'in this item and they clicked the wrong one by selecting a name from
                        'the right click context menu
                        For Each cPM As EnvDTE.CodeParameter In cF.Parameters
                            ' Parameters are joined as "name AS type", separated by ", ". Example:
                            ' Foo(a, b) gives the prefix & "(a AS T1, b AS T2)", where T1 and T2
                            ' are each parameter's Type.AsString. With no parameters the path ends
                            ' in "()". This keeps overloads on different paths.
                            If strParamList = "" Then
                                strParamList = cPM.Name + " AS " + cPM.Type.AsString
                            Else
                                strParamList = strParamList & ", " & cPM.Name & " AS " & cPM.Type.AsString
                            End If
                        Next
                        blkMember.Path = strPartialName & "(" & strParamList & ")"

                        blkMember.CodeElement = cF
                        blkMember.ProjectName = cF.ProjectItem.ContainingProject.Name
                        blkMember.ProjectItemName = cF.ProjectItem.Name
                        'add the new code element member object to the list
                        'of members
                        Try
                            m_Members.Add(blkMember.StartLine, blkMember)
                        Catch ex As Exception
                            'if the add fails, likely because the startline key
                            'is already in the list, generate an error and get the
                            'member details. Then force a resort of the list so it's
                            'in the right order.
                            getDuplicateMemberDetails(blkMember)
                            If Not m_Members.ContainsKey(blkMember.StartLine) Then m_Members.Add(blkMember.StartLine, blkMember)
                        End Try

                    Case EnvDTE.vsCMElement.vsCMElementProperty
                        Dim intBodyStartLine As Integer = -1
                        'property objects are a lot like function objects
                        '- properties just have a get followed by a set...                        
                        Dim cP As EnvDTE.CodeProperty
                        cP = CType(thisCodeElement, EnvDTE.CodeProperty)
                        Dim edpStart As EnvDTE.EditPoint
                        Dim intStartLine As Integer
                        ' Same steps as for functions: the start line moves to the header with
                        ' attributes when possible. BodyStartLine falls back to that line when the
                        ' body point cannot be found.
                        edpStart = thisCodeElement.StartPoint.CreateEditPoint
                        intStartLine = edpStart.Line
                        'get the property header start
                        Try
                            edpStart.MoveToPoint(cP.GetStartPoint(vsCMPart.vsCMPartHeaderWithAttributes))
                            intStartLine = edpStart.Line
                        Catch ex As Exception

                        End Try

                        'get the actual body start line
                        intBodyStartLine = edpStart.Line

                        '20060319
                        'some functions will have single line declarations
                        'without brackets, and the start point will be the
                        'same as the end point, and the body start point can
                        'not be found, so in this case ensure that we get the
                        'end of the function definition for the body start
                        'point. This prevents an infinite loop in parsing
                        'out the code later on. - the voulme of member objects
                        'was increasing by one for each storklet block instead
                        'of just once in this and one other case
                        Try
                            'get the property body start line
                            edpStart.MoveToPoint(cP.GetStartPoint(vsCMPart.vsCMPartBody))
                            intBodyStartLine = edpStart.Line
                        Catch ex As Exception

                        End Try

                        blkMember = New CodeElementMember
                        'set the member name
                        blkMember.MemberName = cP.Name
                        'set the start line for the member
                        blkMember.StartLine = intStartLine
                        blkMember.EndLine = cP.EndPoint.Line
                        'set the "body" start line
                        'so that we can paste our output in on it's own line, after the opening brace
                        blkMember.BodyStartLine = intBodyStartLine
                        blkMember.Kind = cP.Kind
                        objProject = cP.ProjectItem.ContainingProject
                        'try and get the root namespace value. If we can't find it for some
                        'reason, just set this var to an empty string
                        Try
                            strRootNamespace = objProject.Properties.Item("RootNamespace").Value.ToString
                        Catch ex As Exception
                            strRootNamespace = ""
                        End Try
                        'by default the namespace path will be the same as the fullname of the
                        'namespace object (example: MyNamespace.SnippetNamespace)
                        'BUT if the root namespace property is not blank (it usually isn't),
                        'then, for consistency's sake, we run the namespace through a check to see
                        'if the first part of the namespace matches the root namespace value
                        If strRootNamespace.Equals("") Then
                            'default to the fullname
                            strPartialName = cP.FullName
                        Else
                            'remove the root namespace from a partial string first
                            strPartialName = After(cP.FullName, strRootNamespace & ".")
                        End If
                        blkMember.Path = _
                                 objProject.Name _
                            & "." & cP.ProjectItem.Name.Replace(".", vbTab) _
                            & "." & strPartialName

                        blkMember.CodeElement = cP
                        blkMember.ProjectName = cP.ProjectItem.ContainingProject.Name
                        blkMember.ProjectItemName = cP.ProjectItem.Name
                        'add the new code element member object to the list
                        'of members
                        Try
                            m_Members.Add(blkMember.StartLine, blkMember)
                        Catch ex As Exception
                            'if the add fails, likely because the startline key
                            'is already in the list, generate an error and get the
                            'member details. Then force a resort of the list so it's
                            'in the right order.
                            getDuplicateMemberDetails(blkMember)
                            If Not m_Members.ContainsKey(blkMember.StartLine) Then m_Members.Add(blkMember.StartLine, blkMember)
                        End Try

                    Case EnvDTE.vsCMElement.vsCMElementEvent
                        Dim intBodyStartLine As Integer = -1
                        Dim startPoint As EditPoint
                        Dim intStartLine As Integer

                        ' For events a found body point moves BodyStartLine. StartLine keeps the
                        ' earlier of StartPoint's line and the body line, so header lines stay
                        ' inside the range getMemberOnLine checks. Without a body point both stay
                        ' at StartPoint's line.
                        startPoint = thisCodeElement.StartPoint.CreateEditPoint
                        intStartLine = startPoint.Line

                        intBodyStartLine = startPoint.Line
                        Try
                            ' The untyped CodeElement is used directly here, with no cast to a
                            ' specific code model type.
                            startPoint.MoveToPoint(thisCodeElement.GetStartPoint(vsCMPart.vsCMPartBody))
                            intBodyStartLine = startPoint.Line
                            intStartLine = Math.Min(intStartLine, startPoint.Line)
                        Catch ex As Exception

                        End Try

                        blkMember = New CodeElementMember
                        'set the member name
                        blkMember.MemberName = thisCodeElement.Name

                        'set the start line for the member
                        blkMember.StartLine = intStartLine
                        blkMember.EndLine = thisCodeElement.EndPoint.Line
                        'set the "body" start line
                        'so that we can paste our output in on it's own line, after the opening brace
                        blkMember.BodyStartLine = intBodyStartLine
                        blkMember.Kind = thisCodeElement.Kind
                        objProject = thisCodeElement.ProjectItem.ContainingProject
                        'try and get the root namespace value. If we can't find it for some
                        'reason, just set this var to an empty string
                        Try
                            strRootNamespace = objProject.Properties.Item("RootNamespace").Value.ToString
                        Catch ex As Exception
                            strRootNamespace = ""
                        End Try
                        'by default the namespace path will be the same as the fullname of the
                        'namespace object (example: MyNamespace.SnippetNamespace)
                        'BUT if the root namespace property is not blank (it usually isn't),
                        'then, for consistency's sake, we run the namespace through a check to see
                        'if the first part of the namespace matches the root namespace value
                        If strRootNamespace.Equals("") Then
                            'default to the fullname
                            strPartialName = thisCodeElement.FullName
                        Else
                            'remove the root namespace from a partial string first
                            strPartialName = After(thisCodeElement.FullName, strRootNamespace & ".")
                        End If
                        blkMember.Path = _
                                 objProject.Name _
                            & "." & thisCodeElement.ProjectItem.Name.Replace(".", vbTab) _
                            & "." & strPartialName

                        blkMember.CodeElement = thisCodeElement
                        blkMember.ProjectName = thisCodeElement.ProjectItem.ContainingProject.Name
                        blkMember.ProjectItemName = thisCodeElement.ProjectItem.Name
                        'add the new code element member object to the list
                        'of members
                        Try
                            m_Members.Add(blkMember.StartLine, blkMember)
                        Catch ex As Exception
                            'if the add fails, likely because the startline key
                            'is already in the list, generate an error and get the
                            'member details. Then force a resort of the list so it's
                            'in the right order.
                            getDuplicateMemberDetails(blkMember)
                            If Not m_Members.ContainsKey(blkMember.StartLine) Then m_Members.Add(blkMember.StartLine, blkMember)
                        End Try


                    ' These kinds add nothing to m_Members, and their children are not walked.
                    Case EnvDTE.vsCMElement.vsCMElementVariable
                        'do nothing with variables - keep them out of the list completely

                    Case EnvDTE.vsCMElement.vsCMElementOther
                        'keep these out of the list completely
                    Case EnvDTE.vsCMElement.vsCMElementVCBase
                        'nothing to do with the base
                    Case Else
                        'not a valid object
                End Select
            Catch ex As Exception
                ' ProcedureName is never assigned, so ShowError receives an empty string. The
                ' method name reaches the trace only through SetContext at entry.
                ShowError(ex, ProcedureName)
            End Try


        Catch ex As Exception
            ' The outer Catch covers the SetContext call and the Nothing check, which sit outside
            ' the inner Try.
            ShowError(ex, ProcedureName)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the blank and comment lines directly above Member, top to bottom, or an empty string
    ''' if anything throws.
    ''' </summary>
    Private Function getFunctionComments(ByVal Container As EnvDTE.CodeElement, ByVal Member As EnvDTE.CodeElement) As String
        Dim intStartLine As Integer
        Dim intEndLine As Integer
        Dim strLine As String
        Dim CommentRegEx As System.Text.RegularExpressions.Regex = Nothing
        Dim sbComments As New StringBuilder
        Dim bFirstLine As Boolean
        Dim ProcedureName As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "GetFunctionComments", "")
            ' Option Compare Text makes these = tests on the language GUID strings
            ' case-insensitive. C# and J# measure the member with its attributes. The other branch
            ' accepts vsCMLanguageBasic or the literal identifier as written. Any other language
            ' leaves CommentRegEx Nothing, so the Match call in the loop throws and the Catch
            ' returns an empty string.
            If Member.Language = vsCMLanguageCSharp Or Member.Language = vsCMLanguageJSharp Then
                ' Reading starts one line above the member's first line, so the member's own
                ' header is never part of the result.
                intStartLine = Member.GetStartPoint(vsCMPart.vsCMPartWholeWithAttributes).Line - 1
                intEndLine = Member.GetEndPoint(vsCMPart.vsCMPartWholeWithAttributes).Line
                CommentRegEx = New Regex("^\s*(//|/\*|\*/|\*)")
            ElseIf Member.Language = vsCMLanguageBasic Or Member.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                intStartLine = Member.GetStartPoint(vsCMPart.vsCMPartWhole).Line - 1
                intEndLine = Member.GetEndPoint(vsCMPart.vsCMPartWhole).Line
                CommentRegEx = New Regex("^\s*'")
            End If
            ' GetLines(n, n + 1) returns just line n. It is read through an edit point made from
            ' Container's start point, using absolute line numbers.
            strLine = Container.StartPoint.CreateEditPoint.GetLines(intStartLine, intStartLine + 1)
            bFirstLine = True
            ' A line counts as blank when nothing is left after trimming leading spaces and tabs.
            ' Blank lines are collected too, so a gap between the comment block and the member,
            ' and blank lines above the block, end up in the result. The loop stops at the first
            ' non-blank line the pattern does not match, or at the top of the file. Because Or
            ' evaluates both sides, the regex also runs on blank lines.
            Do While strLine.TrimStart(New Char() {" ", Chr(9)}).Length = 0 Or CommentRegEx.Match(strLine).Success
                If bFirstLine Then
                    ' Lines are read bottom-up and each is inserted at the front, so the result
                    ' reads top-down. Only the line nearest the member has no trailing vbCr. For
                    ' example, "' a" above "' b" above the member yields "' a" & vbCr & "' b".
                    sbComments.Insert(0, strLine)
                Else
                    sbComments.Insert(0, strLine + vbCr)
                End If
                bFirstLine = False
                intStartLine = intStartLine - 1
                If intStartLine < 1 Then Exit Do
                strLine = Container.StartPoint.CreateEditPoint.GetLines(intStartLine, intStartLine + 1)
            Loop
            getFunctionComments = (sbComments.ToString)

        Catch ex As Exception
            ShowError(ex, ProcedureName)
            getFunctionComments = ""
        End Try

    End Function
    ''' <summary>
    ''' Returns the innermost recorded element of the given Kind whose StartLine..EndLine range
    ''' holds LineNumber, inclusive at both ends, or Nothing.
    ''' </summary>
    Private Function getMemberOnLine(ByVal LineNumber As Integer, ByVal Kind As EnvDTE.vsCMElement) As EnvDTE.CodeElement
        'get the member that is found for the current line number
        Dim ProcedureName As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "getMemberOnLine", "")
            Dim bFound As Boolean = False
            Dim i As Integer
            ' This instance is replaced on the first pass, and blkMember is only read when bFound
            ' is True.
            Dim blkMember As New CodeElementMember
            'run through the list backwards to ensure we find the object
            'deepest in the hierarchy for our line number
            For i = (m_Members.Count - 1) To 0 Step -1
                blkMember = CType(m_Members.GetByIndex(i), CodeElementMember)
                'loop until we find the start line of our member BEFORE our
                'line number
                If LineNumber >= blkMember.StartLine _
                    And LineNumber <= blkMember.EndLine _
                    And blkMember.Kind = Kind Then
                    bFound = True
                    Exit For
                End If
            Next
            'if we found our member that is associated with our current line number
            'then get the codeelement object reference for the object
            If bFound Then
                getMemberOnLine = blkMember.CodeElement
            Else
                getMemberOnLine = Nothing
            End If
        Catch ex As Exception
            ShowError(ex, ProcedureName)
            getMemberOnLine = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Replaces every recorded member with one entry per line number. The value stored is the
    ''' argument index, not a CodeElementMember, so while these entries are in place the cast in
    ''' getMemberOnLine fails and it returns Nothing from its Catch. A repeated line number makes
    ''' Add throw out of this Sub, leaving the list partly filled.
    ''' </summary>
    Public Sub SetFakeMembersForOptionsPreview(ByVal ParamArray LineNumbers() As Integer)
        m_Members.Clear()
        ' A ParamArray always starts at index 0. Passing no arguments leaves the list empty.
        For i As Integer = LBound(LineNumbers) To UBound(LineNumbers)
            m_Members.Add(LineNumbers(i), i)
        Next
    End Sub
End Class
