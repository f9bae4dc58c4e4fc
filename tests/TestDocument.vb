Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Builds the running application's document on the host stand-in, as the host would open one:
''' a letter page in inches with the frame "Layers" at (1, 1)-(7.5, 6), which shows the map
''' extent (0, 0)-(624, 480) in meters, so a page point (x, y) lies at map point
''' (96 (x - 1), 96 (y - 1)). The layer "Parcels" holds four lots, one a quarter of the map,
''' meeting at its centre: Lot A (R1) upper left, Lot B (R2) upper right, Lot C (C1) lower left,
''' Lot D (R1) lower right.
''' </summary>
Friend Class TestDocument
    Public ReadOnly Document As New MxDocument
    Public ReadOnly Map As New Map With {.Name = "Layers", .MapUnits = esriUnits.esriMeters}
    Public ReadOnly Frame As New MapFrame With {.Map = Map}
    Public ReadOnly Parcels As New FeatureClass("Parcels", "NAME", "ZONE")
    Public ReadOnly Layer As New FeatureLayer With {.Name = "Parcels"}
    Public ReadOnly Element As New TextElement
    Public ReadOnly Manager As New SybeRaManager

    Public Sub New()
        Dim page = CType(Document.PageLayout.Page, Page)
        page.Units = esriUnits.esriInches
        page.Width = 8.5
        page.Height = 11
        Frame.Geometry = NewEnvelope(1, 1, 7.5, 6)
        Map.Extent = NewEnvelope(0, 0, 624, 480)
        Parcels.AddFeature(New Polygon("POLYGON((0 240, 312 240, 312 480, 0 480, 0 240))"), "Lot A", "R1")
        Parcels.AddFeature(New Polygon("POLYGON((312 240, 624 240, 624 480, 312 480, 312 240))"), "Lot B", "R2")
        Parcels.AddFeature(New Polygon("POLYGON((0 0, 312 0, 312 240, 0 240, 0 0))"), "Lot C", "C1")
        Parcels.AddFeature(New Polygon("POLYGON((312 0, 624 0, 624 240, 312 240, 312 0))"), "Lot D", "R1")
        Layer.FeatureClass = Parcels
        Map.AddLayer(Layer)
        Element.Geometry = NewPoint(2, 7)
        Dim layout = CType(Document.PageLayout, IGraphicsContainer)
        layout.AddElement(Frame, 0)
        layout.AddElement(Element, 0)
        AppRef.RunningDocument = Document
        AppRef.RunningTemplates.Clear()
        AppRef.RunningTemplates.AddRange({"C:\Program Files\Normal.mxt", "C:\Maps\City\Parcels.mxd"})
    End Sub

    ''' <summary>The default settings, bound to the frame "Layers" and the layer "Parcels".</summary>
    Public Function NewSettings(expression As String) As IPropertySet
        Dim settings = Manager.MakeGeoTextProperties()
        settings.SetProperty("DataFrameName", "Layers")
        settings.SetProperty("FeatureLayerName", "Parcels")
        settings.SetProperty("Expression", expression)
        Return settings
    End Function

    ''' <summary>Stores the settings on the element, then loads and updates it; gives its text.</summary>
    Public Function Update(settings As IPropertySet) As String
        Manager.AddGeoTextProperties(Element, settings)
        Manager.SetTextElement(Element)
        Manager.UpdateText()
        Return Element.Text
    End Function

    Public Shared Function NewPoint(x As Double, y As Double) As IPoint
        Dim point As New Point
        point.PutCoords(x, y)
        Return point
    End Function

    Public Shared Function NewEnvelope(xMin As Double, yMin As Double, xMax As Double, yMax As Double) As IEnvelope
        Dim envelope As New EnvelopeClass
        envelope.PutCoords(xMin, yMin, xMax, yMax)
        Return envelope
    End Function

    ''' <summary>Runs the action and gives what it wrote on standard error.</summary>
    Public Shared Function ErrorOutput(action As Action) As String
        Dim original = Console.Error
        Dim captured As New IO.StringWriter
        Console.SetError(captured)
        Try
            action()
        Finally
            Console.SetError(original)
        End Try
        Return captured.ToString()
    End Function
End Class
