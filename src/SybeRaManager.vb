' Fills layout text elements with text built from the features of a map layer found at a point on
' the page. SetTextElement reads the settings stored on an element into the fields and finds the
' named map frame and feature layer in the running application's document. It also records whether
' text can be drawn, and UpdateText refuses to run until SetTextElement has marked the element as
' set. Drawing works out a query point on the page and converts it to map units. It then queries
' the layer at that point or within a buffer around it, evaluates the stored expression for each
' feature, joins the results, optionally wraps them, and writes and refreshes the element. Reset
' clears the element, frame and layer, so SetTextElement has to run again before the next
' UpdateText.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

Imports FENDEVEXExpressions
Imports FENDEVEXExceptionHandler
Imports SybeRa.General_Functions
Imports ESRI.ArcGIS.esriSystem

''' <summary>
''' The ComClass attribute takes its class, interface and events identities from the constants
''' below, and ProgId gives COM clients a name to create the class by, so these values have to stay
''' the same for existing clients to keep finding it.
''' </summary>
<ComClass(SybeRaManager.ClassId, SybeRaManager.InterfaceId, SybeRaManager.EventsId), _
  ProgId("SybeRa.SybeRaManager")> _
Public Class SybeRaManager

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Called during COM registration of the assembly; it adds nothing beyond the standard
    ''' registration.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
  Public Shared Sub RegisterFunction(ByVal registerType As Type)
    End Sub

    ''' <summary>
    ''' Counterpart of RegisterFunction for unregistration, and equally empty.
    ''' </summary>
    <ComUnregisterFunction(), ComVisible(False)> _
  Public Shared Sub UnregisterFunction(ByVal registerType As Type)
    End Sub
#End Region

    ''' <summary>
    ''' Fixed COM identities fed to the ComClass attribute; changing any of them makes the class
    ''' look new to COM clients that already use it.
    ''' </summary>
    Public Const ClassId As String = "1330EF72-C274-4406-B39A-97D733C609D1"
    Public Const InterfaceId As String = "53751100-C1D1-43EC-994E-469F77B33FFC"
    Public Const EventsId As String = "CCFE4BCE-C11D-4038-BD21-ADE8398515C1"
    ' ====================================================================================================
    ' Begin Members 
    ' ====================================================================================================
    Private m_bTextElementSet As Boolean = False
    ''' <summary>
    ''' Element whose Text is overwritten on every UpdateText; assigned by SetTextElement before the
    ''' frame and layer checks, so it can be set even when m_bTextElementSet is False.
    ''' </summary>
    Private m_pTextElement As ITextElement 'TextElement to operate on
    ' -------------- Basic geo-Text properties ----------------------
    Private m_pGeoTextProperties As IPropertySet              'geo-Text properties from TextElement object   
    '-----------------------------------------------------
    Private m_pDataFrame As IMapFrame
    Private m_pFeatureLayer As IFeatureLayer
    ''' <summary>
    ''' Names read from the element's settings; the value "&lt;None&gt;" means no frame or layer was
    ''' chosen and leads to blank text rather than an error.
    ''' </summary>
    Private m_sDataFrameName As String
    Private m_sFeatureLayerName As String
    Private m_sExpression As String
    Private m_bWrapText As Boolean
    ''' <summary>
    ''' Maximum line width in characters given to WrapText; zero or less turns wrapping off even
    ''' when m_bWrapText is True.
    ''' </summary>
    Private m_iWrapLength As Short
    ''' <summary>
    ''' "Label" queries at the text element's lower-left corner, "Frame" at one of the map frame's
    ''' nine anchor points, and any other value at the stored QueryPointX/QueryPointY.
    ''' </summary>
    Private m_sQueryPointType As String
    Private m_dQueryPointX As Double
    Private m_dQueryPointY As Double
    ''' <summary>
    ''' Anchor index used when the query point type is "Frame": 0 to 2 are the top left, centre and
    ''' right, 3 to 5 the middle row, and 6 to 8 the bottom row.
    ''' </summary>
    Private m_iQueryPointFrame As Short
    ''' <summary>
    ''' When set, OffsetX and OffsetY are added to whichever query point GetQueryPoint chose, in
    ''' page units before the conversion to map units.
    ''' </summary>
    Private m_bOffsetQueryPoint As Boolean
    ''' <summary>
    ''' The buffer is used only when this flag is set and BufferDistance is greater than zero; the
    ''' distance is applied in the units of the map, because the point has already been converted by
    ''' then.
    ''' </summary>
    Private m_bBufferQueryPoint As Boolean
    Private m_dBufferDistance As Double
    Private m_dOffsetX As Double
    Private m_dOffsetY As Double
    ''' <summary>
    ''' When set, a hidden feature layer makes DrawPage write a blank instead of querying.
    ''' </summary>
    Private m_bVisibleOnly As Boolean
    ''' <summary>
    ''' Stops the feature loop after the first feature, so the text comes from one feature only.
    ''' </summary>
    Private m_bExtractSingle As Boolean
    ''' <summary>
    ''' When set, a line break is placed between values and m_sDelimeter is ignored.
    ''' </summary>
    Private m_bDelimeterNewLine As Boolean
    Private m_sDelimeter As String
    ''' <summary>
    ''' Text used when the query finds no features; without the flag a single space is written
    ''' instead.
    ''' </summary>
    Private m_bSubstituteNoFeature As Boolean
    Private m_sSubstituteText As String

    ''' <summary>
    ''' Set by SetTextElement and read only by DrawPage; False makes DrawPage write a blank without
    ''' querying.
    ''' </summary>
    Private m_bCanDrawText As Boolean

    ' Create FENDEVEX expression evaluator
    Private m_pExpressionEvaluator As New FENDEVEXExpressionEvaluator

    ' ====================================================================================================
    '                       Public Interfaces
    ' ====================================================================================================
    Public Sub Reset()
        ' Only the object references and the set flag are cleared; the scalar settings keep their
        ' last values until the next SetTextElement overwrites them.
        m_pGeoTextProperties = Nothing
        m_pTextElement = Nothing
        m_pFeatureLayer = Nothing
        m_pDataFrame = Nothing
        m_bTextElementSet = False
    End Sub

    ''' <summary>
    ''' Any Err.Raise inside this Try becomes an exception caught below, so a failure shows a dialog
    ''' and never reaches the caller; the caller can tell from UpdateText, which reports the element
    ''' as not set.
    ''' </summary>
    Public Sub SetTextElement(ByRef TextElement As ITextElement)
        Try
            Dim oApp As Object
            Dim pApp As IApplication
            Dim pElement As IElement
            Dim pElementProperties As IElementProperties
            Dim pPropertySet As IPropertySet
            Dim pCustomProperty As IPropertySet
            Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument

            ' Gets the running application through its AppRef object, which is how this class
            ' reaches the current map document without being handed one.
            oApp = CreateObject("esriFramework.AppRef")
            pApp = CType(oApp, IApplication)
            pDoc = pApp.Document

            ' Check if has geo-text properties
            If Not HasGeoTextProperties(TextElement) Then
                ' vbObjectError + 513 is the usual first code for errors defined by a component;
                ' the Catch block below turns it into a dialog.
                Err.Raise(vbObjectError + 513, "FENDEVEXGeotTextManager.SetTextElement", "Text element no longer has geo-text properties.")
            Else

                ' Set Text Element object property for class, unset until its frame and layer are found
                m_pTextElement = TextElement
                ' Cleared here, so any failed check further down leaves the element unusable for
                ' UpdateText even though m_pTextElement already points at it.
                m_bTextElementSet = False

                ' Get core geo-text properties
                pElement = CType(TextElement, IElement)
                pElementProperties = CType(pElement, IElementProperties)
                pCustomProperty = pElementProperties.CustomProperty
                ' Settings live two property sets deep: CustomProperty, then "SelriNexProperties",
                ' then "GeoTextProperties".
                pPropertySet = pCustomProperty.GetProperty("SelriNexProperties")
                ' The settings sit two property sets deep: CustomProperty holds
                ' "SelriNexProperties", which holds "GeoTextProperties"; HasGeoTextProperties has
                ' already been checked above.
                m_pGeoTextProperties = pPropertySet.GetProperty("GeoTextProperties")

                ' Retrieve element properties
                m_sDataFrameName = CType(m_pGeoTextProperties.GetProperty("DataFrameName"), String)
                m_sFeatureLayerName = CType(m_pGeoTextProperties.GetProperty("FeatureLayerName"), String)
                m_sExpression = CType(m_pGeoTextProperties.GetProperty("Expression"), String)
                m_bWrapText = CType(m_pGeoTextProperties.GetProperty("WrapText"), Boolean)
                m_iWrapLength = CType(m_pGeoTextProperties.GetProperty("WrapLength"), Short)
                m_sQueryPointType = CType(m_pGeoTextProperties.GetProperty("QueryPointType"), String)
                m_dQueryPointX = CType(m_pGeoTextProperties.GetProperty("QueryPointX"), Double)
                m_dQueryPointY = CType(m_pGeoTextProperties.GetProperty("QueryPointY"), Double)
                m_iQueryPointFrame = CType(m_pGeoTextProperties.GetProperty("QueryPointFrame"), Short)
                m_bOffsetQueryPoint = CType(m_pGeoTextProperties.GetProperty("OffsetQueryPoint"), Boolean)
                m_dOffsetX = CType(m_pGeoTextProperties.GetProperty("OffsetX"), Double)
                m_dOffsetY = CType(m_pGeoTextProperties.GetProperty("OffsetY"), Double)

                '--- Added version 1.0.1
                m_bBufferQueryPoint = CType(m_pGeoTextProperties.GetProperty("BufferQueryPoint"), Boolean)
                m_dBufferDistance = CType(m_pGeoTextProperties.GetProperty("BufferDistance"), Double)


                '--- Added version **
                m_bVisibleOnly = CType(m_pGeoTextProperties.GetProperty("VisibleOnly"), Boolean)

                '--- Added version **
                m_bExtractSingle = CType(m_pGeoTextProperties.GetProperty("ExtractSingle"), Boolean)
                m_bDelimeterNewLine = CType(m_pGeoTextProperties.GetProperty("DelimeterNewLine"), Boolean)
                m_sDelimeter = CType(m_pGeoTextProperties.GetProperty("Delimeter"), String)
                m_bSubstituteNoFeature = CType(m_pGeoTextProperties.GetProperty("SubstituteNoFeature"), Boolean)
                m_sSubstituteText = CType(m_pGeoTextProperties.GetProperty("SubstituteText"), String)

                Dim iVersion As Integer = CType(m_pGeoTextProperties.GetProperty("Version"), Integer)

                ' Error checking for geo-text data properties
                ' If Data frame name is Not set, then insert blank Text
                If m_sDataFrameName = "<None>" Then
                    ' A frame of "<None>" counts as a valid setup that draws a blank, so the
                    ' element is marked set but not drawable, and the layer is never looked up.
                    m_bTextElementSet = True
                    m_bCanDrawText = False
                    Exit Sub

                Else
                    ' Check if parent data frame still exists
                    m_pDataFrame = General_Functions.FindDataFrame(pDoc, m_sDataFrameName)
                    If m_pDataFrame Is Nothing Then
                        Err.Raise(vbObjectError + 513, "SybeRaManager.SetTextElement", "Parent Map Frame no longer exists in Layout.")
                        m_bTextElementSet = False
                        Exit Sub
                    Else

                    End If
                End If

                ' If Feature layer Is Not set, then insert blank Text
                If m_sFeatureLayerName = "<None>" Then
                    ' Same rule as for the frame: "<None>" marks the element as set, with blank
                    ' output.
                    m_bTextElementSet = True
                    m_bCanDrawText = False
                    Exit Sub
                Else
                    ' Check if the source feature layer still exists
                    m_pFeatureLayer = General_Functions.FindFeatureLayer(m_sFeatureLayerName, m_pDataFrame.Map)
                    If m_pFeatureLayer Is Nothing Then
                        Err.Raise(vbObjectError + 513, "SybeRaManager.SetTextElement", "Parent Layer no longer exists in Map.")
                        m_bTextElementSet = False
                        Exit Sub
                    Else

                    End If

                End If

                ' If everything ok then set flag
                m_bTextElementSet = True
                ' CanDrawText reads the settings again from the element itself and repeats both
                ' lookups; by this point both have already succeeded.
                m_bCanDrawText = CanDrawText(m_pTextElement)

            End If


        Catch ex As Exception
            ' Handle all errors
            Call HandledExceptionManager.ShowDialog("An error has occured while attempting read Geo-Text element properties." & vbNewLine, , , ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the result of HasGeoTextProperties unchanged and touches none of the fields, so any
    ''' element can be tested without disturbing the current one.
    ''' </summary>
    Public Function IsGeoTextElement(ByRef TextElement As ITextElement) As Boolean
        Dim bIsGeoTextElement As Boolean = False
        If HasGeoTextProperties(TextElement) Then
            bIsGeoTextElement = True
        Else
            bIsGeoTextElement = False
        End If
        Return bIsGeoTextElement
    End Function

    ''' <summary>
    ''' Works only from the settings stored on the given element and looks up the frame and layer
    ''' afresh, never using the fields. The result is True only when both names differ from
    ''' "&lt;None&gt;" and both are found; every early Exit Function returns the default False.
    ''' </summary>
    Public Function CanDrawText(ByRef TextElement As ITextElement) As Boolean

        Dim dBufferDistance As Double
        Dim bBufferQueryPoint As Boolean
        Dim bVisibleOnly As Boolean
        Dim bDelimeterNewLine As Boolean
        Dim bExtractSingle As Boolean
        Dim bSubstituteNoFeature As Boolean
        Dim bWrapText As Boolean
        Dim dOffsetY As Double
        Dim dOffsetX As Double
        Dim dQueryPointX As Double
        Dim dQueryPointY As Double
        Dim iQueryPointFrame As Short
        Dim bOffsetQueryPoint As Boolean
        Dim iWrapLength As Short
        Dim sDataFrameName As String
        Dim sFeatureLayerName As String
        Dim sExpression As String
        Dim sQueryPointType As String
        Dim sDelimeter As String
        Dim sSubstituteText As String
        Dim iVersion As Integer

        ' The local values below are read from the element but only the frame and layer names
        ' decide the result.
        Dim bCanDrawText As Boolean = False

        ' Check if has geo-text properties
        If Not HasGeoTextProperties(TextElement) Then
            bCanDrawText = False
            Exit Function
        End If

        ' Get core geo-text properties
        Dim pElement As IElement = CType(TextElement, IElement)
        Dim pElementProperties As IElementProperties = CType(pElement, IElementProperties)
        Dim pCustomProperty As IPropertySet = pElementProperties.CustomProperty
        Dim pPropertySet As IPropertySet = pCustomProperty.GetProperty("SelriNexProperties")
        Dim pGeoTextProperties As IPropertySet = pPropertySet.GetProperty("GeoTextProperties")

        ' Retrieve element properties
        sDataFrameName = CType(pGeoTextProperties.GetProperty("DataFrameName"), String)
        sFeatureLayerName = CType(pGeoTextProperties.GetProperty("FeatureLayerName"), String)
        sExpression = CType(pGeoTextProperties.GetProperty("Expression"), String)
        bWrapText = CType(pGeoTextProperties.GetProperty("WrapText"), Boolean)
        iWrapLength = CType(pGeoTextProperties.GetProperty("WrapLength"), Short)
        sQueryPointType = CType(pGeoTextProperties.GetProperty("QueryPointType"), String)
        dQueryPointX = CType(pGeoTextProperties.GetProperty("QueryPointX"), Double)
        dQueryPointY = CType(pGeoTextProperties.GetProperty("QueryPointY"), Double)
        iQueryPointFrame = CType(pGeoTextProperties.GetProperty("QueryPointFrame"), Short)
        bOffsetQueryPoint = CType(pGeoTextProperties.GetProperty("OffsetQueryPoint"), Boolean)
        dOffsetX = CType(pGeoTextProperties.GetProperty("OffsetX"), Double)
        dOffsetY = CType(pGeoTextProperties.GetProperty("OffsetY"), Double)

        '--- Added version 1.0.1
        bBufferQueryPoint = CType(pGeoTextProperties.GetProperty("BufferQueryPoint"), Boolean)
        dBufferDistance = CType(pGeoTextProperties.GetProperty("BufferDistance"), Double)


        '--- Added version **
        bVisibleOnly = CType(pGeoTextProperties.GetProperty("VisibleOnly"), Boolean)

        '--- Added version **
        bExtractSingle = CType(pGeoTextProperties.GetProperty("ExtractSingle"), Boolean)
        bDelimeterNewLine = CType(pGeoTextProperties.GetProperty("DelimeterNewLine"), Boolean)
        sDelimeter = CType(pGeoTextProperties.GetProperty("Delimeter"), String)
        bSubstituteNoFeature = CType(pGeoTextProperties.GetProperty("SubstituteNoFeature"), Boolean)
        sSubstituteText = CType(pGeoTextProperties.GetProperty("SubstituteText"), String)

        iVersion = CType(pGeoTextProperties.GetProperty("Version"), Integer)

        ' Error checking for geo-text data properties
        Dim oApp As Object
        Dim pApp As IApplication
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pDataFrame As ESRI.ArcGIS.Carto.IMapFrame
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer

        ' Get common application object and document hooks
        oApp = CreateObject("esriFramework.AppRef")
        pApp = CType(oApp, IApplication)
        pDoc = pApp.Document

        ' If Data frame name Is Not set, then no text Or Empty string
        If sDataFrameName = "<None>" Then
            ' Unlike SetTextElement, a "<None>" frame here means the element cannot be drawn, with
            ' no distinction from a missing frame.
            bCanDrawText = False
            Exit Function
        End If

        ' First Check if parent data frame still exists
        pDataFrame = General_Functions.FindDataFrame(pDoc, sDataFrameName)
        If pDataFrame Is Nothing Then
            bCanDrawText = False
            Exit Function
        End If

        ' If Feature layer Is Not set, then no text Or Empty string()
        If sFeatureLayerName = "<None>" Then
            bCanDrawText = False
            Exit Function
        End If

        ' Next Check if parent feature layer still exists
        pFeatureLayer = General_Functions.FindFeatureLayer(sFeatureLayerName, pDataFrame.Map)
        If pFeatureLayer Is Nothing Then
            bCanDrawText = False
            Exit Function
        End If

        ' If Data frame And feature layer still exist, you
        ' can display the geo-Text element via programmatically
        ' encoded events
        bCanDrawText = True

        ' Return result
        CanDrawText = bCanDrawText

    End Function

    ''' <summary>
    ''' Only works after a SetTextElement that marked the element as set; errors raised here or
    ''' inside DrawPage are shown in a dialog rather than thrown to the caller.
    ''' </summary>
    Public Sub UpdateText()
        Try
            ' Check if Text Element Is Set yet
            If m_bTextElementSet = False Then
                Err.Raise(vbObjectError + 513, "SybeRaManager.UpdateText", "Text Element has not been set.")
            Else
                ' Draw Geo-Text
                Call DrawPage()
            End If

        Catch ex As Exception
            Call HandledExceptionManager.ShowDialog("An error has occured while attempting to update geo-text element." & vbNewLine, , , ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hands out a fresh settings set from General_Functions.NewGeoTextProperties for the caller to
    ''' fill and then pass to AddGeoTextProperties.
    ''' </summary>
    Public Function MakeGeoTextProperties() As IPropertySet
        Dim pReturnPropertySet As IPropertySet = General_Functions.NewGeoTextProperties()
        MakeGeoTextProperties = pReturnPropertySet
    End Function

    ''' <summary>
    ''' SeriesProperties is stored on the element by SetGeoTextProperties; the element is not loaded
    ''' into this manager, so SetTextElement is still needed before UpdateText.
    ''' </summary>
    Public Sub AddGeoTextProperties(ByRef TextElement As ITextElement, ByRef SeriesProperties As IPropertySet)
        Dim bResult = SetGeoTextProperties(TextElement, SeriesProperties)
        If Not bResult Then
            ' There is no Try block here, so a failed store reaches the caller as an exception.
            Err.Raise(vbObjectError + 513, "SybeRaManager.AddGeoTextProperties", "Error attempting to set geo-text properties.")
        End If
    End Sub

    ''' <summary>
    ''' Delegates to DeleteGeoTextProperties; the fields are left alone, so Reset is needed as well
    ''' if the removed element is the current one.
    ''' </summary>
    Public Sub RemoveGeoTextProperties(ByRef TextElement As ITextElement)
        Call DeleteGeoTextProperties(TextElement)
    End Sub

    ' ====================================================================================================
    '                       Core Private Methods
    ' ====================================================================================================
    Private Sub DrawPage()
        ' Writes either a blank or the generated text into m_pTextElement and redraws only that
        ' element; called only from UpdateText, which handles anything raised here.
        Dim oApp As Object
        Dim pApp As IApplication
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pView As ESRI.ArcGIS.Carto.IActiveView

        oApp = CreateObject("esriFramework.AppRef")
        pApp = CType(oApp, IApplication)
        pDoc = pApp.Document

        ' In the blank case the layer's Visible is read only when m_bCanDrawText is True, because
        ' OrElse skips the rest otherwise, and SetTextElement sets that flag to True only after
        ' finding the layer.
        pView = pDoc.ActiveView

        '  Blank text when the frame or layer is not set, or with Visible Only when the Feature Layer
        '  is not visible
        If Not m_bCanDrawText OrElse (m_bVisibleOnly = True And m_pFeatureLayer.Visible = False) Then
            ' Set empty text
            m_pTextElement.Text = " "
            ' Draw Text element
            pView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, m_pTextElement, Nothing)
            ' Exit function
            Exit Sub

        End If

        ' Get Query Point
        Dim pQueryPoint As IPoint
        ' The query point is first worked out in page units from the layout; the layer can only be
        ' searched in map coordinates.
        Dim pQueryPointMapUnits As IPoint
        pQueryPoint = GetQueryPoint()
        ' These raises leave the element's current text unchanged and show their message through
        ' UpdateText's handler.
        If pQueryPoint Is Nothing Then
            Err.Raise(vbObjectError + 513, "SybeRaManager.UpdateText", "Error attempting to get Geo-Text element's query point.")
        End If
        ' Converts the page point through the frame's map; the result is what the spatial query
        ' and the MAPX/MAPY variables use.
        pQueryPointMapUnits = General_Functions.TransformPointFromPageToMapUnits(pQueryPoint, pDoc, m_pDataFrame.Map)
        If pQueryPointMapUnits Is Nothing Then
            Err.Raise(vbObjectError + 513, "SybeRaManager.UpdateText", "Error attempting to get Geo-Text element's query point.")
        End If

        ' Get expression
        Dim sText As String
        ' Always a string: the joined feature values, the substitute text, or a single space.
        sText = MakeGeoTextString(pQueryPointMapUnits)

        ' Check Wrap Text
        If m_bWrapText Then
            ' WrapText takes its argument ByRef, so sText may already hold the $$NEWLINE
            ' replacement before the return value is assigned back to it.
            sText = WrapText(sText, m_iWrapLength)
        End If

        ' Set text
        m_pTextElement.Text = sText

        ' Redraw Text element
        pView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, m_pTextElement, Nothing)

    End Sub

    ''' <summary>
    ''' Builds the label in three steps. It fills a keyed collection of variables, searches the
    ''' layer at the point or in a buffer around it, and evaluates m_sExpression once per feature
    ''' through the FENDEVEX evaluator. It then joins the values, skipping any value equal to the
    ''' one before it, and falls back to the substitute text or a single space when no feature
    ''' matched.
    ''' </summary>
    Private Function MakeGeoTextString(ByRef QueryPoint As IGeometry) As String

        ' Report one or more records found at the query point

        ' Variables passed to the expression evaluator:

        '   MAPX               - Map X coordinate
        '   MAPY               - Map Y coordinate
        '   DATE               - Today's system date
        '   DATE_SHORT         - Short Date format
        '   DATE_MEDIUM        - Medium Date format
        '   DATE_LONG          - Long Date format
        '   TIME_SHORT         - Short Time format
        '   TIME_MEDIUM        - Medium Time format
        '   TIME_LONG          - Long Time format
        '   PROJECT_NAME       - Project Name (for current session)
        '   PROJECT_FULLNAME   - Project Full Name (for current session)
        '   PROJECT_PATH       - Project Path (for current session)
        '   PROJECT_DRIVE      - Project Drive (for current session)
        '   FRAME_NAME         - Name of the map frame

        Dim pPoint As IPoint = CType(QueryPoint, IPoint)
        ' A single space rather than an empty string is returned from every early exit.
        Dim sGeoTextString As String = " "
        Dim iFeatureCount As Integer
        Dim pColl As New Collection
        Dim dToday As Date
        dToday = Today()

        Dim pRow As IRow
        Dim sSearchExpression As String
        Dim vMapX As Object
        Dim vMapY As Object
        Dim sSysDateS As String
        Dim sSysDateM As String
        Dim sSysDateL As String
        Dim sSysTimeS As String
        Dim sSysTimeM As String
        Dim sSysTimeL As String
        Dim sProjectName As String
        Dim sProjectFullName As String
        Dim sProjectPath As String
        Dim sProjectDrive As String

        ' Date and time strings use the current culture's standard formats: "d" is the short date,
        ' "D" the long date, "t" the short time and "T" the long time.
        sSysDateS = Today.ToString("d")
        sSysDateM = Today.ToString("D")
        sSysDateL = Today.ToString("D")
        sSysTimeS = TimeOfDay.ToString("t")
        sSysTimeM = TimeOfDay.ToString("T")
        sSysTimeL = TimeOfDay.ToString("T")

        ' Set the default variables
        Dim oApp As Object
        Dim pApp As IApplication

        oApp = CreateObject("esriFramework.AppRef")
        ' The project name, path and drive all come from the last entry in the application's
        ' template list, split by General_Functions.ParsePath.
        pApp = CType(oApp, IApplication)
        ' Get the path of the last template document
        sProjectFullName = pApp.Templates.Item(pApp.Templates.Count - 1)

        sProjectName = General_Functions.ParsePath(sProjectFullName, "FILE_ONLY")
        sProjectPath = General_Functions.ParsePath(sProjectFullName, "PATH_ONLY")
        sProjectDrive = General_Functions.ParsePath(sProjectFullName, "DRIVE_ONLY")

        ' Coordinates outside geographic range are formatted without decimals
        vMapX = pPoint.X
        vMapY = pPoint.Y
        If vMapX > +360 _
        Or vMapX < -360 Then
            ' Format with "##" turns the coordinate into a rounded string with no decimals, so
            ' 512345.67 becomes "512346"; values within ±360 stay as full-precision Doubles.
            vMapX = Format(vMapX, "##")
        End If
        If vMapY > +360 _
        Or vMapY < -360 Then
            vMapY = Format(vMapY, "##")
        End If

        ' System variables to evaluate
        pColl.Add(vMapX, "MAPX")
        ' The keys are the variable names the expression can refer to; Collection.Add fails on a
        ' duplicate key, so each name can be added only once per call.
        pColl.Add(vMapY, "MAPY")
        pColl.Add(dToday, "DATE")
        pColl.Add(sSysDateS, "DATE_SHORT")
        pColl.Add(sSysDateM, "DATE_MEDIUM")
        pColl.Add(sSysDateL, "DATE_LONG")
        pColl.Add(sSysTimeS, "TIME_SHORT")
        pColl.Add(sSysTimeM, "TIME_MEDIUM")
        pColl.Add(sSysTimeL, "TIME_LONG")
        pColl.Add(sProjectName, "PROJECT_NAME")
        pColl.Add(sProjectFullName, "PROJECT_FULLNAME")
        pColl.Add(sProjectPath, "PROJECT_PATH")
        pColl.Add(sProjectDrive, "PROJECT_DRIVE")

        ' Feature layer variables to evaluate
        Dim pElement As ESRI.ArcGIS.Carto.IElement
        Dim pElementProperties As ESRI.ArcGIS.Carto.IElementProperties
        ' The map frame is also a layout element, and its element name becomes FRAME_NAME.
        pElement = CType(m_pDataFrame, IElement)
        pElementProperties = CType(pElement, IElementProperties)
        pColl.Add(pElementProperties.Name, "FRAME_NAME")


        '**************************************************

        ' Else Re-Seach FC For Matching Features
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        ' Under DrawPage this is never Nothing, since m_bCanDrawText is True only after the layer
        ' was found; the check guards other callers.
        pFeatureLayer = m_pFeatureLayer

        ' Early out Check
        If pFeatureLayer Is Nothing Then
            ' Note -- End Of Procedure
            Return sGeoTextString
        End If

        Dim pFeature As IFeature
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureLayerDef As IFeatureLayerDefinition
        Dim sRowValue As String
        Dim pTable As ITable
        Dim pDisplayTable As IDisplayTable

        pFeatureLayerDef = CType(pFeatureLayer, IFeatureLayerDefinition)

        ' Use the layer's definition expression as the where clause
        sSearchExpression = ""
        ' The layer's definition expression becomes the where clause, so features hidden by the
        ' layer's definition query are never reported.
        sSearchExpression = pFeatureLayerDef.DefinitionExpression

        ' If Query point Is buffered by some distance 
        If m_bBufferQueryPoint And m_dBufferDistance > 0 Then
            Dim pTopo As ITopologicalOperator
            Dim pBoundaryGeometry As IPolygon

            ' Buffering works on the point already converted to map units, so a BufferDistance of
            ' 10 means ten map units around the query point.
            pTopo = CType(pPoint, ITopologicalOperator)

            pBoundaryGeometry = pTopo.Buffer(m_dBufferDistance)
            ' Any feature that touches the buffer polygon matches, not only those under the exact
            ' point.
            pFeatureCursor = SpatialQuery(pFeatureLayer, pBoundaryGeometry, esriSpatialRelEnum.esriSpatialRelIntersects, sSearchExpression)
        Else
            ' Without a buffer, a feature matches only if its geometry intersects the single
            ' point, so thin line features are rarely hit.
            pFeatureCursor = SpatialQuery(pFeatureLayer, pPoint, esriSpatialRelEnum.esriSpatialRelIntersects, sSearchExpression)
        End If

        ' If cursor nothing then exit function
        If pFeatureCursor Is Nothing Then Return sGeoTextString

        ' The cursor is read forward once; features arrive in whatever order the search returns.
        pFeature = pFeatureCursor.NextFeature

        iFeatureCount = 0
        Dim s As String = ""

        Dim pResourceForm As frmResources

        ' The form's list box serves only as an ordered store for the evaluated values; the form
        ' is disposed further down after the values are joined.
        pResourceForm = New frmResources
        pResourceForm.lstSorter.Items.Clear()

        ' process if Feature Present
        Do Until pFeature Is Nothing
            ' Counts features read, not distinct values, so one matching feature is enough to
            ' suppress the substitute text even if its value is empty.
            iFeatureCount = iFeatureCount + 1

            pFeatureClass = pFeatureLayer.FeatureClass
            pDisplayTable = CType(pFeatureLayer, IDisplayTable)

            ' When the layer's display table is a join (IRelQueryTable), the row is read again
            ' from that table by the feature's OID so the expression can see the joined fields;
            ' otherwise the feature itself is the row.
            If TypeOf pDisplayTable.DisplayTable Is IRelQueryTable Then
                pTable = pDisplayTable.DisplayTable
                pRow = pTable.GetRow(pFeature.OID)
            Else
                pTable = CType(pFeatureClass, ITable)
                pRow = pFeature
            End If

            '--- New version 1.0.1 -- add feature values into list box then sort

            ' Reset variables
            sRowValue = ""

            ' The evaluator gets the table, the row, the stored expression and the variable
            ' collection, and its result is trimmed before it is stored.
            sRowValue = m_pExpressionEvaluator.MakeLabel(pTable, pRow, m_sExpression, pColl)
            sRowValue = Trim(sRowValue)
            ' Values are added in cursor order, and the joining loop below reads them back in the
            ' list's order.
            pResourceForm.lstSorter.Items.Add(sRowValue)

            ' Exit if extract first record true
            If m_bExtractSingle AndAlso iFeatureCount = 1 Then Exit Do

            ' Get next RowValue
            pFeature = pFeatureCursor.NextFeature
        Loop

        ' Holds the value before the current one, so that repeats can be dropped while joining.
        Dim sBreakValue As String = ""
        Dim i As Object

        sRowValue = ""

        ' Build the combined text value
        If pResourceForm.lstSorter.Items.Count > 0 Then
            ' The loop variable is an Object, but only its integer values 0 to Count - 1 are used
            ' as indexes.
            For i = 0 To pResourceForm.lstSorter.Items.Count - 1
                If i = 0 Then
                    sRowValue = pResourceForm.lstSorter.Items.Item(i).ToString
                    sBreakValue = sRowValue
                    sGeoTextString = sRowValue
                Else
                    sBreakValue = sRowValue
                    sRowValue = pResourceForm.lstSorter.Items.Item(i).ToString

                    ' Only a value equal to the one just before it is skipped. With values "A",
                    ' "A", "B", "A" and a delimiter of ", " the result is "A, B, A".
                    If sRowValue <> sBreakValue Then
                        If m_bDelimeterNewLine Then
                            ' The newline choice overrides m_sDelimeter completely.
                            sGeoTextString = sGeoTextString & vbCrLf & pResourceForm.lstSorter.Items.Item(i).ToString
                        Else
                            sGeoTextString = sGeoTextString & m_sDelimeter & pResourceForm.lstSorter.Items.Item(i).ToString
                        End If
                    End If
                End If

            Next
        End If

        ' destroy form
        pResourceForm.lstSorter.Items.Clear()
        ' Disposed here on every path that reaches the loop; the earlier return for a missing
        ' cursor happens before the form is created.
        pResourceForm.Dispose()
        pResourceForm = Nothing


        ' Check if any features found
        If iFeatureCount = 0 Then
            ' Check Substitute text selected
            If m_bSubstituteNoFeature Then
                ' Used only when no feature was found; found features with empty values still
                ' produce joined empty strings.
                sGeoTextString = m_sSubstituteText
            Else
                sGeoTextString = " "
            End If
        End If

        ' Under DrawPage this string may still be passed through WrapText.
        MakeGeoTextString = sGeoTextString

    End Function

    ''' <summary>
    ''' Builds a spatial filter on the layer's shape field with the given relation and where clause.
    ''' When the layer has a definition selection set, the search runs only within that selection;
    ''' otherwise it runs over the whole feature class. Either way a non-recycling cursor is
    ''' returned.
    ''' </summary>
    Private Function SpatialQuery(ByRef pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef searchGeometry As IGeometry, _
           ByRef spatialRelation As esriSpatialRelEnum, Optional ByRef whereClause As String = "") As IFeatureCursor

        Dim pFeatureClass As IFeatureClass
        Dim pFeatureLayerDef As IFeatureLayerDefinition
        Dim pFeatureCursor As IFeatureCursor
        Dim pQueryFilter As IQueryFilter
        Dim pSpatialFilter As ISpatialFilter
        Dim pSelectionSet As ISelectionSet

        pFeatureClass = pFeatureLayer.FeatureClass

        'get the query filter for the layer
        pSpatialFilter = New SpatialFilter
        ' The search geometry has to be in the same coordinates as the feature class for the
        ' relation test to match.
        pSpatialFilter.Geometry = searchGeometry
        pSpatialFilter.GeometryField = pFeatureClass.ShapeFieldName
        pSpatialFilter.SpatialRel = spatialRelation
        pSpatialFilter.WhereClause = whereClause
        pQueryFilter = pSpatialFilter

        ' The same layer object is used through its definition interface to read any definition
        ' selection set.
        pFeatureLayerDef = pFeatureLayer
        'pFeatureLayer -> selection
        If Not pFeatureLayerDef.DefinitionSelectionSet Is Nothing Then
            ' ISelectionSet.Search returns its cursor through the last argument instead of a
            ' return value.
            pSelectionSet = pFeatureLayerDef.DefinitionSelectionSet
            pSelectionSet.Search(pQueryFilter, False, pFeatureCursor)
        Else
            ' Passing False for recycling makes each feature read from the cursor a separate
            ' object.
            pFeatureCursor = pFeatureClass.Search(pQueryFilter, False)
        End If

        SpatialQuery = pFeatureCursor


    End Function

    ''' <summary>
    ''' First replaces each "$$NEWLINE" with a line break, then rebuilds the string one character at
    ''' a time, starting a new line whenever the current line would exceed iWrapWidth. A space at
    ''' the break is dropped. Otherwise the partial word after the last space moves to the new line,
    ''' or, when the line has no space, a hyphen is inserted. A width of zero or less returns the
    ''' text untouched, without even the replacement.
    ''' </summary>
    Private Function WrapText(ByRef sExpression As String, ByRef iWrapWidth As Short) As String
        ' Replace $$NEWLINE with vbCrLf, then wrap the text at the given width

        Dim sReturnExpression As String = sExpression
        Dim sNewExpression As String
        Dim sPrevious As String
        Dim sCurrent As String
        Dim bFirstChar As Boolean
        Dim bHasSpace As Boolean
        Dim bNewLine As Boolean
        Dim vIndex As Object
        Dim iLength As Short

        ' Check the query expression only if the max length is valid
        If iWrapWidth > 0 Then
            ' replace all forced new lines in expression string first
            sExpression = Replace(sExpression, "$$NEWLINE", vbCrLf)
            ' sExpression is ByRef, so this replacement is also written back to the caller's
            ' variable.
            sReturnExpression = sExpression

            iLength = Len(sReturnExpression)
            ' The length counts the line breaks just inserted, so text that fits is returned with
            ' only the replacement applied.
            If iLength > iWrapWidth Then
                Dim vEndOfString As Object
                Dim vCount As Object
                Dim vLineStart As Object
                vEndOfString = Len(sExpression)
                sNewExpression = ""

                bFirstChar = True
                bNewLine = True
                bHasSpace = False
                ' vLineStart is the length of sNewExpression at the start of the current line; the
                ' current line length is the total length minus this value.
                vLineStart = 0
                vCount = 1
                Do Until vCount > vEndOfString
                    sCurrent = Mid(sExpression, vCount, 1)

                    ' Check if new line character - keep the forced new line, start the line after it,
                    ' and skip both its characters
                    If Mid(sExpression, vCount, 2) = vbCrLf Then
                        ' A forced break is copied as is and starts a fresh line, with no hyphen
                        ' and no carried word.
                        sNewExpression = sNewExpression & vbCrLf
                        vLineStart = Len(sNewExpression)
                        bHasSpace = False
                        ' Moves past the first character of the break; the increment at the end of
                        ' the loop moves past the second.
                        vCount = vCount + 1
                        bNewLine = True
                        ' Treating the break as a space makes the skip test below ignore it, since
                        ' bNewLine has just been set.
                        sCurrent = " "
                    End If

                    ' Spaces at the start of a new line are skipped
                    If bNewLine = True And StrComp(sCurrent, " ", vbTextCompare) = 0 Then
                        ' Do nothing - Skip this position
                    Else
                        ' Check sub string size
                        If StrComp(sCurrent, " ", vbTextCompare) = 0 Then
                            ' vIndex counts characters typed since the last space, including the
                            ' current one, so it tells how much of the line end to carry to the
                            ' next line.
                            vIndex = 0
                            bHasSpace = True
                        Else
                            If bHasSpace Then
                                vIndex = vIndex + 1
                            End If
                        End If

                        ' Tests the length the line would have if the current character were
                        ' added, before adding it.
                        sPrevious = sNewExpression & sCurrent
                        iLength = Len(sPrevious)

                        ' For "hello world" and a width of 5, "hello" fills the line, the space
                        ' would make 6, so a break replaces it and "world" starts the next line,
                        ' giving "hello" and "world" on separate lines.
                        If (iLength - vLineStart) > iWrapWidth Then
                            ' Add New line character and change character
                            ' if first element > max length then stop wrapping
                            If bFirstChar = True Then
                                ' The whole unwrapped text is returned when the very first
                                ' character already exceeds the width.
                                Return sReturnExpression
                            Else
                                ' Start string from new line
                                If StrComp(sCurrent, " ", vbTextCompare) = 0 Then
                                    ' The space itself is not written, and bNewLine makes any
                                    ' spaces that follow it get skipped too.
                                    sNewExpression = sNewExpression & vbCrLf
                                    bNewLine = True
                                    bHasSpace = False
                                    vIndex = 0
                                    vLineStart = Len(sNewExpression)
                                Else

                                    If bHasSpace = True Then
                                        ' Has previous space section to insert
                                        sNewExpression = Left(sNewExpression, Len(sNewExpression) - vIndex) & vbCrLf & Right(sNewExpression, vIndex - 1) & sCurrent

                                        ' For "ab cdef" and a width of 4, the line "ab c" plus "d"
                                        ' is too long, so "ab" stays, the space is dropped and "c"
                                        ' plus "d" start the next line, which later ends as
                                        ' "cdef".
                                        bNewLine = False
                                        bHasSpace = False
                                        vLineStart = Len(sNewExpression) - vIndex
                                        vIndex = 0
                                    Else
                                        ' With no space on the line, the last character moves down
                                        ' after a hyphen: "abcd" plus "e" at width 4 becomes
                                        ' "abc-", a break, then "de".
                                        sNewExpression = Left(sNewExpression, Len(sNewExpression) - 1) & "-" & vbCrLf & Right(sNewExpression, 1) & sCurrent
                                        bNewLine = False
                                        bHasSpace = False
                                        vIndex = 0
                                        ' The new line begins after the hyphen and the line break,
                                        ' just before the carried character, so the 2 removes the
                                        ' carried character and the current one from the total
                                        ' length.
                                        vLineStart = Len(sNewExpression) - 2
                                    End If
                                End If
                            End If
                        Else
                            ' Add current expression and continue
                            sNewExpression = sNewExpression & sCurrent
                            bNewLine = False
                        End If
                    End If

                    vCount = vCount + 1
                    bFirstChar = False

                    ' prevent infinite loop
                    If vCount <= 0 Then Return sReturnExpression
                Loop

            Else
                ' Text no longer than the width keeps only the $$NEWLINE replacement.
                sNewExpression = sExpression
            End If

            sReturnExpression = sNewExpression

        End If

        ' Under DrawPage this becomes the element's text directly.
        WrapText = sReturnExpression

    End Function

    ''' <summary>
    ''' Returns a point in page units chosen by m_sQueryPointType, with the optional offset added
    ''' last; DrawPage converts it to map units afterwards.
    ''' </summary>
    Private Function GetQueryPoint() As IPoint
        Dim pQueryPoint As IPoint = Nothing
        Dim pElement As IElement
        Dim pNewPoint As IPoint
        ' Created up front so the computed and custom cases can fill it with PutCoords; the corner
        ' cases replace it with a point from the envelope.
        pNewPoint = New Point
        Dim iQueryPointFrame As Short
        Dim dX As Double, dY As Double

        ' Based on the query type determine the Query Point
        If m_sQueryPointType = "Label" Then
            ' Uses the text element's own position, so moving the text on the page changes what it
            ' reports.
            pElement = CType(m_pTextElement, IElement)
            ' Use Text Element lower left coordinate
            pNewPoint = pElement.Geometry.Envelope.LowerLeft

        ElseIf m_sQueryPointType = "Frame" Then
            ' The map frame's outline on the page provides the nine anchor points.
            pElement = CType(m_pDataFrame, IElement)
            iQueryPointFrame = m_iQueryPointFrame

            ' An index outside 0 to 8 matches no branch and leaves the new point without
            ' coordinates.
            If iQueryPointFrame = 0 Then
                ' use upper left coordinate
                pNewPoint = pElement.Geometry.Envelope.UpperLeft

            ElseIf iQueryPointFrame = 1 Then
                ' use upper center coordinate
                dX = pElement.Geometry.Envelope.UpperLeft.X + pElement.Geometry.Envelope.Width / 2
                ' For an envelope with lower left (2, 3), width 6 and height 4, the upper centre
                ' is (2 + 3, 7) = (5, 7).
                dY = pElement.Geometry.Envelope.UpperLeft.Y
                pNewPoint.PutCoords(dX, dY)

            ElseIf iQueryPointFrame = 2 Then
                ' use upper right coordinate
                pNewPoint = pElement.Geometry.Envelope.UpperRight

            ElseIf iQueryPointFrame = 3 Then
                ' use center left coordinate
                dX = pElement.Geometry.Envelope.LowerLeft.X
                ' With the same envelope, the centre left is (2, 3 + 2) = (2, 5).
                dY = pElement.Geometry.Envelope.LowerLeft.Y + pElement.Geometry.Envelope.Height / 2
                pNewPoint.PutCoords(dX, dY)

            ElseIf iQueryPointFrame = 4 Then
                ' use center coordinate
                dX = pElement.Geometry.Envelope.LowerLeft.X + pElement.Geometry.Envelope.Width / 2
                ' With the same envelope, the centre is (2 + 3, 3 + 2) = (5, 5).
                dY = pElement.Geometry.Envelope.LowerLeft.Y + pElement.Geometry.Envelope.Height / 2
                pNewPoint.PutCoords(dX, dY)

            ElseIf iQueryPointFrame = 5 Then
                ' use center right coordinate
                dX = pElement.Geometry.Envelope.LowerLeft.X + pElement.Geometry.Envelope.Width
                dY = pElement.Geometry.Envelope.LowerLeft.Y + pElement.Geometry.Envelope.Height / 2
                pNewPoint.PutCoords(dX, dY)

            ElseIf iQueryPointFrame = 6 Then
                ' use lower left coordinate
                pNewPoint = pElement.Geometry.Envelope.LowerLeft

            ElseIf iQueryPointFrame = 7 Then
                ' use lower center coordinate
                dX = pElement.Geometry.Envelope.LowerLeft.X + pElement.Geometry.Envelope.Width / 2
                ' With the same envelope, the lower centre is (5, 3).
                dY = pElement.Geometry.Envelope.LowerLeft.Y
                pNewPoint.PutCoords(dX, dY)

            ElseIf iQueryPointFrame = 8 Then
                ' use lower right coordinate
                pNewPoint = pElement.Geometry.Envelope.LowerRight
            End If

        Else
            ' "Custom"
            pNewPoint.PutCoords(m_dQueryPointX, m_dQueryPointY)

        End If

        ' Check for offsetting
        If m_bOffsetQueryPoint Then
            ' The offset applies to every query point type, so with the centre (5, 5) and offsets
            ' of 1 and -2 the query point becomes (6, 3).
            dX = pNewPoint.X + m_dOffsetX
            dY = pNewPoint.Y + m_dOffsetY
            pNewPoint.PutCoords(dX, dY)
        End If

        ' Return new point to main function
        GetQueryPoint = pNewPoint

    End Function

End Class
