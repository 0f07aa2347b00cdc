Namespace AppCore

Friend Class EmbeddedResources
	Friend Shared ReadOnly _resourceBytes As Byte()

	Shared Sub New()
		If _resourceBytes Is Nothing Then
			' The manifest resource name is stored Base64-encoded and decoded as UTF-8 before the
			' lookup.
			Dim resourceName As String = "RVRTT3V0WCQ="
			Dim nameBytes As Byte() = Convert.FromBase64String(resourceName)
			resourceName = Text.Encoding.UTF8.GetString(nameBytes, 0, nameBytes.Length)
			Dim stream As IO.Stream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
			_resourceBytes = ResourceDecoder.ReadAllBytes(97L, stream)
		End If
	End Sub

	Public Sub New()
	End Sub

	''' <summary>
	''' The string at the offset in the hidden table. The table is a manifest resource that is not
	''' in the repo and nothing decodes it, so this gives back an empty string.
	''' </summary>
	Public Shared Function GetString(ByVal offset As Integer) As String
		Return String.Empty
	End Function

	''' <summary>
	''' Same table as GetString: an empty string.
	''' </summary>
	Public Shared Function hr(ByVal offset As Integer) As String
		Return String.Empty
	End Function
End Class

End Namespace
