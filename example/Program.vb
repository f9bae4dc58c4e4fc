' The one short example that does the GIS host's part, on the host stand-in in stubs/. It opens
' a document whose one layer is read from a data file, plays a macro that makes a geo-text element
' through SybeRaManager, then opens the element's Properties window with the Geo-Text page.
Imports System.IO
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports SybeRa

Module Program

    Sub Main(args As String())
        If args.Length <> 2 Then
            Console.Error.WriteLine("Usage: GeoTextExample <data file> <expression>")
            Environment.Exit(2)
        End If
        Dim layerName = Path.GetFileNameWithoutExtension(args(0))
        Dim element = OpenDocument(Path.GetFullPath(args(0)), layerName)

        ' The macro, as a caller of SybeRaManager in the host would write it.
        Dim manager As New SybeRaManager
        Dim settings = manager.MakeGeoTextProperties()
        settings.SetProperty("DataFrameName", "Layers")
        settings.SetProperty("FeatureLayerName", layerName)
        settings.SetProperty("Expression", args(1))
        settings.SetProperty("QueryPointType", "Frame")
        settings.SetProperty("QueryPointFrame", 4S)
        manager.AddGeoTextProperties(element, settings)
        manager.SetTextElement(element)
        manager.UpdateText()
        Console.WriteLine("Text at the frame's centre: " & element.Text)

        Application.Run(New PropertiesWindow(element))
        Console.WriteLine("Text after the Properties window: " & element.Text)
    End Sub

    ''' <summary>
    ''' Opens the document as the host would: a letter page in inches, the frame "Layers" at
    ''' (1, 1)-(7.5, 6) showing one layer read from the data file, and a text element above it.
    ''' A data file has a header line with the field names, then a feature a line: its values and
    ''' its shape as well-known text, separated by ";".
    ''' </summary>
    Private Function OpenDocument(dataFile As String, layerName As String) As ITextElement
        Dim rows = File.ReadAllLines(dataFile).Where(Function(line) line.Trim() <> "").Select(Function(line) line.Split(";"c)).ToArray()
        Dim features As New FeatureClass(layerName, rows(0).Take(rows(0).Length - 1).ToArray())
        Dim shapes = rows.Skip(1).Select(Function(values) features.AddFeature(New Polygon(values.Last()), values.Take(values.Length - 1).ToArray()).Shape.Envelope).ToList()
        Dim extent As New EnvelopeClass
        extent.PutCoords(shapes.Min(Function(box) box.XMin), shapes.Min(Function(box) box.YMin), shapes.Max(Function(box) box.XMax), shapes.Max(Function(box) box.YMax))

        Dim map As New Map With {.Name = "Layers", .MapUnits = esriUnits.esriMeters, .Extent = extent}
        map.AddLayer(New FeatureLayer With {.Name = layerName, .FeatureClass = features})
        Dim frameBox As New EnvelopeClass
        frameBox.PutCoords(1, 1, 7.5, 6)
        Dim anchor As New ESRI.ArcGIS.Geometry.Point
        anchor.PutCoords(1, 6.5)
        Dim element As New TextElement With {.Geometry = anchor}

        Dim document As New MxDocument
        Dim page = CType(document.PageLayout.Page, Page)
        page.Units = esriUnits.esriInches
        page.Width = 8.5
        page.Height = 11
        Dim layout = CType(document.PageLayout, IGraphicsContainer)
        layout.AddElement(New MapFrame With {.Map = map, .Geometry = frameBox}, 0)
        layout.AddElement(element, 0)
        AppRef.RunningDocument = document
        AppRef.RunningTemplates.Add(Path.ChangeExtension(dataFile, ".mxd"))
        Return element
    End Function

End Module

''' <summary>
''' The host's Properties window of the selected element: it asks the Geo-Text page whether it
''' applies, hands it the selection and itself as page site, and shows it with OK, Cancel and
''' Apply, which is enabled while the page has changes.
''' </summary>
Friend Class PropertiesWindow
    Inherits Form
    Implements IComPropertyPageSite

    Private ReadOnly m_page As New GeoTextPropertyPage
    Private ReadOnly m_apply As New Button With {.Text = "Apply", .Enabled = False}

    Public Sub New(element As ITextElement)
        Text = "Properties"
        Dim selection As New SetClass
        selection.Add(element)
        Dim pages As New TabControl
        If m_page.Applies(selection) Then
            m_page.SetObjects(selection)
            m_page.PageSite = Me
            m_page.Activate()
            pages.TabPages.Add(m_page.Title)
            pages.TabPages(0).Controls.Add(m_page)
        End If
        pages.SetBounds(5, 5, m_page.Width1 + 20, m_page.Height1 + 40)
        Dim ok As New Button With {.Text = "OK"}
        Dim cancel As New Button With {.Text = "Cancel"}
        Dim buttons = {ok, cancel, m_apply}
        For i = 0 To buttons.Length - 1
            buttons(i).SetBounds(pages.Right - 255 + 85 * i, pages.Bottom + 8, 80, 25)
        Next
        AddHandler ok.Click, Sub() Close(True)
        AddHandler cancel.Click, Sub() Close(False)
        AddHandler m_apply.Click, Sub() m_page.Apply()
        Controls.Add(pages)
        Controls.AddRange(buttons)
        ClientSize = New Drawing.Size(pages.Right + 5, ok.Bottom + 8)
    End Sub

    Private Overloads Sub Close(apply As Boolean)
        If apply Then m_page.Apply() Else m_page.Cancel()
        m_page.Deactivate()
        Close()
    End Sub

    Private Sub PageChanged() Implements IComPropertyPageSite.PageChanged
        m_apply.Enabled = m_page.IsPageDirty
    End Sub
End Class
