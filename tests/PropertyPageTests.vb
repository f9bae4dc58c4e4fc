Imports System.Reflection
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports Microsoft.Win32
Imports Xunit

''' <summary>Drives the page as the host's Properties window does; the test is its page site.</summary>
Public Class PropertyPageTests
    Implements IComPropertyPageSite

    ''' <summary>
    ''' Counts the page's PageChanged calls; xUnit makes a new instance for each test, so each test
    ''' starts at zero and compares this count with the edits it made.
    ''' </summary>
    Private m_changes As Integer

    Private Sub PageChanged() Implements IComPropertyPageSite.PageChanged
        m_changes += 1
    End Sub

    ''' <summary>
    ''' Opens the page as the host does: the objects first, then the site, then Activate, which
    ''' fills the controls from those objects. The assert fails the test when Activate gives zero.
    ''' </summary>
    Private Function Open(ParamArray elements() As ITextElement) As GeoTextPropertyPage
        Dim page As New GeoTextPropertyPage
        page.SetObjects(NewSet(elements))
        page.PageSite = Me
        Assert.NotEqual(0, page.Activate())
        Return page
    End Function

    ''' <summary>
    ''' With no items this gives an empty set, which the Applies test uses.
    ''' </summary>
    Private Shared Function NewSet(ParamArray items() As Object) As ISet
        Dim result As New SetClass
        For Each item In items
            result.Add(item)
        Next
        Return result
    End Function

    ''' <summary>
    ''' The document, with a group layer "Transport" (the layers "Roads" and "Broken", which has no
    ''' data) and, in a group element, a second frame "Overview" that has a "Parcels" layer of its own.
    ''' </summary>
    Private Shared Function NewDocument(settings As Action(Of IPropertySet)) As TestDocument
        Dim doc As New TestDocument
        Dim overview As New Map With {.Name = "Overview", .MapUnits = esriUnits.esriFeet}
        ' The second frame has its own layer named "Parcels", so switching to it can keep the
        ' chosen layer name.
        overview.AddLayer(New FeatureLayer With {.Name = "Parcels", .FeatureClass = New FeatureClass("Parcels")})
        Dim group As New GroupElement
        ' The frame is placed inside a group element, so the page has to look into groups to list
        ' "Overview".
        group.AddElement(New MapFrame With {.Map = overview, .Geometry = TestDocument.NewEnvelope(1, 7, 4, 10)})
        CType(doc.Document.PageLayout, IGraphicsContainer).AddElement(group, 0)
        Dim layers As New GroupLayer With {.Name = "Transport"}
        layers.Add(New FeatureLayer With {.Name = "Roads", .FeatureClass = New FeatureClass("Roads")})
        ' "Broken" has no feature class, and "Roads" sits inside a group layer. The layer list at
        ' the open test holds "Roads" but not "Broken".
        layers.Add(New FeatureLayer With {.Name = "Broken"})
        doc.Map.AddLayer(layers)
        Dim values = doc.NewSettings("[NAME]")
        ' The callback runs after the defaults are made, so whatever it sets overrides them before
        ' they are stored on the element.
        settings(values)
        doc.Manager.AddGeoTextProperties(doc.Element, values)
        Return doc
    End Function

    Private Shared Function Setting(doc As TestDocument, name As String) As Object
        ' Reads what is stored on the element, not the page's working copy, so values change here
        ' only after Apply.
        Return General_Functions.GetGeoTextProperties(doc.Element).GetProperty(name)
    End Function

    <Fact>
    Public Sub RegistersInTheElementPropertyPageCategory()
        ' The key is built from the page class's GUID and the element property page category.
        ' Registering and then unregistering checks that the key appears and is removed again.
        Dim key = "CLSID\{" & GetType(GeoTextPropertyPage).GUID.ToString() & "}\Implemented Categories\" & ElementPropertyPages.CATID
        GeoTextPropertyPage.RegisterFunction(GetType(GeoTextPropertyPage))
        Assert.NotNull(Registry.ClassesRoot.OpenSubKey(key))
        GeoTextPropertyPage.UnregisterFunction(GetType(GeoTextPropertyPage))
        Assert.Null(Registry.ClassesRoot.OpenSubKey(key))
    End Sub

    <Fact>
    Public Sub AppliesOnlyToTextElementsWithGeoTextSettings()
        ' No settings are overridden, so only doc.Element carries GeoText settings.
        Dim doc = NewDocument(Sub(settings) Return)
        Dim page As New GeoTextPropertyPage
        Assert.False(page.Applies(Nothing))
        Assert.False(page.Applies(NewSet()))
        ' A set with a plain text element and a frame is refused. Adding one element that has
        ' settings is enough for the page to apply.
        Assert.False(page.Applies(NewSet(New TextElement, doc.Frame)))
        Assert.True(page.Applies(NewSet(New TextElement, doc.Element)))
    End Sub

    <Fact>
    Public Sub OpenFillsTheControlsBehindTheLicenceGate()
        Dim doc = NewDocument(Sub(settings)
                                  settings.SetProperty("WrapText", True)
                                  settings.SetProperty("WrapLength", 12S)
                                  settings.SetProperty("DelimeterNewLine", False)
                                  settings.SetProperty("Delimeter", "; ")
                              End Sub)
        Dim page = Open(doc.Element)
        ' "<None>" comes first, then the frame names. "Layers" is chosen from the stored
        ' DataFrameName.
        Assert.Equal({"<None>", "Layers", "Overview"}, page.cmbDataFrame.Items.Cast(Of String)())
        Assert.Equal("Layers", page.cmbDataFrame.Text)
        Assert.Equal({"<None>", "Parcels", "Roads"}, page.cmbFeatureLayer.Items.Cast(Of String)())
        Assert.Equal("Parcels", page.cmbFeatureLayer.Text)
        Assert.Equal("[NAME]", page.txtExpression.Text)
        Assert.True(page.chkWrapText.Checked)
        Assert.Equal("12", page.txtWrapLength.Text)
        Assert.Equal(4, page.cmbQueryFramePosition.SelectedIndex)
        Assert.True(page.optCombineChar.Checked)
        Assert.Equal("; ", page.txtDelimeter.Text)
        ' The query point label follows the page units (inches), while the buffer label follows
        ' the frame's map units (meters).
        Assert.Equal("(Inches)", page.lblQueryPointX.Text)
        Assert.Equal("(Meters)", page.lblBufferDistance.Text)
        ' The tabs stay disabled after opening in this test host, so later tests enable them
        ' before using buttons.
        Assert.False(page.SSTabGeoTextProperties.Enabled)
        ' Filling the controls neither marks the page dirty nor calls PageChanged.
        Assert.False(page.IsPageDirty)
        Assert.Equal(0, m_changes)
    End Sub

    <Fact>
    Public Sub EditsGoToTheWorkingCopyAndTellTheSite()
        Dim doc = NewDocument(Sub(settings) Return)
        Dim page = Open(doc.Element)
        page.chkOffset.Checked = True
        page.txtOffsetX.Text = "0.25"
        page.OptQueryFixedPoint.Checked = True
        page.cmbFeatureLayer.Text = "Roads"
        page.txtNoFeatureFound.Text = "No parcel"
        Assert.True(page.IsPageDirty)
        ' Each of the five edits reports to the site once, and the stored value stays unchanged
        ' until Apply.
        Assert.Equal(5, m_changes)
        Assert.Equal(False, Setting(doc, "OffsetQueryPoint"))

        ' Apply writes every edited control into its setting and clears the dirty flag.
        page.Apply()
        Assert.Equal(True, Setting(doc, "OffsetQueryPoint"))
        Assert.Equal(0.25, Setting(doc, "OffsetX"))
        Assert.Equal("Fixed", Setting(doc, "QueryPointType"))
        Assert.Equal("Roads", Setting(doc, "FeatureLayerName"))
        Assert.Equal("No parcel", Setting(doc, "SubstituteText"))
        Assert.False(page.IsPageDirty)
    End Sub

    <Fact>
    Public Sub ChoosingAnotherFrameRebuildsTheLayerListAndKeepsALayerOfTheSameName()
        Dim doc = NewDocument(Sub(settings) Return)
        Dim page = Open(doc.Element)
        ' A new frame rebuilds the layer list from that frame's map. It keeps "Parcels" because a
        ' layer of that name exists there, switches the buffer label to feet and clears the
        ' expression.
        page.cmbDataFrame.Text = "Overview"
        Assert.Equal({"<None>", "Parcels"}, page.cmbFeatureLayer.Items.Cast(Of String)())
        Assert.Equal("Parcels", page.cmbFeatureLayer.Text)
        Assert.Equal("(Feet)", page.lblBufferDistance.Text)
        Assert.Equal("", page.txtExpression.Text)
        Assert.True(page.IsPageDirty)

        page.Apply()
        Assert.Equal("Overview", Setting(doc, "DataFrameName"))
        Assert.Equal("Parcels", Setting(doc, "FeatureLayerName"))
    End Sub

    <Theory>
    <InlineData("12.7", 12)>
    <InlineData("-3", 0)>
    <InlineData("0", 0)>
    <InlineData("abc", 0)>
    Public Sub WrapLengthKeepsWholePositiveValuesOnly(typed As String, stored As Integer)
        Dim doc = NewDocument(Sub(settings) Return)
        Dim page = Open(doc.Element)
        page.txtWrapLength.Text = typed
        page.Apply()
        ' "12.7" is stored as 12, not rounded up. Negative, zero and non-numeric text are all
        ' stored as 0.
        Assert.Equal(stored, CInt(Setting(doc, "WrapLength")))
    End Sub

    <Theory>
    <InlineData("7"c, False)>
    <InlineData(ChrW(8), False)>
    <InlineData("."c, True)>
    <InlineData("-"c, True)>
    <InlineData("a"c, True)>
    Public Sub WrapLengthTakesOnlyDigitsFromTheKeyboard(key As Char, refused As Boolean)
        Dim page = Open(NewDocument(Sub(settings) Return).Element)
        Dim pressed As New KeyPressEventArgs(key)
        ' Calls the protected OnKeyPress through reflection so the page's KeyPress handler runs.
        ' Digits and backspace (ChrW(8)) pass; anything else is marked handled and refused.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(page.txtWrapLength, {pressed})
        Assert.Equal(refused, pressed.Handled)
    End Sub

    <Theory>
    <InlineData(True, "[NAME] in [ZONE]")>
    <InlineData(False, "[NAME]")>
    Public Sub TheExpressionBuilderReplacesTheExpression(confirm As Boolean, expected As String)
        Dim doc = NewDocument(Sub(settings) Return)
        Dim page = Open(doc.Element)
        Dim offered As String() = Nothing
        ' PerformClick does nothing on a control that can't be selected, so the page is put on a
        ' shown form and its tabs are enabled.
        Using window As New Form
            window.Controls.Add(page)
            window.Show()
            page.SSTabGeoTextProperties.Enabled = True
            ' The builder dialog is modal and blocks the click below. This timer runs on the same
            ' UI thread, finds the dialog by its "Expression" title, stops itself, then reads the
            ' offered items, types a new expression and presses OK or Cancel.
            Dim answer As New Timer With {.Interval = 50}
            AddHandler answer.Tick,
                Sub()
                    Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(form) form.Text = "Expression")
                    If dialog Is Nothing Then Return
                    answer.Stop()
                    offered = CType(dialog.Controls("lstItems"), ListBox).Items.Cast(Of String)().ToArray()
                    dialog.Controls("txtExpression").Text = "[NAME] in [ZONE]"
                    CType(dialog.Controls(If(confirm, "cmdOK", "cmdCancel")), Button).PerformClick()
                End Sub
            answer.Start()
            page.cmdExpression.PerformClick()
        End Using
        ' The builder offers the layer's fields as well as the special "$$FRAME_NAME" item.
        Assert.Contains("[ZONE]", offered)
        Assert.Contains("$$FRAME_NAME", offered)
        Assert.Equal(expected, page.txtExpression.Text)
        ' Cancelling leaves both the expression and the dirty flag untouched.
        Assert.Equal(confirm, page.IsPageDirty)
    End Sub

    <Fact>
    Public Sub WithNoLayerTheExpressionBuilderStaysShut()
        ' With the layer set to "<None>", the builder button stays disabled even after the tabs
        ' are enabled.
        Dim page = Open(NewDocument(Sub(settings) settings.SetProperty("FeatureLayerName", "<None>")).Element)
        page.SSTabGeoTextProperties.Enabled = True
        Assert.False(page.cmdExpression.Enabled)
    End Sub

    <Fact>
    Public Sub ApplyStoresACopyAndUpdatesTheText()
        Dim doc = NewDocument(Sub(settings) Return)
        Dim stored = General_Functions.GetGeoTextProperties(doc.Element)
        Dim page = Open(doc.Element)
        ' Applying with nothing changed keeps the very same stored set object on the element.
        page.Apply()
        Assert.Same(stored, General_Functions.GetGeoTextProperties(doc.Element))
        Assert.Equal("", doc.Element.Text)

        page.txtExpression.Text = "[ZONE]"
        ' Cancel drops the pending edit, so the following Apply again keeps the stored object.
        page.Cancel()
        Assert.False(page.IsPageDirty)
        page.Apply()
        Assert.Same(stored, General_Functions.GetGeoTextProperties(doc.Element))

        page.optExtractAll.Checked = True
        ' A real change replaces the stored set with a new object and refreshes the element's
        ' text. Here that text is the zone values C1, R1 and R2, one per line, with R1 appearing
        ' once although two lots carry it.
        page.Apply()
        Assert.NotSame(stored, General_Functions.GetGeoTextProperties(doc.Element))
        Assert.Equal("C1" & vbCrLf & "R1" & vbCrLf & "R2", doc.Element.Text)

        ' Deactivate disposes the page control.
        page.Deactivate()
        Assert.True(page.IsDisposed)
    End Sub

    <Fact>
    Public Sub TheLastOfSeveralGeoTextElementsIsEdited()
        Dim doc = NewDocument(Sub(settings) Return)
        Dim second As New TextElement
        doc.Manager.AddGeoTextProperties(second, doc.NewSettings("[ZONE]"))
        ' When several elements carry settings, the page shows the last one's expression
        ' ("[ZONE]"), not the first one's ("[NAME]").
        Dim page = Open(doc.Element, second)
        Assert.Equal("[ZONE]", page.txtExpression.Text)
    End Sub
End Class
