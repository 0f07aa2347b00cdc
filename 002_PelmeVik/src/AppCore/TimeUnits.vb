' Keeps one module-wide count of nanoseconds in a second.
Namespace AppCore

Friend Module TimeUnits
	''' <summary>
	''' Equals 10^9; it is a writable field, not a constant.
	''' </summary>
	Public NanosPerSecond As Long = 1000000000L
End Module

End Namespace
