''' <summary>
''' Stand-in WSE module: the real modules are other products' plug-ins. It answers with the
''' sample values that Discovery names (WSE_*_SAMPLE), for the start and the tests.
''' </summary>
Public Class CDummyWSE
	Implements WSECore.IWSEModule

	Public ReadOnly Property ID() As String Implements WSECore.IWSEModule.ID
		Get
			Return "53AA6219-C4B5-4eb1-A648-49B88B1C3249"
		End Get
	End Property

	Public ReadOnly Property Name() As String Implements WSECore.IWSEModule.Name
		Get
			Return "Some Other Service"
		End Get
	End Property

	Public ReadOnly Property Verbiage() As String Implements WSECore.IWSEModule.Verbiage
		Get
			Return "Blah Blah Blah Blah Blah Blah Blah Blah Blah Blah."
		End Get
	End Property

	Public ReadOnly Property Version() As String Implements WSECore.IWSEModule.Version
		Get
			Return "1.0"
		End Get
	End Property

	Public ReadOnly Property moreInfoWebPage() As String Implements WSECore.IWSEModule.moreInfoWebPage
		Get
			Return "http://127.0.0.1:8080/dummyWSE.htm"
		End Get
	End Property

	Public ReadOnly Property productIsRequirements() As String() Implements WSECore.IWSEModule.productIsRequirements
		Get
			Return New String() {"WSEServer 1.0"}
		End Get
	End Property
End Class
