Namespace AppCore

''' <summary>
''' Mutable reference type; members not given to a constructor stay 0, so an unset Z, M or Time
''' cannot be told apart from a real zero.
''' </summary>
Friend Class Coordinates
	''' <summary>
	''' Every field is Protected, so a derived class can write it directly without going through a
	''' property. Neither path checks values, so NaN or infinities are stored as given.
	''' </summary>
	Protected _x As Double
	Protected _y As Double
	Protected _z As Double
	Protected _m As Double
	Protected _time As Double

	Friend Sub New()
	End Sub

	Friend Sub New(x As Double, y As Double)
		_x = x
		_y = y
	End Sub

	Friend Sub New(x As Double, y As Double, z As Double)
		_x = x
		_y = y
		_z = z
	End Sub

	Friend Sub New(x As Double, y As Double, z As Double, m As Double)
		_x = x
		_y = y
		_z = z
		_m = m
	End Sub

	Friend Sub New(x As Double, y As Double, z As Double, m As Double, time As Double)
		_x = x
		_y = y
		_z = z
		_m = m
		_time = time
	End Sub

	''' <summary>
	''' Each setter changes this one object in place. Any Segment2 or LabeledPoint that holds the
	''' same Coordinates reference sees the new value at once.
	''' </summary>
	Friend Property X As Double
		Get
			Return _x
		End Get
		Set(value As Double)
			_x = value
		End Set
	End Property

	Friend Property Y As Double
		Get
			Return _y
		End Get
		Set(value As Double)
			_y = value
		End Set
	End Property

	Friend Property Z As Double
		Get
			Return _z
		End Get
		Set(value As Double)
			_z = value
		End Set
	End Property

	Friend Property M As Double
		Get
			Return _m
		End Get
		Set(value As Double)
			_m = value
		End Set
	End Property

	Friend Property Time As Double
		Get
			Return _time
		End Get
		Set(value As Double)
			_time = value
		End Set
	End Property
End Class

''' <summary>
''' Stores four edge values and an integer band with no check between them. Left may exceed Right,
''' and the constructors never compare Top with Bottom.
''' </summary>
Friend Class RasterBounds
	Protected _left As Double
	Protected _top As Double
	Protected _right As Double
	Protected _bottom As Double
	Protected _band As Integer

	Friend Sub New()
	End Sub

	''' <summary>
	''' This overload takes no bottom value; Bottom stays 0.
	''' </summary>
	Friend Sub New(left As Double, top As Double, right As Double, band As Integer)
		' A four-argument call can only bind to this overload, so its fourth value lands in Band,
		' not Bottom. To set Bottom, use the five-argument form or assign the property afterwards.
		_left = left
		_top = top
		_right = right
		_band = band
	End Sub

	''' <summary>
	''' Band comes last here, after all four edges, unlike the four-argument overload where it takes
	''' the place Bottom has in this one.
	''' </summary>
	Friend Sub New(left As Double, top As Double, right As Double, bottom As Double, band As Integer)
		_left = left
		_top = top
		_right = right
		_bottom = bottom
		_band = band
	End Sub

	Friend Property Left As Double
		Get
			Return _left
		End Get
		Set(value As Double)
			_left = value
		End Set
	End Property

	Friend Property Top As Double
		Get
			Return _top
		End Get
		Set(value As Double)
			_top = value
		End Set
	End Property

	Friend Property Right As Double
		Get
			Return _right
		End Get
		Set(value As Double)
			_right = value
		End Set
	End Property

	Friend Property Bottom As Double
		Get
			Return _bottom
		End Get
		Set(value As Double)
			_bottom = value
		End Set
	End Property

	''' <summary>
	''' Plain Integer with no range check; the default constructor leaves it 0, the same as an
	''' explicit band of 0.
	''' </summary>
	Friend Property Band As Integer
		Get
			Return _band
		End Get
		Set(value As Integer)
			_band = value
		End Set
	End Property
End Class

''' <summary>
''' Describes an extent by minimum and maximum per axis rather than by named edges as RasterBounds
''' and CaptionedBox do. Nothing here converts between the two layouts.
''' </summary>
Friend Class Box
	Protected _minX As Double
	Protected _minY As Double
	Protected _maxX As Double
	Protected _maxY As Double

	Friend Sub New()
	End Sub

	''' <summary>
	''' Values are stored as given; nothing checks that min is not greater than max.
	''' </summary>
	Friend Sub New(minX As Double, minY As Double, maxX As Double, maxY As Double)
		_minX = minX
		_minY = minY
		_maxX = maxX
		_maxY = maxY
	End Sub

	Friend Property MinX As Double
		Get
			Return _minX
		End Get
		Set(value As Double)
			_minX = value
		End Set
	End Property

	Friend Property MinY As Double
		Get
			Return _minY
		End Get
		Set(value As Double)
			_minY = value
		End Set
	End Property

	Friend Property MaxX As Double
		Get
			Return _maxX
		End Get
		Set(value As Double)
			_maxX = value
		End Set
	End Property

	Friend Property MaxY As Double
		Get
			Return _maxY
		End Get
		Set(value As Double)
			_maxY = value
		End Set
	End Property
End Class

''' <summary>
''' A two-point segment whose ends are Coordinates references. The default constructor leaves both
''' ends Nothing until Start and End are assigned.
''' </summary>
Friend Class Segment2
	Protected _start As Coordinates
	Protected _end As Coordinates

	Friend Sub New()
	End Sub

	''' <summary>
	''' Stores the passed Coordinates objects themselves, so later changes to them move this segment
	''' too.
	''' </summary>
	Friend Sub New(startPoint As Coordinates, endPoint As Coordinates)
		_start = startPoint
		_end = endPoint
	End Sub

	''' <summary>
	''' Builds fresh 2D Coordinates, leaving Z, M and Time at 0.
	''' </summary>
	Friend Sub New(startX As Double, startY As Double, endX As Double, endY As Double)
		' These objects belong to no one else at first. The Start and End getters hand out the
		' same references, though, so a caller that changes Start.X afterwards moves this segment.
		_start = New Coordinates(startX, startY)
		_end = New Coordinates(endX, endY)
	End Sub

	Friend Property Start As Coordinates
		Get
			Return _start
		End Get
		Set(value As Coordinates)
			_start = value
		End Set
	End Property

	''' <summary>
	''' End is a Visual Basic keyword, so the property name needs the square brackets both here and
	''' at every use inside the class.
	''' </summary>
	Friend Property [End] As Coordinates
		Get
			Return _end
		End Get
		Set(value As Coordinates)
			_end = value
		End Set
	End Property

	''' <summary>
	''' Length is recomputed on every read rather than stored, so it always reflects the current
	''' values in Start and End, including changes made through shared references.
	''' </summary>
	Friend ReadOnly Property Length As Double
		Get
			' Only X and Y are used; Z is ignored. The default constructor leaves Start and End as
			' Nothing, so reading Length then throws NullReferenceException. Example: (0,0)-(3,4)
			' gives 5.
			Dim dx As Double = [End].X - Start.X
			Dim dy As Double = [End].Y - Start.Y
			' Double arithmetic sets the limits. A coordinate difference above about 1.3e154 makes
			' its square overflow to Infinity, and a NaN in any X or Y makes Length NaN.
			Return Math.Sqrt(dx * dx + dy * dy)
		End Get
	End Property
End Class

''' <summary>
''' Pairs an OGR geometry with an integer id. Nothing links the id to the geometry or keeps it
''' unique across instances.
''' </summary>
Friend Class GeometryFeature
	Protected _geometry As OSGeo.OGR.Geometry
	Protected _featureId As Integer

	Friend Sub New()
	End Sub

	''' <summary>
	''' Holds the OGR geometry reference as passed; nothing here clones or disposes it.
	''' </summary>
	Friend Sub New(geometry As OSGeo.OGR.Geometry, featureId As Integer)
		_geometry = geometry
		_featureId = featureId
	End Sub

	Friend Property Geometry As OSGeo.OGR.Geometry
		Get
			Return _geometry
		End Get
		Set(value As OSGeo.OGR.Geometry)
			' Replacing the geometry only swaps the reference; the previous OGR object is left to
			' whoever else holds it.
			_geometry = value
		End Set
	End Property

	Friend Property FeatureId As Integer
		Get
			Return _featureId
		End Get
		Set(value As Integer)
			_featureId = value
		End Set
	End Property
End Class

''' <summary>
''' Index is a plain number kept beside the segment. Nothing here keeps it in step with a position
''' in any collection, and two instances may share an index or a segment.
''' </summary>
Friend Class IndexedSegment
	Protected _segment As Segment2
	Protected _index As Integer

	Friend Sub New()
	End Sub

	''' <summary>
	''' Keeps a reference to the segment, not a copy.
	''' </summary>
	Friend Sub New(segment As Segment2, index As Integer)
		_segment = segment
		_index = index
	End Sub

	Friend Property Segment As Segment2
		Get
			Return _segment
		End Get
		Set(value As Segment2)
			_segment = value
		End Set
	End Property

	Friend Property Index As Integer
		Get
			Return _index
		End Get
		Set(value As Integer)
			_index = value
		End Set
	End Property
End Class

''' <summary>
''' Holds nine independent entries and offers no arithmetic. There is no multiplication, inverse or
''' determinant, so how the values are applied lies with the code that reads them.
''' </summary>
Friend Class Matrix3x3
	Protected _m11 As Double
	Protected _m12 As Double
	Protected _m13 As Double
	Protected _m21 As Double
	Protected _m22 As Double
	Protected _m23 As Double
	Protected _m31 As Double
	Protected _m32 As Double
	Protected _m33 As Double

	''' <summary>
	''' The default constructor leaves all nine entries 0, not the identity matrix.
	''' </summary>
	Friend Sub New()
	End Sub

	''' <summary>
	''' Arguments are taken in the order of the property names, M11 through M33.
	''' </summary>
	Friend Sub New(m11 As Double, m12 As Double, m13 As Double, m21 As Double, m22 As Double, m23 As Double, m31 As Double, m32 As Double, m33 As Double)
		_m11 = m11
		_m12 = m12
		_m13 = m13
		_m21 = m21
		_m22 = m22
		_m23 = m23
		_m31 = m31
		_m32 = m32
		_m33 = m33
	End Sub

	Friend Property M11 As Double
		Get
			Return _m11
		End Get
		Set(value As Double)
			_m11 = value
		End Set
	End Property

	Friend Property M12 As Double
		Get
			Return _m12
		End Get
		Set(value As Double)
			_m12 = value
		End Set
	End Property

	Friend Property M13 As Double
		Get
			Return _m13
		End Get
		Set(value As Double)
			_m13 = value
		End Set
	End Property

	Friend Property M21 As Double
		Get
			Return _m21
		End Get
		Set(value As Double)
			_m21 = value
		End Set
	End Property

	Friend Property M22 As Double
		Get
			Return _m22
		End Get
		Set(value As Double)
			_m22 = value
		End Set
	End Property

	Friend Property M23 As Double
		Get
			Return _m23
		End Get
		Set(value As Double)
			_m23 = value
		End Set
	End Property

	Friend Property M31 As Double
		Get
			Return _m31
		End Get
		Set(value As Double)
			_m31 = value
		End Set
	End Property

	Friend Property M32 As Double
		Get
			Return _m32
		End Get
		Set(value As Double)
			_m32 = value
		End Set
	End Property

	Friend Property M33 As Double
		Get
			Return _m33
		End Get
		Set(value As Double)
			_m33 = value
		End Set
	End Property
End Class

''' <summary>
''' Groups a name, a Short code and a Double weight. Short limits Code to -32768 through 32767. The
''' default constructor leaves Name as Nothing and both numbers 0.
''' </summary>
Friend Class ColumnSpec
	Protected _name As String
	Protected _code As Short
	Protected _weight As Double

	Friend Sub New()
	End Sub

	''' <summary>
	''' Values are stored unchecked; Name may be Nothing.
	''' </summary>
	Friend Sub New(name As String, code As Short, weight As Double)
		_name = name
		_code = code
		_weight = weight
	End Sub

	Friend Property Name As String
		Get
			Return _name
		End Get
		Set(value As String)
			_name = value
		End Set
	End Property

	Friend Property Code As Short
		Get
			Return _code
		End Get
		Set(value As Short)
			_code = value
		End Set
	End Property

	''' <summary>
	''' Weight is stored as given; negative, zero or NaN values are not rejected or normalised.
	''' </summary>
	Friend Property Weight As Double
		Get
			Return _weight
		End Get
		Set(value As Double)
			_weight = value
		End Set
	End Property
End Class

''' <summary>
''' Pairs a text label with an anchor point and an angle. The angle is stored raw, with no unit
''' conversion or wrapping, so 370 stays 370.
''' </summary>
Friend Class LabeledPoint
	Protected _label As String
	Protected _anchor As Coordinates
	''' <summary>
	''' The default constructor leaves Angle at 0 and both Label and Anchor as Nothing, so reading
	''' Anchor.X on such an instance throws NullReferenceException.
	''' </summary>
	Protected _angle As Double

	Friend Sub New()
	End Sub

	''' <summary>
	''' Anchor is stored by reference, so changing that Coordinates object moves the label.
	''' </summary>
	Friend Sub New(label As String, anchor As Coordinates, angle As Double)
		_label = label
		_anchor = anchor
		_angle = angle
	End Sub

	Friend Property Label As String
		Get
			Return _label
		End Get
		Set(value As String)
			_label = value
		End Set
	End Property

	Friend Property Anchor As Coordinates
		Get
			Return _anchor
		End Get
		Set(value As Coordinates)
			_anchor = value
		End Set
	End Property

	Friend Property Angle As Double
		Get
			Return _angle
		End Get
		Set(value As Double)
			_angle = value
		End Set
	End Property
End Class

''' <summary>
''' Uses the same edge layout as RasterBounds but carries a caption string in place of a band
''' number. The two are separate types with no conversion between them.
''' </summary>
Friend Class CaptionedBox
	Protected _left As Double
	Protected _top As Double
	Protected _right As Double
	Protected _bottom As Double
	Protected _caption As String

	Friend Sub New()
	End Sub

	''' <summary>
	''' Edges are stored as given; nothing orders left against right or top against bottom.
	''' </summary>
	Friend Sub New(left As Double, top As Double, right As Double, bottom As Double, caption As String)
		_left = left
		_top = top
		_right = right
		_bottom = bottom
		_caption = caption
	End Sub

	Friend Property Left As Double
		Get
			Return _left
		End Get
		Set(value As Double)
			_left = value
		End Set
	End Property

	Friend Property Top As Double
		Get
			Return _top
		End Get
		Set(value As Double)
			_top = value
		End Set
	End Property

	Friend Property Right As Double
		Get
			Return _right
		End Get
		Set(value As Double)
			_right = value
		End Set
	End Property

	Friend Property Bottom As Double
		Get
			Return _bottom
		End Get
		Set(value As Double)
			_bottom = value
		End Set
	End Property

	Friend Property Caption As String
		Get
			Return _caption
		End Get
		Set(value As String)
			_caption = value
		End Set
	End Property
End Class

''' <summary>
''' Holds three independent strings. The default constructor leaves all three as Nothing, and the
''' parameterised one stores Nothing or empty strings unchanged.
''' </summary>
Friend Class TextTriple
	Protected _first As String
	Protected _second As String
	Protected _third As String

	Friend Sub New()
	End Sub

	Friend Sub New(first As String, second As String, third As String)
		_first = first
		_second = second
		_third = third
	End Sub

	Friend Property First As String
		Get
			Return _first
		End Get
		Set(value As String)
			_first = value
		End Set
	End Property

	Friend Property Second As String
		Get
			Return _second
		End Get
		Set(value As String)
			_second = value
		End Set
	End Property

	Friend Property Third As String
		Get
			Return _third
		End Get
		Set(value As String)
			_third = value
		End Set
	End Property
End Class

''' <summary>
''' Bundles a field name, OGR field type, width and precision as plain values. No OGR field object
''' is created or held here, so an instance owns no native resource.
''' </summary>
Friend Class FieldDefinition2
	Protected _name As String
	Protected _fieldType As OSGeo.OGR.FieldType
	Protected _width As Integer
	Protected _precision As Integer

	Friend Sub New()
	End Sub

	''' <summary>
	''' Width and precision are stored unchecked; the default constructor leaves FieldType at the
	''' enum's zero value and Name as Nothing.
	''' </summary>
	Friend Sub New(name As String, fieldType As OSGeo.OGR.FieldType, width As Integer, precision As Integer)
		_name = name
		_fieldType = fieldType
		_width = width
		_precision = precision
	End Sub

	Friend Property Name As String
		Get
			Return _name
		End Get
		Set(value As String)
			_name = value
		End Set
	End Property

	Friend Property FieldType As OSGeo.OGR.FieldType
		Get
			Return _fieldType
		End Get
		Set(value As OSGeo.OGR.FieldType)
			_fieldType = value
		End Set
	End Property

	''' <summary>
	''' Width and Precision are both Integers. A negative number or a precision larger than the
	''' width is kept as given for whatever code later reads it.
	''' </summary>
	Friend Property Width As Integer
		Get
			Return _width
		End Get
		Set(value As Integer)
			_width = value
		End Set
	End Property

	Friend Property Precision As Integer
		Get
			Return _precision
		End Get
		Set(value As Integer)
			_precision = value
		End Set
	End Property
End Class

''' <summary>
''' Pairs a number with a string. Duplicate indexes across instances are allowed, and the default
''' constructor leaves Index 0 and Text as Nothing.
''' </summary>
Friend Class IndexedText
	Protected _index As Integer
	Protected _text As String

	Friend Sub New()
	End Sub

	''' <summary>
	''' Stores both arguments directly; strings are immutable in .NET, so later changes elsewhere
	''' cannot alter the text held here.
	''' </summary>
	Friend Sub New(index As Integer, text As String)
		_index = index
		_text = text
	End Sub

	Friend Property Index As Integer
		Get
			Return _index
		End Get
		Set(value As Integer)
			_index = value
		End Set
	End Property

	Friend Property Text As String
		Get
			Return _text
		End Get
		Set(value As String)
			_text = value
		End Set
	End Property
End Class

End Namespace
