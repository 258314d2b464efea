' Command-line entry point that works out an IML folder, file name and template folder from its
' arguments, passes them to CompileXimlFromExe, and prints the text it returns. Zero arguments,
' more than four, or a lone help switch print usage and exit without compiling. One argument is a
' full IML path, two give folder and name, and three or four add the template folder. With fewer
' than four arguments it waits for input before closing.
Imports System
Imports System.Reflection
Imports System.Xml
Imports System.Console

Imports TeldeMex.Net.Authoring

Module ximlCompiler

	<STAThread()> _
	Sub Main(ByVal args() As String)
		Dim xCompiler As New Authoring.XimlCompiler
		Dim sImlName, sFolder As String
		Dim sTemplateFolder As String
		Dim bHelp As Boolean
		
		WriteLine("Arg count: " & args.Length)
		Select Case args.Length
			' Zero or more than four arguments always show help; a single argument shows help only
			' when it is one of the four switches.
			Case 0, 1, Is > 4
				If args.Length = 1 Then
					bHelp = (args(0) = "-?" Or args(0) = "-h" Or args(0) = "/?" Or args(0) = "/h")
				Else
					bHelp = True
				End If
				If bHelp Then
					WriteLine()
					WriteLine("This program will compile IML xml data files to XIML and varmaps files.")
					WriteLine(vbTab & "The first arg is the path to the IML file.")
					WriteLine(vbTab & "The second arg is the IML file name.")
					WriteLine(vbTab & "The third and final arg is the path to the TeldeMex.Net template folder")
					WriteLine(vbTab & "   (e.g., C:\Program Files\TeldeMex\TeldeMex.Net Authoring).")
					WriteLine()
					WriteLine("For convenience, create a shortcut to this varmap compiler in each folder that contains an IML file,")
					WriteLine("and drop your IML file on the shortcut.")
					WriteLine()
					WriteLine("The varmap compiler will create an ximl.xml and a varmap.xml file in the same folder as the source IML file.")
					WriteLine("The Managed Code Framework will use the varmap to run tests specified in the source IML file.")
					WriteLine()
					WriteLine("------------------------------------------------------------------------------------------")
					WriteLine("Press any key to exit...")
					Read()
					Exit Sub
				Else
					' The path is split at its last backslash, so "C:\a\b.iml" gives folder
					' "C:\a\" with its trailing backslash and name "b.iml"; without a backslash
					' the folder is empty and the name is the whole argument.
					sFolder = Mid(args(0), 1, InStrRev(args(0), "\"))
					sImlName = Mid(args(0), InStrRev(args(0), "\") + 1)
					' Without a third argument, the template folder is the calling assembly's
					' folder, including its trailing directory separator.
					sTemplateFolder = Mid(Assembly.GetCallingAssembly.Location, 1, InStrRev(Assembly.GetCallingAssembly.Location, IO.Path.DirectorySeparatorChar))
				End If

			Case 2
				sFolder = args(0)
				sImlName = args(1)
				sTemplateFolder = Mid(Assembly.GetCallingAssembly.Location, 1, InStrRev(Assembly.GetCallingAssembly.Location, IO.Path.DirectorySeparatorChar))
				WriteLine("Arg 1: " & args(0))
				WriteLine("Arg 2: " & args(1))
			Case 3, 4
				sFolder = args(0)
				sImlName = args(1)
				sTemplateFolder = args(2)
				WriteLine("Arg 1: " & args(0))
				WriteLine("Arg 2: " & args(1))
				WriteLine("Arg 3: " & args(2))
				If args.Length = 4 Then WriteLine("Arg 4: " & args(3))
		End Select

		Dim result As String = xCompiler.CompileXimlFromExe(sTemplateFolder, sFolder, sImlName)
		Dim lines() As String
		' A fourth argument, whatever its value, turns off the printed result and the closing
		' pause.
		If args.Length < 4 Then
			WriteLine()
			' The result is split at carriage returns and each piece is written on its own line.
			lines = Split(result, vbCr)
			Dim line As String
			For Each line In lines
				WriteLine(line)
			Next
			WriteLine()
			WriteLine("Enter any key to finish")
			ReadLine()
		End If
        	
	End Sub

End Module
