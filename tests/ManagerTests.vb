Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Xunit

Public Class ManagerTests
    <Fact>
    Public Sub MakesAndRemovesAGeoTextElement()
        Dim doc As New TestDocument
        Dim settings = doc.Manager.MakeGeoTextProperties()
        settings.SetProperty("Expression", "[NAME]")
        Assert.False(doc.Manager.IsGeoTextElement(doc.Element))

        doc.Manager.AddGeoTextProperties(doc.Element, settings)
        Assert.True(doc.Manager.IsGeoTextElement(doc.Element))
        ' Reading the set back through General_Functions checks the stored Expression itself, not
        ' only the flag IsGeoTextElement reports.
        Assert.Equal("[NAME]", General_Functions.GetGeoTextProperties(doc.Element).GetProperty("Expression"))

        doc.Manager.RemoveGeoTextProperties(doc.Element)
        Assert.False(doc.Manager.IsGeoTextElement(doc.Element))
    End Sub

    <Fact>
    Public Sub LoadsAnElementAndForgetsItOnReset()
        Dim doc As New TestDocument
        doc.Manager.AddGeoTextProperties(doc.Element, doc.NewSettings("[NAME]"))
        ' Failures are reported as messages that ErrorOutput returns, so an empty string means
        ' loading reported nothing.
        Dim errors = TestDocument.ErrorOutput(Sub() doc.Manager.SetTextElement(doc.Element))
        Assert.Equal("", errors)
        Assert.True(doc.Manager.CanDrawText(doc.Element))

        doc.Manager.Reset()
        errors = TestDocument.ErrorOutput(Sub() doc.Manager.UpdateText())
        ' After Reset the loaded element is forgotten, so UpdateText reports the missing element
        ' as a message instead of throwing to the test.
        Assert.Contains("Text Element has not been set.", errors)
    End Sub

    <Fact>
    Public Sub UpdatesTheTextFromTheFeaturesAtTheFrameCentre()
        Dim doc As New TestDocument
        ' The query point here is the frame centre, which lies in Lot A of zone R1; both fields
        ' are filled into the one expression.
        Dim errors = TestDocument.ErrorOutput(Sub() doc.Update(doc.NewSettings("[NAME] ([ZONE])")))
        Assert.Equal("", errors)
        Assert.Equal("Lot A (R1)", doc.Element.Text)
    End Sub

    ''' <summary>
    ''' Frame positions 0, 1, 5, 6 and 8 each give a different query point; positions 1 and 5 expect
    ''' two lots joined by a line break, which ExtractSingle set to False allows; Fixed takes
    ''' QueryPointX and QueryPointY (6, 2) instead, and Label uses the element's own position (2,
    ''' 5).
    ''' </summary>
    <Theory>
    <InlineData("Label", 4, "Lot A")>
    <InlineData("Frame", 0, "Lot A")>
    <InlineData("Frame", 1, "Lot A" & vbCrLf & "Lot B")>
    <InlineData("Frame", 5, "Lot B" & vbCrLf & "Lot D")>
    <InlineData("Frame", 6, "Lot C")>
    <InlineData("Frame", 8, "Lot D")>
    <InlineData("Fixed", 4, "Lot D")>
    Public Sub FindsTheQueryPoint(pointType As String, framePosition As Short, expected As String)
        Dim doc As New TestDocument
        doc.Element.Geometry = TestDocument.NewPoint(2, 5)
        Dim settings = doc.NewSettings("[NAME]")
        settings.SetProperty("QueryPointType", pointType)
        ' The position is stored as a Short, the same type written as 6S further down.
        settings.SetProperty("QueryPointFrame", framePosition)
        settings.SetProperty("QueryPointX", 6.0)
        settings.SetProperty("QueryPointY", 2.0)
        settings.SetProperty("ExtractSingle", False)
        Assert.Equal(expected, doc.Update(settings))
    End Sub

    <Fact>
    Public Sub OffsetMovesTheQueryPointInPageUnits()
        Dim doc As New TestDocument
        Dim settings = doc.NewSettings("[NAME]")
        settings.SetProperty("OffsetQueryPoint", True)
        settings.SetProperty("OffsetX", 1.0)
        settings.SetProperty("OffsetY", -1.0)
        Assert.Equal("Lot D", doc.Update(settings))
    End Sub

    <Fact>
    Public Sub BufferReachesFeaturesNearAPointOutsideThem()
        Dim doc As New TestDocument
        Dim settings = doc.NewSettings("[NAME]")
        settings.SetProperty("QueryPointType", "Fixed")
        settings.SetProperty("QueryPointX", 0.5)
        settings.SetProperty("QueryPointY", 2.0)
        settings.SetProperty("ExtractSingle", False)
        settings.SetProperty("SubstituteNoFeature", True)
        settings.SetProperty("SubstituteText", "Outside the parcels")
        ' The point (0.5, 2) is expected to hit no parcel, so with SubstituteNoFeature the
        ' substitute text is returned.
        Assert.Equal("Outside the parcels", doc.Update(settings))

        settings.SetProperty("BufferQueryPoint", True)
        settings.SetProperty("BufferDistance", 50.0)
        ' A buffer of 50 around the same point reaches Lot C, so the query then uses the buffered
        ' area rather than the bare point.
        Assert.Equal("Lot C", doc.Update(settings))
    End Sub

    <Fact>
    Public Sub NoFeatureWithoutSubstituteGivesASpace()
        Dim doc As New TestDocument
        Dim settings = doc.NewSettings("[NAME]")
        settings.SetProperty("QueryPointType", "Fixed")
        settings.SetProperty("QueryPointX", 0.5)
        ' Without a substitute, finding no feature gives a single space, not an empty string.
        Assert.Equal(" ", doc.Update(settings))
    End Sub

    <Theory>
    <InlineData("DataFrameName")>
    <InlineData("FeatureLayerName")>
    Public Sub AnUnsetFrameOrLayerGivesASpace(unset As String)
        Dim doc As New TestDocument
        Dim settings = doc.NewSettings("[NAME]")
        settings.SetProperty(unset, "<None>")
        Dim text As String = Nothing
        ' "<None>" as the frame or layer name is expected to give a space quietly, with no message
        ' reported.
        Assert.Equal("", TestDocument.ErrorOutput(Sub() text = doc.Update(settings)))
        Assert.Equal(" ", text)
    End Sub

    <Fact>
    Public Sub DefinitionQueryAndSelectionSetLimitTheFeatures()
        Dim doc As New TestDocument
        Dim settings = doc.NewSettings("[NAME]")
        settings.SetProperty("ExtractSingle", False)
        settings.SetProperty("DelimeterNewLine", False)
        settings.SetProperty("Delimeter", "; ")
        doc.Layer.DefinitionExpression = "ZONE = 'R1'"
        ' The definition expression keeps only zone R1, that is Lot A and Lot D, and the custom
        ' delimiter replaces the line break.
        Assert.Equal("Lot A; Lot D", doc.Update(settings))

        doc.Layer.DefinitionSelectionSet = New SelectionSet(doc.Parcels, 2, 3, 4)
        ' Adding a selection set of 2, 3 and 4 leaves only Lot D, so it narrows what the
        ' definition expression already kept rather than replacing it.
        Assert.Equal("Lot D", doc.Update(settings))
    End Sub

    <Fact>
    Public Sub AJoinedLayerGivesTheJoinedFields()
        Dim doc As New TestDocument
        Dim zones As New Table("Zones", "ZONE", "USE")
        zones.AddRow("R1", "Residential")
        zones.AddRow("C1", "Commercial")
        doc.Layer.DisplayTable = New RelQueryTable(doc.Parcels, "ZONE", zones, "ZONE")
        ' Once the display table is a join on ZONE, fields are named table.field, and Lot C's zone
        ' C1 gives Commercial from the joined table.
        Dim settings = doc.NewSettings("[Parcels.NAME]: [Zones.USE]")
        settings.SetProperty("QueryPointFrame", 6S)
        Assert.Equal("Lot C: Commercial", doc.Update(settings))
    End Sub

    <Fact>
    Public Sub AllFeaturesAreSortedWithoutNeighbouringDuplicates()
        Dim doc As New TestDocument
        Dim settings = doc.NewSettings("[ZONE]")
        settings.SetProperty("ExtractSingle", False)
        ' With all features read, R1 belongs to both Lot A and Lot D yet is listed once, and the
        ' values come out sorted.
        Assert.Equal("C1" & vbCrLf & "R1" & vbCrLf & "R2", doc.Update(settings))

        settings.SetProperty("DelimeterNewLine", False)
        ' Without a newline delimiter and with no Delimeter set, values are joined by a comma and
        ' a space.
        Assert.Equal("C1, R1, R2", doc.Update(settings))

        settings.SetProperty("ExtractSingle", True)
        ' ExtractSingle keeps only the feature at the query point, Lot A with zone R1.
        Assert.Equal("R1", doc.Update(settings))
    End Sub

    <Fact>
    Public Sub VisibleOnlyBlanksTheTextOfAHiddenLayer()
        Dim doc As New TestDocument
        Dim settings = doc.NewSettings("[NAME]")
        doc.Layer.Visible = False
        ' A hidden layer still yields its text until VisibleOnly is set.
        Assert.Equal("Lot A", doc.Update(settings))

        settings.SetProperty("VisibleOnly", True)
        Assert.Equal(" ", doc.Update(settings))
    End Sub

    <Fact>
    Public Sub MapCoordinatesBeyondDegreesLoseTheirDecimals()
        Dim doc As New TestDocument
        doc.Map.Extent = TestDocument.NewEnvelope(0.5, 0.25, 624.5, 480.25)
        ' MAPX and MAPY are the extent centre, (0.5+624.5)/2 = 312.5 and (0.25+480.25)/2 = 240.25,
        ' kept with decimals; without wrapping, $$NEWLINE stays as literal text.
        Assert.Equal("312.5 240.25 $$NEWLINE Layers", doc.Update(doc.NewSettings("$$MAPX $$MAPY $$NEWLINE $$FRAME_NAME")))

        doc.Map.Extent = TestDocument.NewEnvelope(512000.4, 0, 512624.4, 480)
        ' The new parcel covers the new centre (512312.4, 240), so the query finds a feature and
        ' the text is not the no-feature space.
        doc.Parcels.AddFeature(New Polygon("POLYGON((512000 0, 513000 0, 513000 480, 512000 480, 512000 0))"), "Lot E", "R2")
        ' An X of 512312.4 lies beyond the range of degrees, so it is expected without its
        ' decimals.
        Assert.Equal("512312", doc.Update(doc.NewSettings("$$MAPX")))
    End Sub

    <Fact>
    Public Sub ProjectVariablesComeFromTheDocumentPath()
        Dim doc As New TestDocument
        ' The three variables give the file name, the folder with a trailing backslash and the
        ' drive, the same split ParsePath makes.
        Assert.Equal("Parcels.mxd C:\Maps\City\ C:\", doc.Update(doc.NewSettings("$$PROJECT_NAME $$PROJECT_PATH $$PROJECT_DRIVE")))
    End Sub

    ''' <summary>
    ''' A word longer than the length is cut after length minus one characters and hyphenated
    ''' (abcdefg at 5 gives abcd-); other lines break at spaces; with wrapping, $$NEWLINE becomes a
    ''' line break, a length of 0 leaves the text untouched, and text shorter than the length is
    ''' unchanged.
    ''' </summary>
    <Theory>
    <InlineData("abcdefg", 5, "abcd-" & vbCrLf & "efg")>
    <InlineData("ab cde", 4, "ab" & vbCrLf & "cde")>
    <InlineData("[NAME] zone [ZONE] of $$FRAME_NAME", 12, "Lot A zone" & vbCrLf & "R1 of Layers")>
    <InlineData("[NAME]$$NEWLINE[ZONE] of $$FRAME_NAME", 8, "Lot A" & vbCrLf & "R1 of" & vbCrLf & "Layers")>
    <InlineData("abc$$NEWLINEde", 0, "abc$$NEWLINEde")>
    <InlineData("abc", 5, "abc")>
    Public Sub WrapsTheText(expression As String, wrapLength As Short, expected As String)
        Dim doc As New TestDocument
        Dim settings = doc.NewSettings(expression)
        settings.SetProperty("WrapText", True)
        ' In the third case the filled text Lot A zone R1 of Layers breaks after zone, since
        ' adding R1 would make 13 characters against 12, and the remaining R1 of Layers is exactly
        ' 12.
        settings.SetProperty("WrapLength", wrapLength)
        Assert.Equal(expected, doc.Update(settings))
    End Sub

    <Fact>
    Public Sub ErrorsOfLoadingAndUpdatingReachTheDialogNotTheCaller()
        Dim doc As New TestDocument
        ' Each failure is expected as a reported message, never as an exception to the caller:
        ' first an element without properties, then an update with no element loaded.
        Assert.Contains("Text element no longer has geo-text properties.",
                        TestDocument.ErrorOutput(Sub() doc.Manager.SetTextElement(doc.Element)))
        Assert.Contains("Text Element has not been set.", TestDocument.ErrorOutput(Sub() doc.Manager.UpdateText()))

        Dim settings = doc.NewSettings("[NAME]")
        settings.SetProperty("FeatureLayerName", "Roads")
        doc.Manager.AddGeoTextProperties(doc.Element, settings)
        ' A layer name the map lacks makes loading fail, and CanDrawText then answers False for
        ' that element.
        Assert.Contains("Parent Layer no longer exists in Map.", TestDocument.ErrorOutput(Sub() doc.Manager.SetTextElement(doc.Element)))
        Assert.False(doc.Manager.CanDrawText(doc.Element))

        ' Deleting the map frame from the page layout is expected to give the frame message on
        ' loading.
        CType(doc.Document.PageLayout, IGraphicsContainer).DeleteElement(doc.Frame)
        Assert.Contains("DataFrame Not found.", TestDocument.ErrorOutput(Sub() doc.Manager.SetTextElement(doc.Element)))
    End Sub

    <Fact>
    Public Sub CanDrawTextJudgesTheGivenElementOnly()
        Dim doc As New TestDocument
        Dim unbound As New TextElement
        doc.Manager.AddGeoTextProperties(unbound, doc.Manager.MakeGeoTextProperties())
        doc.Manager.AddGeoTextProperties(doc.Element, doc.NewSettings("[NAME]"))
        ' An element with only the default settings is expected to be unable to draw.
        Assert.False(doc.Manager.CanDrawText(unbound))

        doc.Manager.SetTextElement(unbound)
        ' Loading the unbound element does not change the answer for doc.Element, so CanDrawText
        ' depends on the element passed in, not on the one loaded.
        Assert.True(doc.Manager.CanDrawText(doc.Element))
    End Sub
End Class
