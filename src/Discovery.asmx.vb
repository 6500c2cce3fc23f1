' Builds an XML string that describes each service found by a CWSELoader in a configured folder.
' GetAllServiceInfo creates a new loader and walks its entries by 1-based ordinal. For each entry
' it writes one SERVICE element with the ID, name, description, version, more-info page, assembly
' file name and version requirements. The loader is held in a field only during that call:
' initLoader sets it and cleanup unloads and clears it, so every helper that reads moLoader must
' run between the two.
Imports System.Web.Services
Imports WSECore

<WebService(Namespace:="http://tempuri.org/WSEServer/Service1")> _
Public Class Discovery
	Inherits System.Web.Services.WebService

	Private Enum wseOrdinals
		wseOrdinal_WealthPoint = 1
		wseOrdinal_Sample
	End Enum
	Private Const WSE_ID_WEALTHPOINT As String = "E3DD510A-682D-498e-8C83-8BB21918EBD1"
	Private Const WSE_ID_SAMPLE As String = "53AA6219-C4B5-4eb1-A648-49B88B1C3249"

	Private Const WSE_VER_WEALTHPOINT As String = "1.0"
	Private Const WSE_VER_SAMPLE As String = "1.0"

	Private Const WSE_NAME_WEALTHPOINT As String = "WealthPoint"
	Private Const WSE_NAME_SAMPLE As String = "Some Other Service"

	Private Const WSE_ASSEMBLY_FILE_WEALTHPOINT As String = "Eltelix.WSE.WealthPointWSE.dll"
	Private Const WSE_ASSEMBLY_FILE_SAMPLE As String = "Eltelix.WSE.dummyWSE.dll"

	Private Const WSE_DESC_WEALTHPOINT As String = "Invoke the WealthPoint Online search engine directly from a Raiser's Edge constituent record."
	Private Const WSE_DESC_SAMPLE As String = "Blah Blah Blah Blah Blah Blah Blah Blah Blah Blah."

#Region " Web Services Designer Generated Code "

	'CODEGEN: This procedure is required by the Web Services Designer
	'Do not modify it using the code editor.
	Private components As System.ComponentModel.IContainer

	Public Sub New()
		MyBase.New()

		'CODEGEN: This call is required by the Web Services Designer.
		InitializeComponent()

	End Sub

	'Required by the Web Services Designer 
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	End Sub

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		'CODEGEN: This procedure is required by the Web Services Designer
		'Do not modify it using the code editor.
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

#End Region
	''' <summary>
	''' Nothing outside a GetAllServiceInfo call; the append helpers assume it is set.
	''' </summary>
	Private moLoader As CWSELoader

	<WebMethod()> Public Function GetAllServiceInfo() As String

		Dim sb As New System.Text.StringBuilder

		Try
			' Called inside the Try, so if loading fails the Finally still runs cleanup, and the
			' exception then propagates with no string returned.
			initLoader()
			sb.Append("<WSE>")
			sb.Append("<SERVICES>")

			addServicePayload(sb)

			sb.Append("</SERVICES>")
			sb.Append("</WSE>")
		Finally
			' Runs on both success and failure, so the loaded assemblies are unloaded however the
			' call exits.
			cleanup()
		End Try

		Return sb.ToString
	End Function

	Private Sub addServicePayload(ByVal sb As System.Text.StringBuilder)
		Dim sID As String
		Dim lngOrd As Integer

		' If count is zero, the result is just "<WSE><SERVICES></SERVICES></WSE>".
		For lngOrd = 1 To moLoader.count()
			sID = moLoader.ID(lngOrd)
			' Only the ID is fetched by ordinal; every other lookup is keyed by that ID.
			appendService(sb, sID, moLoader.Name(sID), moLoader.Verbiage(sID), moLoader.Version(sID), moLoader.moreInfoWebPage(sID))
		Next
	End Sub

	''' <summary>
	''' Writes the text as given between tags, e.g. ("VER", "1.0") gives &lt;VER&gt;1.0&lt;/VER&gt;.
	''' </summary>
	Private Function appendNodeAndValue(ByVal sb As System.Text.StringBuilder, ByVal sNode As String, ByVal sTxt As String)
		sb.Append("<" & sNode & ">")
		sb.Append(sTxt)
		sb.Append("</" & sNode & ">")
	End Function

	Private Function appendService(ByVal sb As System.Text.StringBuilder, ByVal sID As String, ByVal sName As String, _
												ByVal sVerbiage As String, ByVal sVersion As String, _
												ByVal sMore As String)

		sb.Append("<SERVICE>")

		appendNodeAndValue(sb, "ID", sID)
		appendNodeAndValue(sb, "NAME", sName)
		appendNodeAndValue(sb, "DESC", sVerbiage)
		appendNodeAndValue(sb, "VER", sVersion)
		appendNodeAndValue(sb, "MOREINFO", sMore)

		appendDownload(sb, moLoader.fileName(sID))
		appendVersionChecks(sb, sID)

		sb.Append("</SERVICE>")

	End Function

	Private Sub appendDownload(ByVal sb As System.Text.StringBuilder, ByVal sAssemblyFile As String)

		sb.Append("<FILES>")
		sb.Append("<FILE>")
		' Keeps only the file-name part, e.g. "C:\wse\a.dll" becomes "a.dll".
		sb.Append(System.IO.Path.GetFileName(sAssemblyFile))
		sb.Append("</FILE>")
		sb.Append("</FILES>")
	End Sub

	Private Sub appendVersionChecks(ByVal sb As System.Text.StringBuilder, ByVal sID As String)
		Dim i As Integer

		sb.Append("<VERSIONREQUIREMENTS>")

		' Requirement indexes are 1-based; a zero count leaves an empty VERSIONREQUIREMENTS
		' element.
		For i = 1 To moLoader.productIsRequirementCount(sID)
			sb.Append("<VERSIONREQUIREMENT>")
			sb.Append(moLoader.getProductIsRequirementCheck(sID, i))
			sb.Append("</VERSIONREQUIREMENT>")
		Next

		sb.Append("</VERSIONREQUIREMENTS>")
	End Sub

	Private Sub initLoader()
		' Unloads any loader still held before replacing it.
		cleanup()
		moLoader = New CWSELoader
		moLoader.init(getWebServiceAssemblyFolder)
	End Sub
	Private Sub cleanup()
		If moLoader IsNot Nothing Then
			moLoader.unloadAssemblies()
			moLoader = Nothing
		End If
	End Sub

	Private Function getWebServiceAssemblyFolder() As String
		' If the WSEFolder key is missing, Nothing is passed to init.
		Return System.Configuration.ConfigurationSettings.AppSettings("WSEFolder")

	End Function

End Class
