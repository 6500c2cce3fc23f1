''' <summary>
''' The module contract: a WSE module is a public class with a parameterless constructor that
''' implements this interface; CWSELoader finds it in the assemblies of the WSEFolder folder.
''' </summary>
Public Interface IWSEModule
	ReadOnly Property ID() As String
	ReadOnly Property Name() As String
	ReadOnly Property Verbiage() As String
	ReadOnly Property Version() As String
	ReadOnly Property moreInfoWebPage() As String
	ReadOnly Property productIsRequirements() As String()
End Interface
