''' <summary>
''' Loads the WSE modules of a folder into an application domain of its own, keeps their values
''' by ID, and unloads that domain in unloadAssemblies.
''' </summary>
Public Class CWSELoader
	Private Const VAL_ID As Integer = 0
	Private Const VAL_NAME As Integer = 1
	Private Const VAL_VERBIAGE As Integer = 2
	Private Const VAL_VERSION As Integer = 3
	Private Const VAL_MOREINFO As Integer = 4
	Private Const VAL_FILE As Integer = 5
	Private Const VAL_REQUIREMENTS As Integer = 6

	Private moDomain As AppDomain
	Private moModules As New Collection

	''' <summary>Scans the folder (relative to the application base) for modules.</summary>
	Public Sub init(ByVal sFolder As String)
		Dim oSetup As New AppDomainSetup
		Dim oScanner As CScanner

		oSetup.ApplicationBase = IO.Path.GetDirectoryName(GetType(CWSELoader).Assembly.Location)
		moDomain = AppDomain.CreateDomain("WSEModules", Nothing, oSetup)
		oScanner = moDomain.CreateInstanceAndUnwrap(GetType(CScanner).Assembly.FullName, GetType(CScanner).FullName)
		For Each asValues As String() In oScanner.scan(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sFolder))
			moModules.Add(asValues, asValues(VAL_ID))
		Next
	End Sub

	Public Sub unloadAssemblies()
		If moDomain IsNot Nothing Then
			AppDomain.Unload(moDomain)
			moDomain = Nothing
		End If
	End Sub

	Public Function count() As Integer
		Return moModules.Count
	End Function

	Public Function ID(ByVal lngOrd As Integer) As String
		Return moModules(lngOrd)(VAL_ID)
	End Function

	Public Function Name(ByVal sID As String) As String
		Return moModules(sID)(VAL_NAME)
	End Function

	Public Function Verbiage(ByVal sID As String) As String
		Return moModules(sID)(VAL_VERBIAGE)
	End Function

	Public Function Version(ByVal sID As String) As String
		Return moModules(sID)(VAL_VERSION)
	End Function

	Public Function moreInfoWebPage(ByVal sID As String) As String
		Return moModules(sID)(VAL_MOREINFO)
	End Function

	Public Function fileName(ByVal sID As String) As String
		Return moModules(sID)(VAL_FILE)
	End Function

	Public Function productIsRequirementCount(ByVal sID As String) As Integer
		Return moModules(sID).Length - VAL_REQUIREMENTS
	End Function

	Public Function getProductIsRequirementCheck(ByVal sID As String, ByVal i As Integer) As String
		Return moModules(sID)(VAL_REQUIREMENTS + i - 1)
	End Function

	''' <summary>
	''' Runs inside the loader's domain: loads each assembly of the folder and reads the values of
	''' every public module class in it, so that only strings cross back to the caller.
	''' </summary>
	Private Class CScanner
		Inherits MarshalByRefObject

		Public Function scan(ByVal sFolder As String) As String()()
			Dim oValues As New List(Of String())
			Dim oModule As IWSEModule
			Dim asValues As List(Of String)

			For Each sFile As String In IO.Directory.GetFiles(sFolder, "*.dll")
				For Each oType As Type In Reflection.Assembly.LoadFrom(sFile).GetExportedTypes()
					If oType.IsClass AndAlso Not oType.IsAbstract AndAlso GetType(IWSEModule).IsAssignableFrom(oType) Then
						oModule = Activator.CreateInstance(oType)
						asValues = New List(Of String)(New String() {oModule.ID, oModule.Name, oModule.Verbiage, oModule.Version, oModule.moreInfoWebPage, sFile})
						asValues.AddRange(oModule.productIsRequirements)
						oValues.Add(asValues.ToArray)
					End If
				Next
			Next
			Return oValues.ToArray
		End Function
	End Class
End Class
