' Stand-in for the GIS host's Geometry library, which is not to be had here: points, envelopes,
' polygons and polylines, with only what SybeRa calls. Buffers and intersection tests are
' handed on to NetTopologySuite.
Imports NtsGeometry = NetTopologySuite.Geometries.Geometry
Imports NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

    Public Interface IGeometry
        ReadOnly Property Envelope As IEnvelope
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
        Sub PutCoords(x As Double, y As Double)
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        ReadOnly Property XMin As Double
        ReadOnly Property YMin As Double
        ReadOnly Property XMax As Double
        ReadOnly Property YMax As Double
        ReadOnly Property Width As Double
        ReadOnly Property Height As Double
        ReadOnly Property LowerLeft As IPoint
        ReadOnly Property UpperLeft As IPoint
        ReadOnly Property UpperRight As IPoint
        ReadOnly Property LowerRight As IPoint
        Sub PutCoords(xMin As Double, yMin As Double, xMax As Double, yMax As Double)
    End Interface

    Public Interface IArea
        ReadOnly Property Centroid As IPoint
    End Interface

    Public Interface IPolygon
        Inherits IGeometry
    End Interface

    Public Interface IPolyline
        Inherits IGeometry
        Property FromPoint As IPoint
        Property ToPoint As IPoint
    End Interface

    Public Interface ITopologicalOperator
        Function Buffer(distance As Double) As IGeometry
    End Interface

    Public Interface ITransformation
    End Interface

    ''' <summary>
    ''' Every geometry of this stand-in: it can be turned into a NetTopologySuite geometry, which
    ''' gives its envelope.
    ''' </summary>
    Public MustInherit Class GeometryShape
        Implements IGeometry

        Friend MustOverride Function ToNts() As NtsGeometry

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Return EnvelopeOf(ToNts())
            End Get
        End Property
    End Class

    Friend Module Shapes
        Friend ReadOnly Factory As New GeometryFactory()

        Friend Function EnvelopeOf(shape As NtsGeometry) As IEnvelope
            Dim box = shape.EnvelopeInternal
            Dim result As New EnvelopeClass
            result.PutCoords(box.MinX, box.MinY, box.MaxX, box.MaxY)
            Return result
        End Function

        ''' <summary>True when the two geometries of this stand-in share at least one point.</summary>
        Friend Function Intersects(first As IGeometry, second As IGeometry) As Boolean
            Return CType(first, GeometryShape).ToNts().Intersects(CType(second, GeometryShape).ToNts())
        End Function
    End Module

    Public Class Point
        Inherits GeometryShape
        Implements IPoint, ITopologicalOperator

        Public Property X As Double Implements IPoint.X
        Public Property Y As Double Implements IPoint.Y

        Public Sub PutCoords(x As Double, y As Double) Implements IPoint.PutCoords
            Me.X = x
            Me.Y = y
        End Sub

        ''' <summary>
        ''' Only points can buffer in this stub; in ArcObjects, polygons and polylines also
        ''' implement ITopologicalOperator and can be buffered.
        ''' </summary>
        Public Function Buffer(distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Return New Polygon(ToNts().Buffer(distance))
        End Function

        Friend Overrides Function ToNts() As NtsGeometry
            Return Factory.CreatePoint(New Coordinate(X, Y))
        End Function
    End Class

    ''' <summary>A rectangle; each corner it gives is a new point.</summary>
    Public Class EnvelopeClass
        Inherits GeometryShape
        Implements IEnvelope, IArea

        Public ReadOnly Property XMin As Double Implements IEnvelope.XMin
        Public ReadOnly Property YMin As Double Implements IEnvelope.YMin
        Public ReadOnly Property XMax As Double Implements IEnvelope.XMax
        Public ReadOnly Property YMax As Double Implements IEnvelope.YMax

        Public Sub PutCoords(xMin As Double, yMin As Double, xMax As Double, yMax As Double) Implements IEnvelope.PutCoords
            _XMin = xMin
            _YMin = yMin
            _XMax = xMax
            _YMax = yMax
        End Sub

        Public ReadOnly Property Width As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
        End Property

        Public ReadOnly Property Height As Double Implements IEnvelope.Height
            Get
                Return YMax - YMin
            End Get
        End Property

        Public ReadOnly Property LowerLeft As IPoint Implements IEnvelope.LowerLeft
            Get
                Return NewPoint(XMin, YMin)
            End Get
        End Property

        Public ReadOnly Property UpperLeft As IPoint Implements IEnvelope.UpperLeft
            Get
                Return NewPoint(XMin, YMax)
            End Get
        End Property

        Public ReadOnly Property UpperRight As IPoint Implements IEnvelope.UpperRight
            Get
                Return NewPoint(XMax, YMax)
            End Get
        End Property

        Public ReadOnly Property LowerRight As IPoint Implements IEnvelope.LowerRight
            Get
                Return NewPoint(XMax, YMin)
            End Get
        End Property

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Return NewPoint(XMin + Width / 2, YMin + Height / 2)
            End Get
        End Property

        Private Shared Function NewPoint(x As Double, y As Double) As IPoint
            Dim result As New Point
            result.PutCoords(x, y)
            Return result
        End Function

        Friend Overrides Function ToNts() As NtsGeometry
            Return Factory.ToGeometry(New NetTopologySuite.Geometries.Envelope(XMin, XMax, YMin, YMax))
        End Function
    End Class

    ''' <summary>An area, made by the host from well-known text or by a buffer.</summary>
    Public Class Polygon
        Inherits GeometryShape
        Implements IPolygon

        Private ReadOnly m_shape As NtsGeometry

        ''' <summary>
        ''' ArcObjects' Polygon has no constructor that takes well-known text; this stub reads the
        ''' text with NetTopologySuite's WKTReader so that tests can build polygons directly.
        ''' </summary>
        Public Sub New(wellKnownText As String)
            m_shape = New NetTopologySuite.IO.WKTReader().Read(wellKnownText)
        End Sub

        Friend Sub New(shape As NtsGeometry)
            m_shape = shape
        End Sub

        Friend Overrides Function ToNts() As NtsGeometry
            Return m_shape
        End Function
    End Class

    ''' <summary>A line from FromPoint to ToPoint.</summary>
    Public Class Polyline
        Inherits GeometryShape
        Implements IPolyline

        Public Property FromPoint As IPoint Implements IPolyline.FromPoint
        Public Property ToPoint As IPoint Implements IPolyline.ToPoint

        Friend Overrides Function ToNts() As NtsGeometry
            Return Factory.CreateLineString({New Coordinate(FromPoint.X, FromPoint.Y), New Coordinate(ToPoint.X, ToPoint.Y)})
        End Function
    End Class

End Namespace
