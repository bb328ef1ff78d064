Imports System.Configuration.Install

' Does the setup program's part: after the files are copied, runs Installer1 as a custom action.
' Usage: example TARGETDIR/ SOURCEDIR/ (each ending with the path separator)
Public Module Program
	Public Sub Main(ByVal args() As String)
		Dim installer As New ClassLibrary1.Installer1()
		installer.Context = New InstallContext()
		installer.Context.Parameters("TargetDir") = args(0)
		installer.Context.Parameters("SourceDir") = args(1)
		installer.Install(New Hashtable())
	End Sub
End Module
