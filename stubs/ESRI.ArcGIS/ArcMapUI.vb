' Stand-in for the GIS host's ArcMapUI library, which is not to be had here: the map document,
' with only what SybeRa calls.
Imports ESRI.ArcGIS.Carto

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxDocument
        ReadOnly Property PageLayout As IPageLayout
        ReadOnly Property Maps As IMaps
        ReadOnly Property ActiveView As IActiveView
    End Interface

    Public Interface IMaps
        ReadOnly Property Count As Integer
        ReadOnly Property Item(index As Integer) As IMap
    End Interface

    ''' <summary>A document whose maps are those of the map frames on its page layout.</summary>
    Public Class MxDocument
        Implements IMxDocument

        Public ReadOnly Property PageLayout As IPageLayout = New PageLayout Implements IMxDocument.PageLayout

        Public ReadOnly Property Maps As IMaps Implements IMxDocument.Maps
            Get
                Return New MapList(CType(PageLayout, PageLayout).AllElements().OfType(Of IMapFrame)().Select(Function(frame) frame.Map))
            End Get
        End Property

        Public ReadOnly Property ActiveView As IActiveView Implements IMxDocument.ActiveView
            Get
                Return CType(PageLayout, IActiveView)
            End Get
        End Property
    End Class

    Friend Class MapList
        Inherits List(Of IMap)
        Implements IMaps

        Public Sub New(maps As IEnumerable(Of IMap))
            MyBase.New(maps)
        End Sub

        Private ReadOnly Property MapCount As Integer Implements IMaps.Count
            Get
                Return Count
            End Get
        End Property

        Private ReadOnly Property MapItem(index As Integer) As IMap Implements IMaps.Item
            Get
                Return Me(index)
            End Get
        End Property
    End Class

End Namespace
