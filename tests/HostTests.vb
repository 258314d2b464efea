Imports System.IO
Imports Xunit

' Runs Main as a user starts it, with the console redirected.
Public Class HostTests

	''' <summary>
	''' Swaps in an empty standard input, so any console read ends at once instead of waiting, and
	''' returns everything Main wrote to standard output.
	''' </summary>
	Private Shared Function Run(ByVal ParamArray args() As String) As String
		Dim output As New StringWriter
		Console.SetIn(New StringReader(""))
		Console.SetOut(output)
		TeldeMex.Net.Host.ximlCompiler.Main(args)
		Return output.ToString()
	End Function

	''' <summary>
	''' Each call makes its own temporary folder holding one IML file, so tests never share output
	''' files.
	''' </summary>
	Private Shared Function NewImlFolder() As String
		Dim folder As String = Directory.CreateTempSubdirectory().FullName
		File.WriteAllText(Path.Combine(folder, "a.iml"), "<iml><test name=""login""><user>alice</user><password>secret</password></test></iml>")
		Return folder
	End Function

	<Fact>
	Public Sub HelpIsShown()
		Assert.Contains("compile IML xml data files", Run("-?"))
	End Sub

	<Fact>
	Public Sub CompilesFromFullPath()
		Dim folder As String = NewImlFolder()
		' Away from the program's folder, as a user runs it, so the templates are found by the program's location.
		Directory.SetCurrentDirectory(folder)
		Dim report As String = Run(Path.Combine(folder, "a.iml"))
		Dim ximl As String = Path.Combine(folder, "ximl.xml")
		Dim varmap As String = Path.Combine(folder, "varmap.xml")
		Dim declaration As String = "<?xml version=""1.0"" encoding=""utf-8""?>"
		' Each text value is replaced by $(v1), $(v2) and so on in document order, and varmap.xml
		' maps those names back to the values.
		Assert.Equal(declaration & "<iml><test name=""login""><user>$(v1)</user><password>$(v2)</password></test></iml>", File.ReadAllText(ximl))
		Assert.Equal(declaration & "<varmap><var name=""v1"">alice</var><var name=""v2"">secret</var></varmap>", File.ReadAllText(varmap))
		Assert.Contains(ximl, report)
		Assert.Contains(varmap, report)
	End Sub

	<Fact>
	Public Sub BatchFormPrintsNoReport()
		Dim folder As String = NewImlFolder()
		' Arguments are the folder, the IML name, the template folder and "batch"; in this form no
		' file paths are printed.
		Dim output As String = Run(folder, "a.iml", AppContext.BaseDirectory, "batch")
		Assert.True(File.Exists(Path.Combine(folder, "varmap.xml")))
		Assert.DoesNotContain("ximl.xml", output)
	End Sub

	<Fact>
	Public Sub MissingImlFails()
		Dim folder As String = NewImlFolder()
		Assert.Contains("Compile failed", Run(Path.Combine(folder, "missing.iml")))
		' Only a.iml remains, so a failed compile leaves no ximl.xml or varmap.xml behind.
		Assert.Single(Directory.GetFiles(folder))
	End Sub

End Class
