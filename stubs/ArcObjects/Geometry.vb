' ArcObjects stand-in: points, envelopes and feature shapes, with NetTopologySuite doing the geometry.
Imports NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

    Public Interface IGeometry
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin As Double
        Property YMin As Double
        Property XMax As Double
        Property YMax As Double
        Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double)
        Sub Union(ByVal inEnvelope As IEnvelope)
        Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean)
    End Interface

    Public Class Point
        Implements IPoint
        Public Property X As Double Implements IPoint.X
        Public Property Y As Double Implements IPoint.Y
    End Class

    Public Class Envelope
        Implements IEnvelope
        Public Property XMin As Double Implements IEnvelope.XMin
        Public Property YMin As Double Implements IEnvelope.YMin
        Public Property XMax As Double Implements IEnvelope.XMax
        Public Property YMax As Double Implements IEnvelope.YMax

        Public Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double) Implements IEnvelope.PutCoords
            Me.XMin = XMin : Me.YMin = YMin : Me.XMax = XMax : Me.YMax = YMax
        End Sub

        Public Sub Union(ByVal inEnvelope As IEnvelope) Implements IEnvelope.Union
            ' A new Envelope here holds zeros instead of being empty as in ArcObjects, so a union
            ' into a fresh envelope also takes in the origin; ArcObjects ignores an empty envelope
            ' in Union.
            PutCoords(Math.Min(XMin, inEnvelope.XMin), Math.Min(YMin, inEnvelope.YMin), Math.Max(XMax, inEnvelope.XMax), Math.Max(YMax, inEnvelope.YMax))
        End Sub

        ''' <summary>Adds dx and dy to each side, or with asRatio scales the size about the centre.</summary>
        Public Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean) Implements IEnvelope.Expand
            If asRatio Then
                dx = (dx - 1) * (XMax - XMin) / 2
                dy = (dy - 1) * (YMax - YMin) / 2
            End If
            PutCoords(XMin - dx, YMin - dy, XMax + dx, YMax + dy)
        End Sub

        Friend Shared Function FromNts(ByVal box As NetTopologySuite.Geometries.Envelope) As Envelope
            Dim env As New Envelope
            env.PutCoords(box.MinX, box.MinY, box.MaxX, box.MaxY)
            Return env
        End Function
    End Class

    Public Class EnvelopeClass
        Inherits Envelope
    End Class

    ''' <summary>The shape of a feature.</summary>
    Friend Class Shape
        Implements IGeometry
        Public ReadOnly Geometry As NetTopologySuite.Geometries.Geometry

        Public Sub New(ByVal geometry As NetTopologySuite.Geometries.Geometry)
            Me.Geometry = geometry
        End Sub

        ''' <summary>A copy of a point or envelope; a feature's shape is not changed, so it is shared.</summary>
        Public Shared Function Copy(ByVal g As IGeometry) As IGeometry
            If TypeOf g Is IPoint Then Return New Point With {.X = CType(g, IPoint).X, .Y = CType(g, IPoint).Y}
            If TypeOf g Is IEnvelope Then
                Dim env As New Envelope, source As IEnvelope = CType(g, IEnvelope)
                env.PutCoords(source.XMin, source.YMin, source.XMax, source.YMax)
                Return env
            End If
            Return g
        End Function

        ''' <summary>Any stand-in geometry as a NetTopologySuite geometry.</summary>
        Public Shared Function ToNts(ByVal g As IGeometry) As NetTopologySuite.Geometries.Geometry
            Dim factory As New GeometryFactory()
            If TypeOf g Is Shape Then Return CType(g, Shape).Geometry
            If TypeOf g Is IPoint Then Return factory.CreatePoint(New Coordinate(CType(g, IPoint).X, CType(g, IPoint).Y))
            Dim env As IEnvelope = CType(g, IEnvelope)
            Return factory.ToGeometry(New NetTopologySuite.Geometries.Envelope(env.XMin, env.XMax, env.YMin, env.YMax))
        End Function
    End Class

End Namespace
