' Stand-in for the host's ESRI.ArcGIS.Geometry spatial references, written from this project's calls; not the real library.
' Coordinate systems are read from WKT (.prj files) and transformed with ProjNET.
Imports PN = ProjNet.CoordinateSystems
Imports PT = ProjNet.CoordinateSystems.Transformations

Namespace ESRI.ArcGIS.Geometry
    Public Interface ISpatialReference
        Sub GetMDomain(ByRef p1 As Double, ByRef p2 As Double)
        Sub GetZDomain(ByRef p1 As Double, ByRef p2 As Double)
        Sub SetMDomain(p1 As Double, p2 As Double)
        Sub SetZDomain(p1 As Double, p2 As Double)
    End Interface
    Public Interface ISpatialReference2 : Inherits ISpatialReference
    End Interface
    Public Interface IUnit
        ReadOnly Property MetersPerUnit As Double
        ReadOnly Property Name As String
    End Interface
    Public Interface ILinearUnit : Inherits IUnit
    End Interface
    Public Interface IProjectedCoordinateSystem : Inherits ISpatialReference2
        ReadOnly Property CoordinateUnit As ILinearUnit
        ReadOnly Property GeographicCoordinateSystem As IGeographicCoordinateSystem
    End Interface
    Public Interface IGeographicCoordinateSystem : Inherits ISpatialReference2
        ReadOnly Property CoordinateUnit As IUnit
        ReadOnly Property Datum As Object
        ReadOnly Property Name As String
    End Interface
    Public Interface IUnknownCoordinateSystem : Inherits ISpatialReference2
    End Interface

    ''' <summary>A spatial reference: the coordinate system (Nothing when unknown) and the Z and M domains.</summary>
    Public MustInherit Class SpatialReferenceBase
        Implements ISpatialReference2, esriSystem.IClone
        Friend Cs As PN.CoordinateSystem
        Private m_zMin As Double = -100000, m_zMax As Double = 1000000000.0, m_mMin As Double = -100000, m_mMax As Double = 1000000000.0
        Public Sub GetZDomain(ByRef zMin As Double, ByRef zMax As Double) Implements ISpatialReference.GetZDomain
            zMin = m_zMin : zMax = m_zMax
        End Sub
        Public Sub SetZDomain(zMin As Double, zMax As Double) Implements ISpatialReference.SetZDomain
            m_zMin = zMin : m_zMax = zMax
        End Sub
        Public Sub GetMDomain(ByRef mMin As Double, ByRef mMax As Double) Implements ISpatialReference.GetMDomain
            mMin = m_mMin : mMax = m_mMax
        End Sub
        Public Sub SetMDomain(mMin As Double, mMax As Double) Implements ISpatialReference.SetMDomain
            m_mMin = mMin : m_mMax = mMax
        End Sub
        Public Function Clone() As Object Implements esriSystem.IClone.Clone
            Return MemberwiseClone()
        End Function
        ''' <summary>The coordinate system as WKT (for a .prj file); empty when unknown.</summary>
        Public ReadOnly Property Wkt As String
            Get
                Return If(Cs Is Nothing, "", Cs.WKT)
            End Get
        End Property

        ''' <summary>The spatial reference a WKT text (a .prj file's content) describes; unknown when empty or unreadable.</summary>
        Public Shared Function FromWkt(wkt As String) As ISpatialReference
            If String.IsNullOrWhiteSpace(wkt) Then Return New UnknownCoordinateSystem
            Dim cs As PN.CoordinateSystem
            Try
                cs = New PN.CoordinateSystemFactory().CreateFromWkt(wkt)
            Catch
                Return New UnknownCoordinateSystem
            End Try
            If TypeOf cs Is PN.ProjectedCoordinateSystem Then Return New ProjectedCoordinateSystem With {.Cs = cs}
            If TypeOf cs Is PN.GeographicCoordinateSystem Then Return New GeographicCoordinateSystem With {.Cs = cs}
            Return New UnknownCoordinateSystem
        End Function

        ''' <summary>Moves the points from one spatial reference to another; nothing happens when either is unknown or both are the same.</summary>
        Friend Shared Sub Transform(fromSr As ISpatialReference, toSr As ISpatialReference, pts As IEnumerable(Of Point))
            Dim a = TryCast(fromSr, SpatialReferenceBase), b = TryCast(toSr, SpatialReferenceBase)
            If a Is Nothing OrElse b Is Nothing OrElse a.Cs Is Nothing OrElse b.Cs Is Nothing OrElse a.Cs.EqualParams(b.Cs) Then Return
            Dim mt = New PT.CoordinateTransformationFactory().CreateFromCoordinateSystems(a.Cs, b.Cs).MathTransform
            For Each p In pts
                Dim r = mt.Transform(New Double() {p.X, p.Y})
                p.PutCoords(r(0), r(1))
            Next
        End Sub
    End Class

    Public Class UnknownCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IUnknownCoordinateSystem
    End Class

    Public Class ProjectedCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IProjectedCoordinateSystem
        Public ReadOnly Property CoordinateUnit As ILinearUnit Implements IProjectedCoordinateSystem.CoordinateUnit
            Get
                Dim u = CType(Cs, PN.ProjectedCoordinateSystem).LinearUnit
                Return New Unit(u.Name, u.MetersPerUnit)
            End Get
        End Property
        Public ReadOnly Property GeographicCoordinateSystem As IGeographicCoordinateSystem Implements IProjectedCoordinateSystem.GeographicCoordinateSystem
            Get
                Return New GeographicCoordinateSystem With {.Cs = CType(Cs, PN.ProjectedCoordinateSystem).GeographicCoordinateSystem}
            End Get
        End Property
    End Class

    Public Class GeographicCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IGeographicCoordinateSystem
        Private ReadOnly Property Gcs As PN.GeographicCoordinateSystem
            Get
                Return CType(Cs, PN.GeographicCoordinateSystem)
            End Get
        End Property
        Public ReadOnly Property CoordinateUnit As IUnit Implements IGeographicCoordinateSystem.CoordinateUnit
            Get
                ' The angular unit comes back with only its name and 0 for MetersPerUnit, so any
                ' code that scales by it gets 0, whereas the ArcObjects angular unit of a
                ' geographic system reports a real size (in radians per unit).
                Return New Unit(Gcs.AngularUnit.Name, 0)
            End Get
        End Property
        ''' <summary>The datum; callers read its Name.</summary>
        Public ReadOnly Property Datum As Object Implements IGeographicCoordinateSystem.Datum
            Get
                ' Instead of an ArcObjects datum object that also carries a spheroid, this returns
                ' a Unit that holds only the horizontal datum's name, with MetersPerUnit fixed at
                ' 0.
                Return New Unit(Gcs.HorizontalDatum.Name, 0)
            End Get
        End Property
        Public ReadOnly Property Name As String Implements IGeographicCoordinateSystem.Name
            Get
                Return Gcs.Name
            End Get
        End Property
    End Class

    ''' <summary>A named unit (also serves a datum's name).</summary>
    Public Class Unit
        Implements ILinearUnit
        Public ReadOnly Property Name As String Implements IUnit.Name
        Public ReadOnly Property MetersPerUnit As Double Implements IUnit.MetersPerUnit
        Public Sub New(name As String, metersPerUnit As Double)
            Me.Name = name : Me.MetersPerUnit = metersPerUnit
        End Sub
    End Class
End Namespace
