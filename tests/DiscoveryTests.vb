Imports WSECore
Imports Xunit

''' <summary>
''' Checks module discovery end to end: the first test compares Discovery's XML with the values
''' CDummyWSE returns, the second plants a non-assembly dll in the configured module folder and
''' expects a throw followed by a cleared moLoader field, and the third scans folders holding no
''' module classes.
''' </summary>
Public Class DiscoveryTests

	<Fact> Public Sub GetAllServiceInfoListsTheStandInModule()
		Assert.Equal("<WSE><SERVICES><SERVICE>" &
			"<ID>53AA6219-C4B5-4eb1-A648-49B88B1C3249</ID><NAME>Some Other Service</NAME>" &
			"<DESC>Blah Blah Blah Blah Blah Blah Blah Blah Blah Blah.</DESC><VER>1.0</VER>" &
			"<MOREINFO>http://127.0.0.1:8080/dummyWSE.htm</MOREINFO><FILES><FILE>dummyWSE.dll</FILE></FILES>" &
			"<VERSIONREQUIREMENTS><VERSIONREQUIREMENT>WSEServer 1.0</VERSIONREQUIREMENT></VERSIONREQUIREMENTS>" &
			"</SERVICE></SERVICES></WSE>", New Discovery().GetAllServiceInfo())
	End Sub

	<Fact> Public Sub GetAllServiceInfoUnloadsTheModulesWhenALoaderCallFails()
		Dim sBroken As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, System.Configuration.ConfigurationSettings.AppSettings("WSEFolder"), "broken.dll")
		Dim oDiscovery As New Discovery

		' Assembly.LoadFrom in CScanner.scan fails on this plain text, so the whole scan throws.
		IO.File.WriteAllText(sBroken, "not an assembly")
		Try
			Assert.ThrowsAny(Of Exception)(Function() oDiscovery.GetAllServiceInfo())
		Finally
			' Deleting in Finally keeps the broken file from failing later runs.
			IO.File.Delete(sBroken)
		End Try
		Assert.Null(GetType(Discovery).GetField("moLoader", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oDiscovery))
	End Sub

	<Fact> Public Sub LoaderPassesOverFoldersAndAssembliesWithoutModules()
		Dim sFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
		Dim oLoader As New CWSELoader

		IO.Directory.CreateDirectory(sFolder)
		oLoader.init(sFolder)
		Assert.Equal(0, oLoader.count())
		oLoader.unloadAssemblies()

		' WSECore defines IWSEModule but no concrete class implementing it, so CScanner adds
		' nothing for it.
		IO.File.Copy(GetType(CWSELoader).Assembly.Location, IO.Path.Combine(sFolder, "WSECore.dll"))
		IO.File.Copy(GetType(Discovery).Assembly.Location, IO.Path.Combine(sFolder, "WSEServer.dll"))
		oLoader = New CWSELoader
		oLoader.init(sFolder)
		Assert.Equal(0, oLoader.count())
		oLoader.unloadAssemblies()
		IO.Directory.Delete(sFolder, True)
	End Sub

End Class
