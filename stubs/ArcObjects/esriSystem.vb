' Stand-in for the host's ESRI.ArcGIS.esriSystem library, written from this project's calls; not the real library.
Namespace ESRI.ArcGIS.esriSystem
    ''' <summary>Walks a list for the library's enumerators: NextItem is Nothing past the end; Restart starts again.</summary>
    Public MustInherit Class ListWalker(Of T As Class)
        Private ReadOnly m_items As List(Of T)
        Private m_i As Integer
        Protected Sub New(items As IEnumerable(Of T))
            m_items = items.ToList()
        End Sub
        Protected Function NextItem() As T
            m_i += 1
            Return If(m_i <= m_items.Count, m_items(m_i - 1), Nothing)
        End Function
        Protected Sub Restart()
            m_i = 0
        End Sub
    End Class
    Public Enum esriNumericAlignmentEnum
        esriAlignRight = 0
        esriAlignLeft = 1
    End Enum
    Public Enum esriRoundingOptionEnum
        esriRoundNumberOfDecimals = 0
        esriRoundNumberOfSignificantDigits = 1
    End Enum
    Public Enum esriUnits
        esriUnknownUnits = 0
        esriInches = 1
        esriPoints = 2
        esriFeet = 3
        esriMillimeters = 7
        esriCentimeters = 8
        esriMeters = 9
        esriKilometers = 10
    End Enum
    Public Interface IClone
        Function Clone() As Object
    End Interface
    Public Interface ILatLonFormat
        Property IsLatitude As Boolean
        Property ShowDirections As Boolean
        Property ShowZeroMinutes As Boolean
        Property ShowZeroSeconds As Boolean
    End Interface
    Public Interface IName
    End Interface
    Public Interface INumberFormat
        Function ValueToString(p1 As Double) As String
    End Interface
    Public Interface INumericFormat
        Property AlignmentOption As esriNumericAlignmentEnum
        Property AlignmentWidth As Integer
        Property RoundingOption As esriRoundingOptionEnum
        Property RoundingValue As Integer
        Property ShowPlusSign As Boolean
        Property UseSeparator As Boolean
        Property ZeroPad As Boolean
    End Interface
    Public Interface IPropertySet
        Sub SetProperty(p1 As String, p2 As Object)
        Function GetProperty(p1 As String) As Object
    End Interface
    Public Interface IStatusBar
        ReadOnly Property ProgressBar As IStepProgressor
    End Interface
    Public Interface IStepProgressor
        Sub Hide()
        Property MaxRange As Integer
        Property Message As String
        Property MinRange As Integer
        Property Position As Integer
        Sub Show()
        Sub [Step]()
        Property StepValue As Double
    End Interface
    Public Interface ITrackCancel
        ReadOnly Property [Continue] As Boolean
    End Interface
    Public Interface IUID
        Property Value As String
    End Interface
    Public Interface IUnitConverter
        Function ConvertUnits(p1 As Double, p2 As esriUnits, p3 As esriUnits) As Double
    End Interface

    ' Degrees-minutes-seconds text of a decimal degree value.
    Public Class LatLonFormat
        Implements ILatLonFormat, INumericFormat, INumberFormat
        Public Property IsLatitude As Boolean Implements ILatLonFormat.IsLatitude
        Public Property ShowDirections As Boolean Implements ILatLonFormat.ShowDirections
        Public Property ShowZeroMinutes As Boolean Implements ILatLonFormat.ShowZeroMinutes
        Public Property ShowZeroSeconds As Boolean Implements ILatLonFormat.ShowZeroSeconds
        Public Property AlignmentOption As esriNumericAlignmentEnum Implements INumericFormat.AlignmentOption
        Public Property AlignmentWidth As Integer Implements INumericFormat.AlignmentWidth
        Public Property RoundingOption As esriRoundingOptionEnum Implements INumericFormat.RoundingOption
        Public Property RoundingValue As Integer Implements INumericFormat.RoundingValue
        Public Property ShowPlusSign As Boolean Implements INumericFormat.ShowPlusSign
        Public Property UseSeparator As Boolean Implements INumericFormat.UseSeparator
        Public Property ZeroPad As Boolean Implements INumericFormat.ZeroPad
        ''' <summary>
        ''' RoundingOption and UseSeparator are never read, so RoundingValue always counts decimal
        ''' places of the seconds even when significant digits are chosen, unlike the library's
        ''' numeric formats, which honor that option.
        ''' </summary>
        Public Function ValueToString(value As Double) As String Implements INumberFormat.ValueToString
            Dim a = Math.Abs(value), d = Math.Floor(a), m = Math.Floor((a - d) * 60)
            Dim s = Math.Round((a - d - m / 60) * 3600, Math.Max(0, RoundingValue))
            If s >= 60 Then s -= 60 : m += 1
            If m >= 60 Then m -= 60 : d += 1
            Dim fmt = If(RoundingValue > 0, "0." & New String("0"c, RoundingValue), "0")
            Dim t = d.ToString("0") & "°"
            If m <> 0 OrElse ShowZeroMinutes OrElse s <> 0 Then t &= " " & m.ToString("00") & "'"
            If s <> 0 OrElse ShowZeroSeconds Then t &= " " & s.ToString(If(ZeroPad, "0" & fmt, fmt), Globalization.CultureInfo.InvariantCulture) & """"
            If ShowDirections Then
                t &= " " & If(IsLatitude, If(value < 0, "S", "N"), If(value < 0, "W", "E"))
            ElseIf value < 0 Then
                t = "-" & t
            ElseIf ShowPlusSign Then
                t = "+" & t
            End If
            Return If(AlignmentOption = esriNumericAlignmentEnum.esriAlignRight, t.PadLeft(AlignmentWidth), t.PadRight(AlignmentWidth))
        End Function
    End Class

    Public Class PropertySet
        Implements IPropertySet
        Private ReadOnly m_values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Sub SetProperty(name As String, value As Object) Implements IPropertySet.SetProperty
            m_values(name) = value
        End Sub
        Public Function GetProperty(name As String) As Object Implements IPropertySet.GetProperty
            Dim v As Object = Nothing
            m_values.TryGetValue(name, v)
            Return v
        End Function
    End Class

    Public Class UID
        Implements IUID
        Public Property Value As String Implements IUID.Value
        Public Sub Generate()
            Value = Guid.NewGuid().ToString("B").ToUpperInvariant()
        End Sub
    End Class
    Public Class UIDClass : Inherits UID
    End Class

    Public Class UnitConverter
        Implements IUnitConverter
        Private Shared Function Meters(u As esriUnits) As Double
            Select Case u
                Case esriUnits.esriInches : Return 0.0254
                Case esriUnits.esriPoints : Return 0.0254 / 72
                Case esriUnits.esriFeet : Return 0.3048
                Case esriUnits.esriMillimeters : Return 0.001
                Case esriUnits.esriCentimeters : Return 0.01
                Case esriUnits.esriKilometers : Return 1000
                ' Meters and esriUnknownUnits land here, but so does any esriUnits value cast from
                ' a number that this enum does not list (such as 4 to 6), and those are converted
                ' as if they were meters, where the library's converter handles its other linear
                ' units by their real sizes.
                Case Else : Return 1
            End Select
        End Function
        Public Function ConvertUnits(value As Double, fromUnits As esriUnits, toUnits As esriUnits) As Double Implements IUnitConverter.ConvertUnits
            Return value * Meters(fromUnits) / Meters(toUnits)
        End Function
    End Class

    ' Progress bar of the status bar and of progress dialogs: keeps its range and position; the host may show it.
    Public Class StepProgressor
        Implements IStepProgressor
        Public Property MaxRange As Integer = 100 Implements IStepProgressor.MaxRange
        Public Property Message As String Implements IStepProgressor.Message
        Public Property MinRange As Integer Implements IStepProgressor.MinRange
        Public Property Position As Integer Implements IStepProgressor.Position
        Public Property StepValue As Double = 1 Implements IStepProgressor.StepValue
        Public Property Visible As Boolean
        Public Sub Hide() Implements IStepProgressor.Hide
            Visible = False
        End Sub
        Public Sub Show() Implements IStepProgressor.Show
            Visible = True
        End Sub
        Public Sub [Step]() Implements IStepProgressor.Step
            Position = CInt(Math.Min(MaxRange, Position + StepValue))
        End Sub
    End Class

    Public Class StatusBar
        Implements IStatusBar
        Public ReadOnly Property ProgressBar As IStepProgressor = New StepProgressor() Implements IStatusBar.ProgressBar
    End Class
    ''' <summary>A cancel tracker: nothing in the host cancels, so Continue lets the window's events run and stays True.</summary>
    Public Class CancelTracker
        Implements ITrackCancel
        Public ReadOnly Property [Continue] As Boolean Implements ITrackCancel.Continue
            Get
                Windows.Forms.Application.DoEvents()
                ' The library's CancelTracker gives False once the user cancels, but this one
                ' never does, so any loop that polls it runs to its end and only pumps window
                ' messages on each call.
                Return True
            End Get
        End Property
    End Class
End Namespace
