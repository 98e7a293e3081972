Option Compare Text
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdCopyIDEEditorFonts As System.Windows.Forms.Button
    Friend WithEvents clrFonts As Belvenex.ColorPicker.ColorPicker
    Friend WithEvents chkHideASPNETFontItems As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseEditorFonts As System.Windows.Forms.CheckBox
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents chkMonochromePrinting As System.Windows.Forms.CheckBox
    Friend WithEvents cboFontName As System.Windows.Forms.ComboBox
    Friend WithEvents cboFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents lstFontFor As System.Windows.Forms.ListBox
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents lblFontsfor As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents tbMain_Line_Numbers As System.Windows.Forms.TabPage
    Friend WithEvents grpGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents grpResetLineNumbers As System.Windows.Forms.GroupBox
    Friend WithEvents lblLineInterval As System.Windows.Forms.Label
    Friend WithEvents txtLineNumberStep As ctrlDecimal.ctrlDecimal
    Friend WithEvents optResetLineNumbersStartOfProjectItem As System.Windows.Forms.RadioButton
    Friend WithEvents optResetLineNumbersStartOfProcedure As System.Windows.Forms.RadioButton
    Friend WithEvents optResetLineNumbersNever As System.Windows.Forms.RadioButton
    Friend WithEvents tbMain As System.Windows.Forms.TabControl
    Friend WithEvents S1PrintPreviewControl As S1PrintPreviewControl.S1PrintPreviewControl
    ''' <summary>
    ''' Tree nodes and toolbar buttons point at images in a list by index or key. Reordering or
    ''' removing images in imgOptions or imgToolbar changes or blanks the icons that refer to them.
    ''' </summary>
    Friend WithEvents imgOptions As System.Windows.Forms.ImageList
    Friend WithEvents imgToolbar As System.Windows.Forms.ImageList
    Friend WithEvents chkFontBold As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboPreviewLanguage As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Radio buttons that share a parent control exclude each other on their own. This one,
    ''' rbtnDividerLine and rbtnDividerNone only act as a single choice while they sit in the same
    ''' container.
    ''' </summary>
    Friend WithEvents rbtnDividerPage As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' The field starts as Nothing, so any read before the first assignment has to allow for a
    ''' missing node.
    ''' </summary>
    Private LastSelectedNode As TreeNode
    ''' <summary>
    ''' The field starts as Nothing, not an empty string. Member calls on it, such as Length or
    ''' Trim, throw until it has been assigned.
    ''' </summary>
    ''' <summary>
    ''' Both flags start as False, because Boolean fields take that default until code sets them.
    ''' </summary>
    Private m_LoadingDivider As Boolean
    Private m_UpdatePreview As Boolean

End Class
