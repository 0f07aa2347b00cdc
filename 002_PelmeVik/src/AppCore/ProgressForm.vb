Namespace AppCore

''' <summary>
''' The progress window WindowHost places; Manual start position, so the Left and Top it is given
''' hold when it is shown.
''' </summary>
Friend Class ProgressForm
	Inherits Form

	Friend Sub New()
		StartPosition = FormStartPosition.Manual
	End Sub
End Class

End Namespace
