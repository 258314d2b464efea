Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl

Namespace Global.TeldeMex.Net.Authoring

	' Compiles an IML file into ximl.xml and varmap.xml, in the IML file's folder, with the
	' XSLT templates ximl.xsl and varmap.xsl of the template folder.
	Public Class XimlCompiler

		' Returns a report, its lines separated by vbCr: the IML path, then each file written,
		' or a last line "Compile failed: " and the reason.
		Public Function CompileXimlFromExe(ByVal sTemplateFolder As String, ByVal sFolder As String, ByVal sImlName As String) As String
			Dim report As String = ""
			Try
				Dim sImlPath As String = Path.Combine(sFolder, sImlName)
				report = sImlPath
				' Parsed whole before any file is written, so a malformed IML file writes nothing.
				Dim iml As New XPathDocument(sImlPath, XmlSpace.Preserve)
				Dim sName As String
				For Each sName In New String() {"ximl", "varmap"}
					Dim xslt As New XslCompiledTransform
					xslt.Load(Path.Combine(sTemplateFolder, sName & ".xsl"))
					Dim sOutPath As String = Path.Combine(Path.GetDirectoryName(sImlPath), sName & ".xml")
					Using output As FileStream = File.Create(sOutPath)
						xslt.Transform(iml, Nothing, output)
					End Using
					report &= vbCr & sOutPath
				Next
			Catch ex As Exception
				report &= vbCr & "Compile failed: " & ex.Message
			End Try
			Return report
		End Function

	End Class

End Namespace
