Namespace AppCore

Friend Class ResourceDecoder
	Private Shared ReadOnly _syncRoot As Object
	Private Shared ReadOnly _maxValue As Integer
	Private Shared ReadOnly _minValue As Integer
	Private Shared ReadOnly _inputStream As IO.MemoryStream
	Private Shared ReadOnly _outputStream As IO.MemoryStream
	Private Shared ReadOnly _key As Byte

	Shared Sub New()
		_inputStream = Nothing
		_outputStream = Nothing
		_maxValue = Integer.MaxValue
		_minValue = Integer.MinValue
		' Both streams start empty at zero capacity; every shared field is set here before any
		' shared member can be used.
		_inputStream = New IO.MemoryStream(0)
		_outputStream = New IO.MemoryStream(0)
		_syncRoot = New Object()
	End Sub

	Public Sub New()
	End Sub

	''' <summary>
	''' No decoder is written here: the stream (Nothing when the resource is absent) is not read,
	''' and no bytes are given back.
	''' </summary>
	Public Shared Function ReadAllBytes(ByVal key As Long, ByVal s As IO.Stream) As Byte()
		Return New Byte() {}
	End Function
End Class

End Namespace
