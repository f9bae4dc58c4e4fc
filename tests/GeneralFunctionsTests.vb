Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

Public Class GeneralFunctionsTests
    ''' <summary>
    ''' Besides the plain parts, the cases pin edge behaviour: FILEEXT_ONLY keeps three characters
    ''' of a longer extension ("shape" gives "sha"), a dot only in a folder name makes PATH_ONLY
    ''' return the whole path and FILE_ONLY return empty, and an unknown part name such as NAME
    ''' returns empty.
    ''' </summary>
    <Theory>
    <InlineData("C:\data\map.mxd", "FILE_ONLY", "map.mxd")>
    <InlineData("C:\data\map.mxd", "PATH_ONLY", "C:\data\")>
    <InlineData("C:\data\map.mxd", "DRIVE_ONLY", "C:\")>
    <InlineData("C:\data\map.shape", "FILEEXT_ONLY", "sha")>
    <InlineData("C:\data.v2\map", "PATH_ONLY", "C:\data.v2\map")>
    <InlineData("C:\data.v2\map", "FILE_ONLY", "")>
    <InlineData("C:\data\map.mxd", "NAME", "")>
    Public Sub ParsePathGivesThePartAsked(path As String, part As String, expected As String)
        Assert.Equal(expected, General_Functions.ParsePath(path, part))
    End Sub

    ''' <summary>
    ''' The value 99 is cast into esriUnits though no member has it, so it checks the fallback text;
    ''' the nautical-miles case shows the text is a readable phrase, not the member name.
    ''' </summary>
    <Theory>
    <InlineData(esriUnits.esriInches, "Inches")>
    <InlineData(esriUnits.esriNauticalMiles, "Nautical miles")>
    <InlineData(99, "Unknown")>
    Public Sub GetUnitsDescriptionNamesTheUnits(units As esriUnits, expected As String)
        Assert.Equal(expected, General_Functions.GetUnitsDescription(units))
    End Sub

    <Fact>
    Public Sub FindFeatureLayerSearchesGroupLayersAndFindLayerDoesNot()
        Dim doc As New TestDocument
        Dim roads As New FeatureLayer With {.Name = "Roads", .FeatureClass = New FeatureClass("Roads")}
        Dim inner As New GroupLayer With {.Name = "Streets"}
        inner.Add(roads)
        Dim outer As New GroupLayer With {.Name = "Transport"}
        outer.Add(inner)
        doc.Map.AddLayer(outer)

        ' ROADS differs in case from Roads yet is expected to match through two nested group
        ' layers; FindLayer is expected not to look inside group layers, so the same layer gives
        ' Nothing while the document's own top-level layer is still found by a lowercase name.
        Assert.Same(roads, General_Functions.FindFeatureLayer("ROADS", doc.Map))
        Assert.Null(General_Functions.FindLayer("Roads", doc.Map))
        Assert.Same(doc.Layer, General_Functions.FindLayer("parcels", doc.Map))
        ' A name that no layer has gives Nothing rather than an exception.
        Assert.Null(General_Functions.FindFeatureLayer("Rail", doc.Map))
    End Sub

    <Fact>
    Public Sub FindElementByNameLooksOneGroupDeep()
        Dim doc As New TestDocument
        Dim legend As New TextElement With {.Name = "Legend"}
        Dim deep As New TextElement With {.Name = "Deep"}
        Dim inner As New GroupElement With {.Name = "Inner"}
        inner.AddElement(deep)
        Dim group As New GroupElement With {.Name = "Title block"}
        group.AddElement(legend)
        group.AddElement(inner)
        ' The group goes onto the page layout where the document's map frame already sits, so that
        ' frame and the group are siblings.
        CType(doc.Document.PageLayout, IGraphicsContainer).AddElement(group, 0)

        Assert.Same(legend, General_Functions.FindElementByName(doc.Document, "Legend"))
        Assert.Same(group, General_Functions.FindElementByName(doc.Document, "Title block"))
        Assert.Same(doc.Frame, General_Functions.FindElementByName(doc.Document, "Layers"))
        ' Assert.Throws(Of Exception) passes only when exactly System.Exception is thrown, not a
        ' subclass, so an element two groups deep must raise a plain Exception rather than return
        ' Nothing.
        Assert.Throws(Of Exception)(Function() General_Functions.FindElementByName(doc.Document, "Deep"))
    End Sub

    <Fact>
    Public Sub MakeDataFrameNameTakesTheFirstFreeNumber()
        Dim doc As New TestDocument
        ' The document's own frame, found as Layers above, does not take a number, so the first
        ' free one is 1.
        Assert.Equal("Layers 1", General_Functions.MakeDataFrameName(doc.Document, "Layers"))
        For Each name In {"Layers 1", "Layers 2"}
            ' Frames whose maps are named Layers 1 and Layers 2 take those numbers, so the next
            ' free one is 3.
            CType(doc.Document.PageLayout, IGraphicsContainer).AddElement(New MapFrame With {.Map = New Map With {.Name = name}}, 0)
        Next
        Assert.Equal("Layers 3", General_Functions.MakeDataFrameName(doc.Document, "Layers"))
    End Sub

    <Fact>
    Public Sub ExistsInPropertiesComparesKeysOrValues()
        Dim properties As New PropertySet
        ' An empty set gives False; True as the third argument compares names and False compares
        ' values, so Zone matches only as a name and R1 only as a value.
        Assert.False(General_Functions.ExistsInProperties(properties, "Zone", True))
        properties.SetProperty("Name", "Lot A")
        properties.SetProperty("Zone", "R1")
        Assert.True(General_Functions.ExistsInProperties(properties, "Zone", True))
        Assert.False(General_Functions.ExistsInProperties(properties, "R1", True))
        Assert.True(General_Functions.ExistsInProperties(properties, "R1", False))
        Assert.False(General_Functions.ExistsInProperties(properties, "Zone", False))
    End Sub
End Class
