' Plain stand-in of the Visual Studio commands and command bars (EnvDTE.Commands, Microsoft.VisualStudio.CommandBars):
' real WinForms menus and tool strips whose command controls call Exec on the add-in that registered the
' command; not the real thing.
Namespace VSHost

    Public Class CommandSet
        Implements EnvDTE.Commands
        Private ReadOnly m_Commands As New Dictionary(Of String, Cmd)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Throws for an unknown command.</summary>
        Public Function Item(index As Object, Optional ID As Integer = -1) As EnvDTE.Command Implements EnvDTE.Commands.Item
            Dim c As Cmd = Nothing
            If Not m_Commands.TryGetValue(CStr(index), c) Then Throw New ArgumentException("No command " & CStr(index))
            Return c
        End Function

        ''' <summary>
        ''' MSOButton, Bitmap, ContextUIGUIDs and vsCommandDisabledFlagsValue are ignored here, so
        ''' the command gets no icon and no initial disabled state, whereas Visual Studio uses them
        ''' for the command's picture and its status before the add-in loads.
        ''' </summary>
        Public Function AddNamedCommand(AddInInstance As EnvDTE.AddIn, Name As String, ButtonText As String, Tooltip As String, MSOButton As Boolean,
                                        Optional Bitmap As Integer = 0, Optional ByRef ContextUIGUIDs As Object() = Nothing,
                                        Optional vsCommandDisabledFlagsValue As Integer = 16) As EnvDTE.Command Implements EnvDTE.Commands.AddNamedCommand
            Dim fullName = AddInInstance.ProgID & "." & Name
            If m_Commands.ContainsKey(fullName) Then Throw New ArgumentException("Command " & fullName & " exists")
            Dim c As New Cmd With {.FullName = fullName, .ButtonText = ButtonText, .Tooltip = Tooltip, .AddIn = DirectCast(AddInInstance, AddIn)}
            m_Commands(fullName) = c
            Return c
        End Function
    End Class

    Public Class Cmd
        Implements EnvDTE.Command
        Public FullName, ButtonText, Tooltip As String
        Public AddIn As AddIn

        ''' <summary>A menu item or tool button at the 1-based Position of the bar; a click runs Exec.</summary>
        Public Function AddControl(Owner As Object, Optional Position As Integer = 1) As Object Implements EnvDTE.Command.AddControl
            Dim bar = DirectCast(Owner, Bar)
            Dim item As ToolStripItem = If(bar.IsMenu, New ToolStripMenuItem(ButtonText), New ToolStripButton(ButtonText))
            item.ToolTipText = Tooltip
            Dim b As New BarButton(item, bar)
            AddHandler item.Click, Sub() Exec()
            bar.Insert(item, Position)
            Return b
        End Function

        Public Sub Exec()
            Dim vIn As Object = Nothing, vOut As Object = Nothing, handled As Boolean
            ' QueryStatus is never called in this stub, so a control stays enabled and visible
            ' whatever the add-in would report, unlike Visual Studio, which asks it for the
            ' command's state; the output value and the handled flag are dropped.
            DirectCast(AddIn.Object, EnvDTE.IDTCommandTarget).Exec(FullName, EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault, vIn, vOut, handled)
        End Sub
    End Class

    ''' <summary>The bars: "MenuBar" (the window's MenuStrip) and the tool strips added to ToolPanel.</summary>
    Public Class CommandBarSet
        Implements Microsoft.VisualStudio.CommandBars.CommandBars
        Public ReadOnly MenuStrip As New MenuStrip
        Public ReadOnly ToolPanel As New Panel With {.Dock = DockStyle.Top, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
        Private ReadOnly m_Bars As New List(Of Bar)

        Public Sub New()
            m_Bars.Add(New Bar(MenuStrip, Me) With {.Name = "MenuBar"})
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Microsoft.VisualStudio.CommandBars.CommandBar Implements Microsoft.VisualStudio.CommandBars.CommandBars.Item
            Get
                If Not TypeOf Index Is String Then Return m_Bars(CInt(Index) - 1)
                Dim b = m_Bars.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If b Is Nothing Then Throw New ArgumentException("No command bar " & CStr(Index))
                Return b
            End Get
        End Property

        Public Function Add(Optional Name As Object = Nothing, Optional Position As Object = Nothing, Optional MenuBar As Object = Nothing, Optional Temporary As Object = Nothing) As Microsoft.VisualStudio.CommandBars.CommandBar Implements Microsoft.VisualStudio.CommandBars.CommandBars.Add
            Dim strip As New ToolStrip With {.Text = CStr(Name), .Dock = DockStyle.Top}
            ToolPanel.Controls.Add(strip)
            strip.BringToFront()
            Dim b As New Bar(strip, Me) With {.Name = CStr(Name)}
            If TypeOf Position Is Integer OrElse TypeOf Position Is Microsoft.VisualStudio.CommandBars.MsoBarPosition Then b.Position = CType(Position, Microsoft.VisualStudio.CommandBars.MsoBarPosition)
            m_Bars.Add(b)
            Return b
        End Function

        Friend Sub Remove(b As Bar)
            m_Bars.Remove(b)
            ToolPanel.Controls.Remove(b.Strip)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Bars.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>A command bar over a WinForms strip: the menu bar, a tool strip, or a popup's drop-down. Position, RowIndex, Left and Top are kept.</summary>
    Public Class Bar
        Implements Microsoft.VisualStudio.CommandBars.CommandBar
        Public ReadOnly Strip As ToolStrip
        Private ReadOnly m_Set As CommandBarSet
        Private ReadOnly m_Controls As BarControls

        Public Sub New(strip As ToolStrip, owner As CommandBarSet)
            Me.Strip = strip
            m_Set = owner
            m_Controls = New BarControls(Me)
        End Sub

        Public ReadOnly Property IsMenu As Boolean
            Get
                Return TypeOf Strip Is MenuStrip OrElse TypeOf Strip Is ToolStripDropDownMenu
            End Get
        End Property

        ''' <summary>Puts the item before the control at the 1-based position, or last.</summary>
        Friend Sub Insert(item As ToolStripItem, position As Integer)
            Dim all = m_Controls.All()
            If position >= 1 AndAlso position <= all.Count Then
                Dim at = Strip.Items.IndexOf(all(position - 1).Item)
                If all(position - 1).Separator IsNot Nothing Then at -= 1
                Strip.Items.Insert(at, item)
            Else
                Strip.Items.Add(item)
            End If
        End Sub

        Public Property Name As String Implements Microsoft.VisualStudio.CommandBars.CommandBar.Name

        Public Sub Delete() Implements Microsoft.VisualStudio.CommandBars.CommandBar.Delete
            m_Set.Remove(Me)
        End Sub

        ''' <summary>
        ''' These four are only stored: changing them does not move, dock or float the strip, unlike
        ''' Visual Studio, which lays the bar out by them.
        ''' </summary>
        Public Property Position As Microsoft.VisualStudio.CommandBars.MsoBarPosition = Microsoft.VisualStudio.CommandBars.MsoBarPosition.msoBarTop Implements Microsoft.VisualStudio.CommandBars.CommandBar.Position
        Public Property RowIndex As Integer Implements Microsoft.VisualStudio.CommandBars.CommandBar.RowIndex
        Public Property Left As Integer Implements Microsoft.VisualStudio.CommandBars.CommandBar.Left
        Public Property Top As Integer Implements Microsoft.VisualStudio.CommandBars.CommandBar.Top

        Public ReadOnly Property Controls As Microsoft.VisualStudio.CommandBars.CommandBarControls Implements Microsoft.VisualStudio.CommandBars.CommandBar.Controls
            Get
                Return m_Controls
            End Get
        End Property

        Public Property Visible As Boolean Implements Microsoft.VisualStudio.CommandBars.CommandBar.Visible
            Get
                Return Strip.Visible
            End Get
            Set(value As Boolean)
                If Not TypeOf Strip Is ToolStripDropDown Then Strip.Visible = value
            End Set
        End Property

        Public Property Enabled As Boolean Implements Microsoft.VisualStudio.CommandBars.CommandBar.Enabled
            Get
                Return Strip.Enabled
            End Get
            Set(value As Boolean)
                Strip.Enabled = value
            End Set
        End Property
    End Class

    ''' <summary>The controls of a bar: the strip items that carry a control (separators do not).</summary>
    Public Class BarControls
        Implements Microsoft.VisualStudio.CommandBars.CommandBarControls
        Private ReadOnly m_Bar As Bar

        Public Sub New(bar As Bar)
            m_Bar = bar
        End Sub

        Friend Function All() As List(Of BarControl)
            Return m_Bar.Strip.Items.Cast(Of ToolStripItem)().Select(Function(i) TryCast(i.Tag, BarControl)).Where(Function(c) c IsNot Nothing).ToList()
        End Function

        Public ReadOnly Property Count As Integer Implements Microsoft.VisualStudio.CommandBars.CommandBarControls.Count
            Get
                Return All().Count
            End Get
        End Property

        ''' <summary>A popup (msoControlPopup) or a combo box (msoControlComboBox); any other type gives a button without a command.</summary>
        Public Function Add(Optional Type As Object = Nothing, Optional Id As Object = Nothing, Optional Parameter As Object = Nothing, Optional Before As Object = Nothing, Optional Temporary As Object = Nothing) As Microsoft.VisualStudio.CommandBars.CommandBarControl Implements Microsoft.VisualStudio.CommandBars.CommandBarControls.Add
            ' Id, Parameter and Temporary are ignored here, so an Id gives no built-in control and
            ' Parameter is not set on the new control, as they are in Visual Studio's command
            ' bars.
            Dim kind = If(TypeOf Type Is Integer OrElse TypeOf Type Is Microsoft.VisualStudio.CommandBars.MsoControlType, CInt(Type), 1)
            Dim c As BarControl
            Select Case kind
                Case Microsoft.VisualStudio.CommandBars.MsoControlType.msoControlPopup
                    c = New BarPopup(New ToolStripMenuItem, m_Bar)
                Case Microsoft.VisualStudio.CommandBars.MsoControlType.msoControlComboBox
                    c = New BarCombo(New ToolStripComboBox, m_Bar)
                Case Else
                    c = New BarButton(If(m_Bar.IsMenu, New ToolStripMenuItem, CType(New ToolStripButton, ToolStripItem)), m_Bar)
            End Select
            m_Bar.Insert(c.Item, If(TypeOf Before Is Integer, CInt(Before), 0))
            Return c
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return All().GetEnumerator()
        End Function
    End Class

    ''' <summary>A control over one strip item (Item.Tag is the control).</summary>
    Public Class BarControl
        Implements Microsoft.VisualStudio.CommandBars.CommandBarControl
        Public ReadOnly Item As ToolStripItem
        Public ReadOnly Bar As Bar
        ''' <summary>The separator BeginGroup puts before the item.</summary>
        Public Separator As ToolStripSeparator

        Public Sub New(item As ToolStripItem, bar As Bar)
            Me.Item = item
            Me.Bar = bar
            item.Tag = Me
        End Sub

        Public Overridable Property Caption As String Implements Microsoft.VisualStudio.CommandBars.CommandBarControl.Caption
            Get
                Return Item.Text
            End Get
            Set(value As String)
                Item.Text = value
            End Set
        End Property

        Public Property Visible As Boolean Implements Microsoft.VisualStudio.CommandBars.CommandBarControl.Visible
            Get
                Return Item.Available
            End Get
            Set(value As Boolean)
                Item.Available = value
            End Set
        End Property

        Public Property Enabled As Boolean Implements Microsoft.VisualStudio.CommandBars.CommandBarControl.Enabled
            Get
                Return Item.Enabled
            End Get
            Set(value As Boolean)
                Item.Enabled = value
            End Set
        End Property

        Public Property BeginGroup As Boolean Implements Microsoft.VisualStudio.CommandBars.CommandBarControl.BeginGroup
            Get
                Return Separator IsNot Nothing
            End Get
            Set(value As Boolean)
                If value = BeginGroup Then Return
                If value Then
                    Separator = New ToolStripSeparator
                    Bar.Strip.Items.Insert(Bar.Strip.Items.IndexOf(Item), Separator)
                Else
                    Bar.Strip.Items.Remove(Separator)
                    Separator = Nothing
                End If
            End Set
        End Property

        Public Property Parameter As String Implements Microsoft.VisualStudio.CommandBars.CommandBarControl.Parameter

        Public Sub Delete(Optional Temporary As Object = Nothing) Implements Microsoft.VisualStudio.CommandBars.CommandBarControl.Delete
            BeginGroup = False
            Bar.Strip.Items.Remove(Item)
        End Sub
    End Class

    ''' <summary>Style and FaceId are kept; no icons are drawn.</summary>
    Public Class BarButton
        Inherits BarControl
        Implements Microsoft.VisualStudio.CommandBars.CommandBarButton

        Public Sub New(item As ToolStripItem, bar As Bar)
            MyBase.New(item, bar)
        End Sub

        Public Property Style As Microsoft.VisualStudio.CommandBars.MsoButtonStyle Implements Microsoft.VisualStudio.CommandBars.CommandBarButton.Style
        Public Property FaceId As Integer Implements Microsoft.VisualStudio.CommandBars.CommandBarButton.FaceId
    End Class

    Public Class BarPopup
        Inherits BarControl
        Implements Microsoft.VisualStudio.CommandBars.CommandBarPopup
        Private ReadOnly m_Sub As Bar

        Public Sub New(item As ToolStripMenuItem, bar As Bar)
            MyBase.New(item, bar)
            m_Sub = New Bar(item.DropDown, Nothing)
        End Sub

        Public ReadOnly Property CommandBar As Microsoft.VisualStudio.CommandBars.CommandBar Implements Microsoft.VisualStudio.CommandBars.CommandBarPopup.CommandBar
            Get
                Return m_Sub
            End Get
        End Property

        Public ReadOnly Property Controls As Microsoft.VisualStudio.CommandBars.CommandBarControls Implements Microsoft.VisualStudio.CommandBars.CommandBarPopup.Controls
            Get
                Return m_Sub.Controls
            End Get
        End Property
    End Class

    ''' <summary>A combo box; ListIndex is 1-based (0 = none); Change is raised when the user picks an entry, not when the add-in sets one.</summary>
    Public Class BarCombo
        Inherits BarControl
        Implements Microsoft.VisualStudio.CommandBars.CommandBarComboBox
        Private ReadOnly m_Box As ToolStripComboBox
        Private m_Setting As Boolean

        Public Event Change(Ctrl As Microsoft.VisualStudio.CommandBars.CommandBarComboBox) Implements Microsoft.VisualStudio.CommandBars.CommandBarComboBox.Change

        Public Sub New(item As ToolStripComboBox, bar As Bar)
            MyBase.New(item, bar)
            m_Box = item
            AddHandler item.SelectedIndexChanged, Sub() If Not m_Setting Then RaiseEvent Change(Me)
        End Sub

        Public Overrides Property Caption As String
        Public Property Style As Microsoft.VisualStudio.CommandBars.MsoComboStyle Implements Microsoft.VisualStudio.CommandBars.CommandBarComboBox.Style

        Public Sub AddItem(Text As String, Optional Index As Object = Nothing) Implements Microsoft.VisualStudio.CommandBars.CommandBarComboBox.AddItem
            If TypeOf Index Is Integer Then m_Box.Items.Insert(CInt(Index) - 1, Text) Else m_Box.Items.Add(Text)
        End Sub

        Public Property TooltipText As String Implements Microsoft.VisualStudio.CommandBars.CommandBarComboBox.TooltipText
            Get
                Return m_Box.ToolTipText
            End Get
            Set(value As String)
                m_Box.ToolTipText = value
            End Set
        End Property

        Public Property DropDownWidth As Integer Implements Microsoft.VisualStudio.CommandBars.CommandBarComboBox.DropDownWidth
            Get
                Return m_Box.DropDownWidth
            End Get
            Set(value As Integer)
                m_Box.DropDownWidth = value
            End Set
        End Property

        Public Property Width As Integer Implements Microsoft.VisualStudio.CommandBars.CommandBarComboBox.Width
            Get
                Return m_Box.Width
            End Get
            Set(value As Integer)
                m_Box.Width = value
            End Set
        End Property

        Public Property ListIndex As Integer Implements Microsoft.VisualStudio.CommandBars.CommandBarComboBox.ListIndex
            Get
                Return m_Box.SelectedIndex + 1
            End Get
            Set(value As Integer)
                m_Setting = True
                m_Box.SelectedIndex = value - 1
                m_Setting = False
            End Set
        End Property

        Public Property Text As String Implements Microsoft.VisualStudio.CommandBars.CommandBarComboBox.Text
            Get
                Return m_Box.Text
            End Get
            Set(value As String)
                m_Setting = True
                m_Box.Text = value
                m_Setting = False
            End Set
        End Property
    End Class
End Namespace
