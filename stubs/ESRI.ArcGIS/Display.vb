' Stand-in for the GIS host's Display library, which is not to be had here: display
' transformations between world units and device pixels, and the symbol interfaces, with only
' what SybeRa calls. Nothing is drawn: the renderer is not rebuilt.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display

    Public Structure tagRECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    Public Interface IDisplayTransformation
        Inherits ITransformation
        Property VisibleBounds As IEnvelope
        Property DeviceFrame As tagRECT
        Property Resolution As Double
        Sub FromMapPoint(mapPoint As IPoint, ByRef x As Integer, ByRef y As Integer)
        Function ToMapPoint(x As Integer, y As Integer) As IPoint
    End Interface

    ''' <summary>
    ''' Maps VisibleBounds in world units onto the pixels of DeviceFrame, whose rows run downwards.
    ''' </summary>
    Public Class DisplayTransformation
        Implements IDisplayTransformation

        Public Property VisibleBounds As IEnvelope Implements IDisplayTransformation.VisibleBounds
        Public Property DeviceFrame As tagRECT Implements IDisplayTransformation.DeviceFrame
        Public Property Resolution As Double Implements IDisplayTransformation.Resolution

        ''' <summary>
        ''' Both axes are scaled separately from VisibleBounds to DeviceFrame, and no rotation is
        ''' applied, unlike the ArcObjects transformation, which honours its Rotation and keeps one
        ''' scale for x and y.
        ''' </summary>
        Public Sub FromMapPoint(mapPoint As IPoint, ByRef x As Integer, ByRef y As Integer) Implements IDisplayTransformation.FromMapPoint
            x = CInt(DeviceFrame.left + (mapPoint.X - VisibleBounds.XMin) * (DeviceFrame.right - DeviceFrame.left) / VisibleBounds.Width)
            y = CInt(DeviceFrame.bottom - (mapPoint.Y - VisibleBounds.YMin) * (DeviceFrame.bottom - DeviceFrame.top) / VisibleBounds.Height)
        End Sub

        Public Function ToMapPoint(x As Integer, y As Integer) As IPoint Implements IDisplayTransformation.ToMapPoint
            Dim result As New Point
            result.PutCoords(VisibleBounds.XMin + (x - DeviceFrame.left) * VisibleBounds.Width / (DeviceFrame.right - DeviceFrame.left),
                             VisibleBounds.YMin + (DeviceFrame.bottom - y) * VisibleBounds.Height / (DeviceFrame.bottom - DeviceFrame.top))
            Return result
        End Function
    End Class

    Public Interface IScreenDisplay
        ReadOnly Property DisplayTransformation As IDisplayTransformation
    End Interface

    Public Class ScreenDisplay
        Implements IScreenDisplay

        Public Sub New(transformation As IDisplayTransformation)
            DisplayTransformation = transformation
        End Sub

        Public ReadOnly Property DisplayTransformation As IDisplayTransformation Implements IScreenDisplay.DisplayTransformation
    End Class

    Public Interface ISymbol
        Sub SetupDC(hDC As Integer, transformation As ITransformation)
        Sub Draw(geometry As IGeometry)
        Sub ResetDC()
    End Interface

    Public Interface IMarkerSymbol
    End Interface

    Public Interface ILineSymbol
    End Interface

    Public Interface ITextSymbol
    End Interface

End Namespace
