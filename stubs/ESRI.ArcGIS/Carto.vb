' Stand-in for the GIS host's Carto library, which is not to be had here: the page layout and its
' elements, maps and layers, with only what SybeRa calls. Nothing is drawn: the renderer is not
' rebuilt, so PartialRefresh does nothing.
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Enum esriViewDrawPhase
        esriViewGraphics = 8
    End Enum

    Public Interface IElement
        Property Geometry As IGeometry
    End Interface

    Public Interface IElementProperties
        Property Name As String
        Property CustomProperty As Object
    End Interface

    Public Interface ITextElement
        Property Text As String
    End Interface

    Public Interface IFrameElement
    End Interface

    Public Interface IMapFrame
        Inherits IFrameElement
        Property Map As IMap
    End Interface

    Public Interface IGroupElement
        ReadOnly Property ElementCount As Integer
        ReadOnly Property Element(index As Integer) As IElement
    End Interface

    Public Interface IEnumElement
        Sub Reset()
        Function [Next]() As IElement
    End Interface

    Public Interface IGraphicsContainer
        Sub AddElement(element As IElement, zOrder As Integer)
        Sub DeleteElement(element As IElement)
        Sub Reset()
        Function [Next]() As IElement
        Function FindFrame(frameObject As Object) As IFrameElement
    End Interface

    Public Interface IPage
        Property Units As esriUnits
    End Interface

    Public Interface IPageLayout
        ReadOnly Property Page As IPage
    End Interface

    Public Interface IActiveView
        ReadOnly Property ScreenDisplay As IScreenDisplay
        Sub PartialRefresh(phase As esriViewDrawPhase, data As Object, envelope As IEnvelope)
    End Interface

    Public Interface IMap
        Property Name As String
        Property MapUnits As esriUnits
        ReadOnly Property LayerCount As Integer
        ReadOnly Property Layer(index As Integer) As ILayer
        Sub AddLayer(layer As ILayer)
    End Interface

    Public Interface ILayer
        Property Name As String
        Property Visible As Boolean
        ReadOnly Property Valid As Boolean
    End Interface

    Public Interface ICompositeLayer
        ReadOnly Property Count As Integer
        ReadOnly Property Layer(index As Integer) As ILayer
    End Interface

    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As IFeatureClass
    End Interface

    Public Interface IFeatureLayerDefinition
        Property DefinitionExpression As String
        Property DefinitionSelectionSet As ISelectionSet
    End Interface

    Public Interface IDisplayTable
        ReadOnly Property DisplayTable As ITable
    End Interface

    Public Interface IFeatureSelection
    End Interface

    Public MustInherit Class Element
        Implements IElement, IElementProperties

        Public Property Geometry As IGeometry Implements IElement.Geometry
        Public Overridable Property Name As String Implements IElementProperties.Name
        Public Property CustomProperty As Object Implements IElementProperties.CustomProperty
    End Class

    ''' <summary>Text on the page; its geometry is the point it stands at.</summary>
    Public Class TextElement
        Inherits Element
        Implements ITextElement

        Public Property Text As String = "" Implements ITextElement.Text
    End Class

    ''' <summary>A map's frame on the page; its geometry is an envelope and its name the map's.</summary>
    Public Class MapFrame
        Inherits Element
        Implements IMapFrame

        Public Property Map As IMap Implements IMapFrame.Map

        Public Overrides Property Name As String
            Get
                Return Map.Name
            End Get
            Set(value As String)
                Map.Name = value
            End Set
        End Property
    End Class

    Public Class GroupElement
        Inherits Element
        Implements IGroupElement

        Private ReadOnly m_elements As New List(Of IElement)

        Public Sub AddElement(element As IElement)
            m_elements.Add(element)
        End Sub

        Public ReadOnly Property ElementCount As Integer Implements IGroupElement.ElementCount
            Get
                Return m_elements.Count
            End Get
        End Property

        Public ReadOnly Property Element(index As Integer) As IElement Implements IGroupElement.Element
            Get
                Return m_elements(index)
            End Get
        End Property
    End Class

    Public Class Page
        Implements IPage

        Public Property Units As esriUnits Implements IPage.Units
        Public Property Width As Double
        Public Property Height As Double
    End Class

    ''' <summary>
    ''' The page and the elements on it. Its display shows the page at a fixed 96 pixels a page
    ''' unit, with the page's upper left corner at pixel (0, 0).
    ''' </summary>
    Public Class PageLayout
        Implements IPageLayout, IGraphicsContainer, IActiveView

        Public Const PixelsPerPageUnit As Double = 96
        Private ReadOnly m_elements As New List(Of IElement)
        Private m_position As Integer

        Public ReadOnly Property Page As IPage = New Page Implements IPageLayout.Page

        Public Sub AddElement(element As IElement, zOrder As Integer) Implements IGraphicsContainer.AddElement
            m_elements.Add(element)
        End Sub

        Public Sub DeleteElement(element As IElement) Implements IGraphicsContainer.DeleteElement
            m_elements.Remove(element)
        End Sub

        Public Sub Reset() Implements IGraphicsContainer.Reset
            m_position = 0
        End Sub

        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            If m_position >= m_elements.Count Then Return Nothing
            m_position += 1
            Return m_elements(m_position - 1)
        End Function

        ''' <summary>The elements on the page and, at any depth, those inside its groups.</summary>
        Friend Iterator Function AllElements(Optional elements As IEnumerable(Of IElement) = Nothing) As IEnumerable(Of IElement)
            For Each element In If(elements, m_elements)
                Yield element
                Dim group = TryCast(element, GroupElement)
                If group IsNot Nothing Then
                    For Each inner In AllElements(Enumerable.Range(0, group.ElementCount).Select(Function(i) group.Element(i)))
                        Yield inner
                    Next
                End If
            Next
        End Function

        ''' <summary>The frame of the given map, or Nothing when no frame on the page shows it.</summary>
        Public Function FindFrame(frameObject As Object) As IFrameElement Implements IGraphicsContainer.FindFrame
            Return AllElements().OfType(Of IMapFrame)().FirstOrDefault(Function(frame) frame.Map Is frameObject)
        End Function

        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Dim pageSize = CType(Page, Page)
                Dim bounds As New EnvelopeClass
                bounds.PutCoords(0, 0, pageSize.Width, pageSize.Height)
                Dim device As New tagRECT With {.right = CInt(pageSize.Width * PixelsPerPageUnit), .bottom = CInt(pageSize.Height * PixelsPerPageUnit)}
                Return New ScreenDisplay(New DisplayTransformation With {.VisibleBounds = bounds, .DeviceFrame = device, .Resolution = PixelsPerPageUnit})
            End Get
        End Property

        ''' <summary>
        ''' This body is empty, so the call neither invalidates nor redraws anything here, while in
        ''' ArcObjects PartialRefresh invalidates the given draw phase over the given envelope and
        ''' the view then redraws that area.
        ''' </summary>
        Public Sub PartialRefresh(phase As esriViewDrawPhase, data As Object, envelope As IEnvelope) Implements IActiveView.PartialRefresh
        End Sub
    End Class

    ''' <summary>
    ''' A map of layers. Its display shows its Extent on the pixels that its frame covers on the
    ''' page layout of the running application's document.
    ''' </summary>
    Public Class Map
        Implements IMap, IActiveView

        Private ReadOnly m_layers As New List(Of ILayer)

        Public Property Name As String Implements IMap.Name
        Public Property MapUnits As esriUnits Implements IMap.MapUnits
        Public Property Extent As IEnvelope

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return m_layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_layers(index)
            End Get
        End Property

        Public Sub AddLayer(layer As ILayer) Implements IMap.AddLayer
            m_layers.Add(layer)
        End Sub

        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Dim layout = CType(New AppRef().Document.PageLayout, PageLayout)
                Dim frame = CType(layout.FindFrame(Me), IElement).Geometry.Envelope
                Dim page = layout.ScreenDisplay.DisplayTransformation
                Dim device As New tagRECT
                page.FromMapPoint(frame.UpperLeft, device.left, device.top)
                page.FromMapPoint(frame.LowerRight, device.right, device.bottom)
                Return New ScreenDisplay(New DisplayTransformation With {.VisibleBounds = Extent, .DeviceFrame = device, .Resolution = page.Resolution})
            End Get
        End Property

        ''' <summary>
        ''' The map's PartialRefresh is just as empty, so no phase of the map view is redrawn in
        ''' this stub.
        ''' </summary>
        Public Sub PartialRefresh(phase As esriViewDrawPhase, data As Object, envelope As IEnvelope) Implements IActiveView.PartialRefresh
        End Sub
    End Class

    ''' <summary>
    ''' A layer of a feature class; it is valid while it has one. When a join is set, its display
    ''' table is that join, and otherwise the feature class.
    ''' </summary>
    Public Class FeatureLayer
        Implements IFeatureLayer, IFeatureLayerDefinition, IDisplayTable

        Private m_join As ITable

        Public Property Name As String Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
        Public Property DefinitionExpression As String = "" Implements IFeatureLayerDefinition.DefinitionExpression
        Public Property DefinitionSelectionSet As ISelectionSet Implements IFeatureLayerDefinition.DefinitionSelectionSet

        Public ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return FeatureClass IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Only this stub lets the display table be set, and setting it is how a join is put on the
        ''' layer here; in ArcObjects IDisplayTable.DisplayTable is read-only and a join reaches it
        ''' through the layer's display relationship class.
        ''' </summary>
        Public Property DisplayTable As ITable Implements IDisplayTable.DisplayTable
            Get
                Return If(m_join, CType(FeatureClass, ITable))
            End Get
            Set(value As ITable)
                m_join = value
            End Set
        End Property
    End Class

    Public Class GroupLayer
        Implements ILayer, ICompositeLayer

        Private ReadOnly m_layers As New List(Of ILayer)

        Public Property Name As String Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible

        Public ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return True
            End Get
        End Property

        Public Sub Add(layer As ILayer)
            m_layers.Add(layer)
        End Sub

        Public ReadOnly Property Count As Integer Implements ICompositeLayer.Count
            Get
                Return m_layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(index As Integer) As ILayer Implements ICompositeLayer.Layer
            Get
                Return m_layers(index)
            End Get
        End Property
    End Class

End Namespace
