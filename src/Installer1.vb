Imports System.Configuration.Install
Imports System.IO

<System.ComponentModel.RunInstallerAttribute(True)> Public Class Installer1
	Inherits System.Configuration.Install.Installer

	Public Sub New()
		MyBase.New()

		'This call is required by the Component Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	'Required by the Component Designer
	Private components As System.ComponentModel.IContainer

	'Installer overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'NOTE: The following procedure is required by the Component Designer
	'It can be modified using the Component Designer.  Do not modify it
	'using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		components = New System.ComponentModel.Container
	End Sub
#Region " Overrides "
	Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
		MyBase.Install(stateSaver)

		Dim targetDir As String = Me.Context.Parameters("TargetDir")
		Dim sourceDir As String = Me.Context.Parameters("SourceDir")

		Dim regKey As Microsoft.Win32.RegistryKey

		'Store the Installation Path in the Registry
		regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\MELVOLIN\EASE FOCUS")
		regKey.SetValue("InstallationPath", targetDir)
		regKey.Close()

		'Create the following registry entries for file association
		'HKEY_CLASSES_ROOT
		'   .fcs
		'       Default Value = "EASEFocus.ProjectFile"
		'   EASEFOCUS.ProjectFile
		'       Shell
		'           Open with EASEFOCUS
		'               command
		'                   Default Value = """<TargetDir>EASEFocus.exe"" ""%1"""
		'       DefaultIcon
		'           Default Value = "<TargetDir>EASEFocus.exe,0"

		regKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(".fcs")
		regKey.SetValue("", "EASEFocus.ProjectFile")
		regKey.Close()

		' Registry key names ignore case, so this key matches the "EASEFocus.ProjectFile" value
		' written for .fcs.
		regKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("EASEFOCUS.ProjectFile\Shell\Open with EASEFOCUS\command")
		' targetDir is joined to the exe name with no separator, so the TargetDir parameter must
		' end with a backslash. The path and %1 are quoted so paths with spaces arrive as one
		' argument each.
		regKey.SetValue("", """" & targetDir + "EASEFocus.exe"" ""%1""")
		regKey.Close()

		regKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("EASEFOCUS.ProjectFile\DefaultIcon")
		regKey.SetValue("", targetDir + "EASEFocus.exe,0")
		regKey.Close()

		' test if there is a data directory in the project.  if so, then upon installation, copy the data directory to the root installation directory (only if it exists).

		' test for the existence of the data sub directory
		Dim myFile As String = Dir(sourceDir + "Data", FileAttribute.Directory)
		If myFile <> "" Then
			myFile = Dir(targetDir + "System Definitions", FileAttribute.Directory)

			If myFile = "" Then
				MkDir(targetDir + "System Definitions")
			End If

			' Only files directly in Data are copied; subfolders are skipped.
			Dim Files() As String = Directory.GetFiles(sourceDir + "Data\")
			For Each sFile As String In Files
				Dim fileName As String
				fileName = GetFileName(sFile)
				' Overwrite is on, so a reinstall replaces existing definition files.
				File.Copy(sFile, targetDir + "System Definitions\" & fileName, True)
			Next

		End If
	End Sub
	Public Function GetFileName(ByVal FileSpec As String) As String
		' Returns the text after the last backslash, e.g. "C:\App\Data\a.def" gives "a.def". With
		' no backslash, it returns the whole FileSpec. An empty FileSpec returns Nothing.
		If Len(FileSpec) Then Return StrReverse(Left(StrReverse(FileSpec), InStr(1, StrReverse(FileSpec) & "\", "\") - 1))
	End Function
#End Region

End Class
