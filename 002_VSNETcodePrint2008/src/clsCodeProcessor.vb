Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports C1.C1Preview

Partial Friend Class clsCodeProcessor

	Implements IDisposable

	''' <summary>
	''' Holds the state for building a printable code document (preview canvases, index, table of
	''' contents, outlines, exclusion tables and progress counters) and works out which languages
	''' the user's registration codes unlock. The print document's long-operation events drive the
	''' progress form's bar, and the progress form's Cancelled event sets the global cancel flag
	''' that the printing code polls. ChabiOks clears the global language flags, checks each stored
	''' code with getProductCode and turns the flags back on for a full or valid upgrade code.
	''' CheckChildren walks a tree of selected items to count how many would be printed.
	''' </summary>
	Private Const COMPONENT_NAME As String = "clsCodeProcessor"
	Private m_IncorrectVersion As Boolean
	Private Const EOT As String = Chr(3)
	'Registration...
	Private WithEvents CheckRegistration As clsChabiWala
	Private m_ApplicationTampered As Boolean
	Private m_Comments As ArrayList = New ArrayList
	Private m_CoversheetCanvas As S1PrintPreviewControl.S1RenderCanvas
	Private m_CurrentIndent As Long
	Private m_CurrentIndentSpaces As Integer
	Private m_CurrentOutline As OutlinesSupport.Outline = Nothing
	Private m_CurrentPrintPreviewControl As S1PrintPreviewControl.S1PrintPreviewControl
	Private m_ExcludedFiles As Hashtable = New Hashtable
	Private m_ExcludedFolders As Hashtable = New Hashtable
	''' <summary>
	''' WithEvents lets this class handle the preview form's events while the field refers to a
	''' form.
	''' </summary>
	Private WithEvents m_fPreview As frmPreview

	''' <summary>
	''' Both the progress bar update in m_PrintDocument_LongOperation and the cancel handler depend
	''' on this field being set while printing runs.
	''' </summary>
	Private WithEvents m_fProgress As frmProgress
	Private m_IndexTable As SortedList

	' Line number to account for the added script

	Private m_LineNumberMargin As Integer
	Private m_lMax As Integer
	Private m_Members As SortedList = New SortedList
	Private m_objIndex As clsIndex = New clsIndex
	Private m_objTOC As clsTOC = New clsTOC
	Private m_Outlines As SortedList
	Private m_OutputDivider As Main.enDividers
	Private m_Preview As Boolean
	Private m_PreviousToken As Main.TokenEntry
	''' <summary>
	''' Its LongOperation event feeds the progress bar.
	''' </summary>
	Private WithEvents m_PrintDocument As S1PrintPreviewControl.S1PrintDocument
	Private m_PrintingCodeLine As Boolean
	Private m_ProcessingStyleTag As Boolean
	Private m_ProductCode As Main.en_PRODUCT_CODES
	Private m_ProgressCounterMemberLines As Long
	Private m_ProgressCounterMembers As Long
	Private m_ProgressCounterProjectItems As Long
	Private m_ProgressCounterProjects As Long
	Private m_RegisteredCode As String = ""
	Private m_RegisteredUser As String = ""
	Private m_RegisteredVersion As Double
	Private m_RenderCanvas As S1PrintPreviewControl.S1RenderCanvas
	Private m_RenderIndexCanvas As S1PrintPreviewControl.S1RenderCanvas
	Private m_RenderSourceCode As S1PrintPreviewControl.S1RenderSourceCode
	Private m_TocCanvas As S1PrintPreviewControl.S1RenderCanvas

	Private m_WindowsOpenedByAddIn As New Microsoft.VisualBasic.Collection
	Private m_CurrentStyle As C1.C1Preview.Style

	''' <summary>
	''' ShowOutput is ignored; any cancel only raises the global flag for the printing loop to see.
	''' </summary>
	Private Sub m_fProgress_Cancelled(ByVal ShowOutput As Boolean) Handles m_fProgress.Cancelled
		g_fCancelPrinting = True
	End Sub

	''' <summary>
	''' These three handlers copy values into fields only while CheckRegistration refers to an
	''' object, which Chabi arranges.
	''' </summary>
	Private Sub CheckRegistration_RegisteredKey(ByRef Key As String) Handles CheckRegistration.RegisteredKey
		m_RegisteredCode = Key
	End Sub

	Private Sub CheckRegistration_RegisteredProductCode(ByRef ProductCode As Main.en_PRODUCT_CODES) Handles CheckRegistration.RegisteredProductCode
		m_ProductCode = ProductCode
	End Sub

	Private Sub CheckRegistration_RegisteredVersion(ByRef Version As Short) Handles CheckRegistration.RegisteredVersion
		m_RegisteredVersion = Version
	End Sub

	Private Sub m_PrintDocument_LongOperation(ByVal sender As Object, ByVal e As C1.C1Preview.LongOperationEventArgs) Handles m_PrintDocument.LongOperation

		If m_fProgress Is Nothing Then
			Exit Sub
		End If

		' e.Complete is a fraction, so 0.456 gives 46; a result of 0 or below is raised to 1.
		Dim nValue As Integer = e.Complete * 100

		If nValue <= 0 Then
			nValue = 1
		End If
		m_fProgress.pbrGenerate.Value = nValue
		' Pumping messages here keeps the progress form responsive, so a Cancel click can reach
		' m_fProgress_Cancelled during a long render.
		Application.DoEvents()

	End Sub

	Private Sub Chabi(ByVal UserName As String, ByVal RegistrationCode As String)

		Dim objLicenseKey As clsLicenseKey = New clsLicenseKey

		CheckRegistration = New clsChabiWala
		CheckRegistration.ChabiWala(UserName, RegistrationCode)
		' Clearing the WithEvents field detaches the handlers, so only events raised during
		' ChabiWala update the registration fields.
		CheckRegistration = Nothing
	End Sub

	Private Sub ChabiOks()

		Dim i As Integer
		Dim eCode As Main.en_PRODUCT_CODES
		Dim szUserName As String = ""
		Dim szRegCode As String
		szRegCode = ""
		Dim aRegCodes(3) As String
		Dim szUpgradeRegCode As String

		' Revert to defaults.
		g_RegisteredLanguages.Basic = False
		g_RegisteredLanguages.CSharp = False
		g_RegisteredLanguages.JSharp = False
		g_RegisteredLanguages.ASP = False
		g_RegisteredLanguages.CSS = False

		' The user has altered the registration information(s) -- validate.
		szUserName = Trim(g_objOptions.Registration.UserName)
		aRegCodes(0) = Trim(g_objOptions.Registration.RegistrationCode_DeveloperSuite)
		aRegCodes(1) = Trim(g_objOptions.Registration.RegistrationCode_Basic)
		aRegCodes(2) = Trim(g_objOptions.Registration.RegistrationCode_CSharp)
		aRegCodes(3) = Trim(g_objOptions.Registration.RegistrationCode_JSharp)
		szUpgradeRegCode = Trim(g_objOptions.Registration.UpgradeRegistrationCode)
		Dim code As Main.en_PRODUCT_CODES
		' Codes are checked in turn and flags are only ever turned on, so one valid code is
		' enough; blank entries are skipped.
		For i = 0 To aRegCodes.Length - 1
			szRegCode = aRegCodes(i)
			If szRegCode = "" Then
				Continue For
			End If

			eCode = getProductCode(szUserName, szRegCode)

			Select Case eCode
				Case Main.en_PRODUCT_CODES.PRODUCT_CODE_VSNETCODEPRINT_2008
					g_RegisteredLanguages.Basic = True
					g_RegisteredLanguages.CSharp = True
					g_RegisteredLanguages.JSharp = True
					g_RegisteredLanguages.ASP = True
					g_RegisteredLanguages.CSS = True
					Continue For

				' An empty Case leaves the Select and goes on to the upgrade check below.
				Case Main.en_PRODUCT_CODES.PRODUCT_CODE_VSNETCODEPRINT_2008_UPGRADE
					' Fall through to validate below.

				Case Else
					Continue For
			End Select

			' If we get here, the user is attempting to upgrade a registration
			' and an upgrade registration code must be specified.
			If szUpgradeRegCode = "" Then
				Continue For
			End If

			' If the user previously registered with this tool, the upgrade code
			' becomes the developer's suite code.
			If isPuraniChabi(szUserName, Trim(szUpgradeRegCode), code) Then
				g_RegisteredLanguages.Basic = True
				g_RegisteredLanguages.CSharp = True
				g_RegisteredLanguages.JSharp = True
				g_RegisteredLanguages.ASP = True
			End If
		Next
	End Sub

	Private Function isPuraniChabi(ByVal UserName As String, ByVal RegistrationCode As String, ByRef ProductCode As Main.en_PRODUCT_CODES) As Boolean

		Dim i As Integer
		Dim objLicenseKey As clsLicenseKey = New clsLicenseKey
		Dim nCode As Long
		Dim Parts() As String = Nothing

		Dim Found As Boolean = False
		' A null code or a first segment that is not hex is caught here, leaving Parts as Nothing
		' or nCode as 0.
		Try
			Parts = RegistrationCode.Split("-"c)
			nCode = CType("&H" & Parts(0), Long)
		Catch ex As Exception
		End Try

		For i = 0 To g_UpgradeproductCodes.Length() - 1
			' A code such as "1A-x-y-z" matches when 26 is in g_UpgradeproductCodes and the three
			' segments after it are not empty; fewer than four segments never match.
			If Parts IsNot Nothing AndAlso Parts.Length > 3 AndAlso (nCode = g_UpgradeproductCodes(i) And (Not Parts(1) = "") And (Not Parts(2) = "") And (Not Parts(3) = "")) Then
				Found = True
				Exit For
			End If
		Next i

		If Found Then
			ProductCode = Main.en_PRODUCT_CODES.PRODUCT_CODE_VSNETCODEPRINT_2008_UPGRADE
		Else
			ProductCode = Main.en_PRODUCT_CODES.PRODUCT_CODE_NONE
		End If

		isPuraniChabi = Found

	End Function

	''' <summary>
	''' The count is accumulated through the ByRef argument, so the caller must start it at zero;
	''' each level counts its own node and then recurses depth-first into every child.
	''' </summary>
	Private Sub CheckChildren(ByVal ndx As TreeNode, ByRef SomethingPrinted As Integer)

		Const THIS_PROC As String = "CheckChildren"
		Dim ChildNode As System.Windows.Forms.TreeNode
		Dim nt As NodeTag
		Dim objectName As String = ""

		Try
			g_objTrace.SetContext(COMPONENT_NAME, THIS_PROC, "")

			' A Tag that is not a NodeTag throws here; the Catch reports it and skips that node's
			' subtree, while its siblings are still visited by the parent's loop.
			nt = ndx.Tag
			' Folder nodes add nothing themselves, but their children are still counted.
			If nt.SelectForTOC And nt.KindName <> "Folder" Then
				SomethingPrinted += 1
			End If
			' Don't print in the table of contents if no sub-item was printed.

			For Each ChildNode In ndx.Nodes
				CheckChildren(ChildNode, SomethingPrinted)
			Next

		Catch ex As Exception

			ShowError(ex, objectName)

		End Try

	End Sub

End Class
