' Extensions for case-insensitive string replace, comparison-aware contains, and finding the
' InDesign panel named after a library file.
Imports System
Imports vb = Microsoft.VisualBasic

Namespace PublishingAssistant
Public Module MyExtensions
	<System.Runtime.CompilerServices.Extension>
	Function Replace(str As String, oldValue As String, newValue As String, ignoreCase As Boolean) As String
		If Not ignoreCase Then
			Return vb.Replace(str, oldValue, newValue)
		Else
			' CompareMethod.Text matches case-insensitively; omitted arguments keep the default
			' start and replace every occurrence.
			Return vb.Replace(str, oldValue, newValue, , , CompareMethod.Text)
		End If
	End Function

	<System.Runtime.CompilerServices.Extension>
	Public Function Contains(source As String, value As String, comparisonType As StringComparison) As Boolean
		Return source.IndexOf(value, comparisonType) >= 0
	End Function

	<System.Runtime.CompilerServices.Extension>
	Public Function MyAssociatedLibraryPanel(source As InDesign.Library) As InDesign.LibraryPanel
		Try
			' The panel key is the name before the last ".indl", so Bible.indl maps to Bible; COM
			' error 30475 from the lookup returns Nothing, and other COM errors propagate.
			Dim panelPosition As String = source.Name.Substring(0, source.Name.LastIndexOf(".indl", StringComparison.Ordinal))
			Return PAGlobal.IDApp.Panels.Item(panelPosition)
		Catch ex As System.Runtime.InteropServices.COMException
			If ex.ErrorCode = 30475 Then
				Return Nothing
			Else
				Throw
			End If
		End Try
	End Function
End Module
End Namespace
