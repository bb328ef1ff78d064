Imports System.IO
Imports Microsoft.Win32
Imports Xunit

' Runs Install as the setup program does, through the example; writes Mono's registry.
Public Class InstallerTests
	''' <summary>
	''' Returns a fresh temporary folder ending in "/", because the example and these tests join
	''' paths by plain string concatenation.
	''' </summary>
	Private Shared Function NewDir() As String
		Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
		Directory.CreateDirectory(dir)
		Return dir
	End Function

	Private Shared Function InstallationPath() As Object
		Return Registry.LocalMachine.OpenSubKey("Software\MELVOLIN\EASE FOCUS").GetValue("InstallationPath")
	End Function

	<Fact>
	Public Sub InstallRegistersAndCopiesDataFiles()
		Dim source As String = NewDir(), target As String = NewDir()
		Directory.CreateDirectory(source & "Data/sub")
		File.WriteAllText(source & "Data/a.def", "a")
		File.WriteAllText(source & "Data/b.def", "b")
		File.WriteAllText(source & "Data/sub/c.def", "c")
		' Main takes the target folder first and the source folder second.
		example.Program.Main({target, source})

		Assert.Equal(target, InstallationPath())
		Assert.Equal("EASEFocus.ProjectFile", Registry.ClassesRoot.OpenSubKey(".fcs").GetValue(""))
		' The exe path and the %1 placeholder for the opened file are each wrapped in quotes.
		Assert.Equal("""" & target & "EASEFocus.exe"" ""%1""", Registry.ClassesRoot.OpenSubKey("EASEFOCUS.ProjectFile\Shell\Open with EASEFOCUS\command").GetValue(""))
		Assert.Equal(target & "EASEFocus.exe,0", Registry.ClassesRoot.OpenSubKey("EASEFOCUS.ProjectFile\DefaultIcon").GetValue(""))
		Dim definitions As String = target & "System Definitions/"
		' Only top-level files are expected, so sub/c.def and the sub folder must not be copied;
		' names are sorted before comparing.
		Assert.Equal({"a.def", "b.def"}, Directory.GetFileSystemEntries(definitions).Select(AddressOf Path.GetFileName).OrderBy(Function(name) name))

		' Installing a second time over existing files must overwrite them with the changed
		' content.
		File.WriteAllText(source & "Data/a.def", "changed")
		example.Program.Main({target, source})
		Assert.Equal("changed", File.ReadAllText(definitions & "a.def"))
	End Sub

	<Fact>
	Public Sub InstallWithoutDataFolderStillRegisters()
		Dim source As String = NewDir(), target As String = NewDir()
		example.Program.Main({target, source})

		Assert.Equal(target, InstallationPath())
		' With no Data folder, the definitions folder is not created, yet registration still
		' happens.
		Assert.False(Directory.Exists(target & "System Definitions"))
	End Sub

	<Fact>
	Public Sub GetFileNameTakesTheTextAfterTheLastBackslash()
		Dim installer As New ClassLibrary1.Installer1()
		Assert.Equal("a.def", installer.GetFileName("C:\App\Data\a.def"))
		Assert.Equal("a.def", installer.GetFileName("a.def"))
		' An empty path gives Nothing rather than an empty string.
		Assert.Null(installer.GetFileName(""))
	End Sub
End Class
