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
End Class

End Namespace
