Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports System.IO
Imports FENDEVEXExpressions.FENDEVEXExpressions
Imports System.Drawing
Imports FENDEVEXExceptionHandler.ExceptionHandler
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Partial Module General_Functions
#Region "Declares"
    Public Declare Function GetDeviceCaps Lib "gdi32" _
                            (ByVal hDC As Integer, ByVal nIndex As Integer) As Integer
    ' GetDeviceCaps index of the horizontal pixels per logical inch
    Private Const LOGPIXELSX As Integer = 88
#End Region

#Region "Symbol Style Functions"


    Public Function ImageFromSymbol(ByVal symbol As ISymbol, ByVal width As Integer, ByVal height As Integer) As System.Drawing.Image
        ' Create a bitmap and get its device context.
        Dim bm As Bitmap = New Bitmap(width, height)
        Dim gr As Graphics = Graphics.FromImage(bm)
        Dim hdc As IntPtr = gr.GetHdc
        Dim geometry As IGeometry = Nothing

        Dim offset As Integer = 0
        ' Draw into the DC.
        If hdc <> IntPtr.Zero Then

            'Create an envelope (in pixel units) to pass into the create symbol shape
            'function. We will already take into account the display transformation
            'surrounding the generation of a symbol by the offset.
            Dim envelope As IEnvelope = New EnvelopeClass()
            ' With offset 0, marker, text and line symbols get the upper half-band of the
            ' envelope. For width 32 and height 16 this is (0, 8, 32, 16). A marker is drawn at
            ' its centre (16, 12), and a line or text runs along y = 8.
            If TypeOf symbol Is IMarkerSymbol Then
                envelope.PutCoords(offset, (height - offset) / 2, width - offset, height - offset)
            ElseIf TypeOf symbol Is ITextSymbol Then
                envelope.PutCoords(offset, (height - offset) / 2, width - offset, height - offset)
            ElseIf TypeOf symbol Is ILineSymbol Or TypeOf symbol Is ITextSymbol Then
                envelope.PutCoords(offset, (height - offset) / 2, width - offset, height - offset)
            Else
                ' Any other symbol is treated as an area and fills the whole bitmap.
                envelope.PutCoords(offset, offset, width - offset, height - offset)
            End If

            ' Create a Display Transformation
            Dim transformation As ITransformation = CreateTransFromDC(CInt(hdc), width, height)

            ' If you want to rotate the symbol, call put_Angle on the DisplayTransformation.

            ' Use CreateSymShape to get the proper geometry for this symbol.
            geometry = CreateSymShape(symbol, envelope)

            ' Make sure we can draw with this geometry, transformation, and symbol.
            If Not (transformation Is Nothing) And Not (geometry Is Nothing) Then
                ' Setup the symbol to draw to our device context with our transformation.
                symbol.SetupDC(CType(hdc, Integer), transformation)
                ' Draw!
                symbol.Draw(geometry)
                ' Reset the device context.
                symbol.ResetDC()
            Else
                Err.Raise(-2147214496, "basDrawSymbol.DrawToDC", _
                    "Could not create required Transformation or Geometry for this draw operation.")
            End If
        End If
        ' Release and cleanup the DC we received from the bitmap. This will cause the bitmap image to update.
        gr.ReleaseHdc(hdc)
        gr.Dispose()
        Return bm
    End Function

    ''' <summary>
    ''' A display transformation for a bitmap of lWidth by lHeight pixels: pixel units are both its
    ''' world and its device, at the resolution of the device context.
    ''' </summary>
    Public Function CreateTransFromDC(ByVal hDC As Integer, ByVal lWidth As Integer, ByVal lHeight As Integer) As IDisplayTransformation
        Dim pBounds As IEnvelope = New EnvelopeClass()
        pBounds.PutCoords(0, 0, lWidth, lHeight)
        Dim deviceRect As tagRECT
        deviceRect.right = lWidth
        deviceRect.bottom = lHeight

        Dim pDisplayTransformation As IDisplayTransformation = New DisplayTransformation()
        pDisplayTransformation.VisibleBounds = pBounds
        pDisplayTransformation.DeviceFrame = deviceRect
        pDisplayTransformation.Resolution = GetDeviceCaps(hDC, LOGPIXELSX)
        Return pDisplayTransformation
    End Function

    Public Function CreateSymShape(ByVal pSymbol As ISymbol, _
                                    ByVal pEnvelope As IEnvelope) As IGeometry
        ' Since a supplied envelope will be infinite if supplied from a somewhere other
        ' than a control, make sure to check this assumption before displaying anything.
        ' Create the proper symbol geometry based on the symbol type.
        Dim shape As IGeometry = Nothing
        ' A marker is drawn at the envelope's centroid.
        If TypeOf pSymbol Is IMarkerSymbol Then
            Dim pArea As IArea = pEnvelope
            shape = pArea.Centroid
        ElseIf TypeOf pSymbol Is ILineSymbol Or TypeOf pSymbol Is ITextSymbol Then
            ' Assume it is a line symbol.
            Dim polyline As IPolyline = New Polyline()
            ' Lines and text are drawn along the bottom edge of the envelope, from left to right.
            polyline.FromPoint = pEnvelope.LowerLeft
            polyline.ToPoint = pEnvelope.LowerRight
            shape = polyline
        Else
            ' Assume it is an area symbol.
            shape = pEnvelope
        End If
        ' For area symbols this is the caller's own envelope object, not a new geometry.
        Return shape
    End Function
#End Region

#Region "Support Functions"
    Public Function GetGeoTextProperties(ByRef TextElement As ITextElement) As IPropertySet

        ' Raises instead of returning Nothing, so callers should check HasGeoTextProperties first.
        If HasGeoTextProperties(TextElement) Then

            Dim pElement As IElement = TextElement
            Dim pElemProps As IElementProperties = pElement
            Dim pCustomPropertySet As IPropertySet = pElemProps.CustomProperty
            Dim pSelriNexProps As IPropertySet = pCustomPropertySet.GetProperty("SelriNexProperties")
            Dim pGeoTextProperties As IPropertySet = pSelriNexProps.GetProperty("GeoTextProperties")
            GetGeoTextProperties = pGeoTextProperties

        Else

            Err.Raise(vbObjectError + 513, "GeoTextProperties.GetGeoTextProperties", _
                    "TextElement has no geo-text properties.")

        End If

    End Function

    Public Function HasGeoTextProperties(ByRef TextElement As ITextElement) As Boolean

        HasGeoTextProperties = False

        Dim pElement As IElement = TextElement
        If HasSelriNexProperties(pElement) Then
            Dim pElemProps As IElementProperties = pElement
            Dim pCustomPropertySet As IPropertySet = pElemProps.CustomProperty
            Dim pSelriNexProps As IPropertySet = pCustomPropertySet.GetProperty("SelriNexProperties")

            On Error Resume Next

            Dim pGeoTextProps As IPropertySet = pSelriNexProps.GetProperty("GeoTextProperties")

            If TypeName(pGeoTextProps) <> "Nothing" Then

                ' On Error Resume Next stays active for the rest of this method, so a failing
                ' GetProperty leaves pGeoTextProps as Nothing and the result stays False instead
                ' of raising.
                If TypeOf pSelriNexProps.GetProperty("GeoTextProperties") Is IPropertySet Then
                    HasGeoTextProperties = True
                End If
            End If

        End If
    End Function

    Private Function HasSelriNexProperties(ByRef pElement As IElement) As Boolean
        'We are only going to add our custom properties set onto elements
        'that are of the IGeoTextClass.  This property set is going to only
        'contain our SelriNex properties, so that we don't conflict with
        'ArcView or ArcInfo properties.  Therefore it should only encompass
        'one key/value pair: SelriNex Properties/PropertySet.

        HasSelriNexProperties = False
        Dim pElemProps As IElementProperties = pElement
        ' An element with no custom property at all has no settings, which is not an error.
        If IsNothing(pElemProps.CustomProperty) Then
            Exit Function
        Else

            'Only going to use this just in case some crazy person adds another
            'custom property to our elements outside of the SelriNexProperties key.

            If TypeOf pElemProps.CustomProperty Is IPropertySet Then
                Dim pCustomPropertySet As IPropertySet = pElemProps.CustomProperty
                ' A failing lookup leaves pSelriNexProps as Nothing, so the result stays False
                ' instead of raising.
                On Error Resume Next
                Dim pSelriNexProps As IPropertySet = pCustomPropertySet.GetProperty("SelriNexProperties")
                If TypeName(pSelriNexProps) <> "Nothing" Then
                    If TypeOf pCustomPropertySet.GetProperty("SelriNexProperties") Is IPropertySet Then
                        HasSelriNexProperties = True
                    End If
                End If
            End If
        End If
    End Function
    Public Function FindDataFrame(ByRef pMxDoc As IMxDocument, ByRef sDataFrameName As String) As IMapFrame
        Dim pGC As IGraphicsContainer = pMxDoc.PageLayout
        Dim pFE As IFrameElement

        ' FindMap returns Nothing when no map has this exact name, and FindFrame is then called
        ' with Nothing.
        Dim pMap As IMap = FindMap(pMxDoc, sDataFrameName)

        pFE = pGC.FindFrame(pMap)
        ' Raises when the map has no frame on the page layout.
        If pFE Is Nothing Then
            Err.Raise(vbObjectError + 513, "GeneralFunctions.FindDataFrame", "DataFrame Not found.")
        End If
        Dim pDataFrame As IMapFrame = pFE
        Return pDataFrame
    End Function
    Public Function FindElementByName(ByRef pMxDoc As IMxDocument, ByRef sElementName As String) As IElement
        Dim pElement As IElement
        Dim pGC As IGraphicsContainer = pMxDoc.PageLayout
        Dim pElemProps As IElementProperties
        Dim pResultElement As IElement


        Dim x As Object

        pGC.Reset()

        pElement = pGC.Next
        Dim bFound As Boolean = False

        ' Searches top-level page elements and one level inside groups. A top-level element's own
        ' name is checked before its children, so a group bearing the name is returned itself.
        ' Elements nested two or more group levels down are never found.
        While Not pElement Is Nothing
            pElemProps = pElement
            If pElemProps.Name = sElementName Then
                pResultElement = pElement
                bFound = True
                Exit While
            End If

            If TypeOf pElement Is IEnumElement Then
                'The element is grouped together.

                Dim pEnumElement As IEnumElement = pElement
                pEnumElement.Reset()
                Dim pSubElement As IElement = pEnumElement.Next

                While Not pSubElement Is Nothing
                    pElemProps = pSubElement
                    If pElemProps.Name = sElementName Then
                        pResultElement = pSubElement
                        bFound = True
                        Exit While
                    End If
                    pSubElement = pEnumElement.Next
                End While
            ElseIf TypeOf pElement Is IGroupElement Then
                Dim pGroupElement As IGroupElement = pElement

                For x = 0 To pGroupElement.ElementCount - 1
                    Dim pSubElement As IElement = pGroupElement.Element(CInt(x))
                    pElemProps = pSubElement
                    If pElemProps.Name = sElementName Then
                        pResultElement = pSubElement
                        bFound = True
                        Exit For
                    End If
                Next

            End If

            If bFound Then
                Exit While
            End If
            ' Exit While in the inner group loop only leaves that inner loop, so this flag is what
            ' stops the outer scan at the first match.
            pElement = pGC.Next
        End While

        If Not bFound Then
            ' Raises when no element matches, so a caller never gets Nothing back.
            Err.Raise(vbObjectError + 513, "GeneralFunctions.FindElementByName", "Dlement Not found.")
        End If

        FindElementByName = pResultElement
    End Function
    Public Function FindMap(ByRef pDoc As IMxDocument, _
                                    ByRef sFrameName As String
                                    ) As IMap

        Dim pMap As IMap
        Dim lngMapIndex As Integer

        ' The first map whose name matches wins. Names are compared with plain =, unlike the UCase
        ' comparison used for layer names.
        For lngMapIndex = 0 To pDoc.Maps.Count - 1
            If pDoc.Maps.Item(lngMapIndex).Name = sFrameName Then
                pMap = pDoc.Maps.Item(lngMapIndex)
                Exit For
            End If
        Next

        ' Nothing when no map has the name.
        Return pMap
    End Function
    Public Function FindLayer(ByRef sLayerName As String, ByRef pMap As IMap) As IFeatureLayer
        'sLayerName must be unique in the map
        'This will return the first layer that matches,
        'so if there is more than one layer by that name
        'it will arbitrarily return one.
        Dim pFLayer As IFeatureLayer
        Dim lngLayerIndex As Short

        ' Only top-level feature layers are checked, and layers inside group or other composite
        ' layers are never found. The Short index limits this loop to 32767 layers.
        For lngLayerIndex = 0 To pMap.LayerCount - 1

            If TypeOf pMap.Layer(lngLayerIndex) Is IFeatureLayer Then
                pFLayer = pMap.Layer(lngLayerIndex)
                ' Names match case-insensitively, so "Roads" and "ROADS" are the same layer.
                If UCase(pFLayer.Name) = UCase(sLayerName) Then
                    Return pFLayer
                End If
            End If

        Next

        Return Nothing
    End Function
    Public Function FindFeatureLayer(ByRef sLayerName As String, ByRef pMap As IMap) As IFeatureLayer
        'sLayerName must be unique in the map
        'This will return the first layer that matches,
        'so if there is more than one layer by that name
        'it will arbitrarily return one.
        Dim pFeatureLayer As IFeatureLayer
        Dim CompLayer As ICompositeLayer
        Dim lngLayerIndex As Short

        For lngLayerIndex = 0 To pMap.LayerCount - 1

            If TypeOf pMap.Layer(lngLayerIndex) Is IFeatureLayer Then
                pFeatureLayer = pMap.Layer(lngLayerIndex)
                If UCase(pFeatureLayer.Name) = UCase(sLayerName) Then
                    Return pFeatureLayer
                End If
            ElseIf TypeOf pMap.Layer(lngLayerIndex) Is ICompositeLayer Then
                CompLayer = pMap.Layer(lngLayerIndex)
                pFeatureLayer = FindFeatureLayerInComposite(CompLayer, sLayerName)
                If Not pFeatureLayer Is Nothing Then
                    Return pFeatureLayer
                End If
            End If

        Next

        Return Nothing
    End Function
    Private Function FindFeatureLayerInComposite(ByRef pCompLayer As ICompositeLayer, ByRef sLayerName As String) As IFeatureLayer

        Dim pFLayer As IFeatureLayer
        Dim pFoundLayer As IFeatureLayer
        Dim pCompLayer2 As ICompositeLayer
        Dim lngLayerIndex As Integer

        ' Recursive, so composite layers at any depth are searched. Returns Nothing when no
        ' feature layer in this composite or below it has the name.
        For lngLayerIndex = 0 To pCompLayer.Count - 1

            If TypeOf pCompLayer.Layer(lngLayerIndex) Is IFeatureLayer Then
                pFLayer = pCompLayer.Layer(lngLayerIndex)
                If UCase(pFLayer.Name) = UCase(sLayerName) Then
                    pFoundLayer = pFLayer
                    Exit For
                End If
            ElseIf TypeOf pCompLayer.Layer(lngLayerIndex) Is ICompositeLayer Then

                pCompLayer2 = pCompLayer.Layer(lngLayerIndex)
                pFLayer = FindFeatureLayerInComposite(pCompLayer2, sLayerName)
                If Not pFLayer Is Nothing Then
                    pFoundLayer = pFLayer
                    Exit For
                End If
            End If

        Next
        Return pFoundLayer

    End Function
    Public Function NewGeoTextProperties() As IPropertySet

        Dim pProperties As IPropertySet = New PropertySet

        'Set the defaults:
        Dim pDataFrameName As String
        ' "<None>" marks that no data frame or feature layer has been chosen yet.
        pDataFrameName = "<None>"
        Dim pFeatureLayerName As String
        pFeatureLayerName = "<None>"
        Dim pExpression As String
        pExpression = ""
        Dim pWrapText As Boolean
        pWrapText = False
        Dim pWrapLength As Short
        pWrapLength = 30

        Dim pQueryPointType As String
        pQueryPointType = "Frame"
        Dim pQueryPointX As Double
        pQueryPointX = 0

        Dim pQueryPointY As Double
        pQueryPointY = 0

        Dim pQueryPointFrame As Short
        pQueryPointFrame = 4
        Dim pOffsetQueryPoint As Boolean
        pOffsetQueryPoint = False

        Dim pOffsetX As Double
        pOffsetX = 0


        Dim pOffsetY As Double
        pOffsetY = 0

        Dim pBufferQueryPoint As Boolean
        pBufferQueryPoint = False

        Dim pBufferDistance As Double
        pBufferDistance = 0

        Dim pVisibleOnly As Boolean
        pVisibleOnly = False

        Dim pExtractSingle As Boolean
        pExtractSingle = True

        Dim pDelimeterNewLine As Boolean
        pDelimeterNewLine = True

        Dim pDelimeter As String
        pDelimeter = ", "

        Dim pSubNoFeature As Boolean
        pSubNoFeature = False

        Dim pSubText As String
        pSubText = " "

        Dim pCanDrawText As Boolean
        pCanDrawText = False


        ' Code that reads these settings must use the same key strings, including the spelling
        ' "Delimeter".
        pProperties.SetProperty("DataFrameName", pDataFrameName)
        pProperties.SetProperty("FeatureLayerName", pFeatureLayerName)
        pProperties.SetProperty("Expression", pExpression)

        pProperties.SetProperty("WrapText", pWrapText)
        pProperties.SetProperty("WrapLength", pWrapLength)

        pProperties.SetProperty("QueryPointType", pQueryPointType)
        pProperties.SetProperty("QueryPointX", pQueryPointX)
        pProperties.SetProperty("QueryPointY", pQueryPointY)
        pProperties.SetProperty("QueryPointFrame", pQueryPointFrame)

        pProperties.SetProperty("OffsetQueryPoint", pOffsetQueryPoint)
        pProperties.SetProperty("OffsetX", pOffsetX)
        pProperties.SetProperty("OffsetY", pOffsetY)

        pProperties.SetProperty("BufferQueryPoint", pBufferQueryPoint)
        pProperties.SetProperty("BufferDistance", pBufferDistance)

        pProperties.SetProperty("VisibleOnly", pVisibleOnly)

        pProperties.SetProperty("ExtractSingle", pExtractSingle)
        pProperties.SetProperty("DelimeterNewLine", pDelimeterNewLine)
        pProperties.SetProperty("Delimeter", pDelimeter)

        pProperties.SetProperty("SubstituteNoFeature", pSubNoFeature)
        pProperties.SetProperty("SubstituteText", pSubText)

        pProperties.SetProperty("CanDrawText", pCanDrawText)


        pProperties.SetProperty("Version", 1)

        NewGeoTextProperties = pProperties

    End Function

    Public Function SetGeoTextProperties(ByRef pTextElement As ITextElement, ByRef pProperties As IPropertySet) As Boolean

        SetGeoTextProperties = False

        Dim pElement As IElement
        Dim pElemProps As IElementProperties
        pElement = pTextElement
        pElemProps = pElement
        Dim pCustomPropertySet As IPropertySet
        Dim pSelriNexProps As IPropertySet
        ' Builds the CustomProperty -> "SelriNexProperties" -> "GeoTextProperties" nesting that
        ' GetGeoTextProperties and HasGeoTextProperties read back.
        If HasSelriNexProperties(pElement) = False Then

            If IsNothing(pElemProps.CustomProperty) Then
                pCustomPropertySet = New PropertySet
                pElemProps.CustomProperty = pCustomPropertySet
            ElseIf Not TypeOf pElemProps.CustomProperty Is IPropertySet Then
                'hmmm, this is not good.  Someone is using custom property set on our TextElement for something other than SelriNex Proeprties.  We
                'cannot step on that so we will ust overwrite
                pCustomPropertySet = New PropertySet
                pElemProps.CustomProperty = pCustomPropertySet
            Else
                ' An existing property set is kept, so any other keys already in it survive.
                pCustomPropertySet = pElemProps.CustomProperty
            End If
            pSelriNexProps = New PropertySet
            pCustomPropertySet.SetProperty("SelriNexProperties", pSelriNexProps)

        Else
            pCustomPropertySet = pElemProps.CustomProperty
            pSelriNexProps = pCustomPropertySet.GetProperty("SelriNexProperties")
        End If

        ' Only the GeoTextProperties key is replaced. Other keys under SelriNexProperties are left
        ' as they are.
        pSelriNexProps.SetProperty("GeoTextProperties", pProperties)

        SetGeoTextProperties = True

    End Function


    Public Sub DeleteGeoTextProperties(ByRef pTextElement As ITextElement)

        Dim pElement As IElement = pTextElement
        Dim pElemProps As IElementProperties = pElement
        Dim pCustomPropertySet As IPropertySet
        If HasGeoTextProperties(pTextElement) Then
            pCustomPropertySet = pElemProps.CustomProperty
            Dim pSelriNexProps As IPropertySet = pCustomPropertySet.GetProperty("SelriNexProperties")
            ' Only the GeoTextProperties key is removed. The SelriNexProperties set stays on the
            ' element even if it is now empty, and an element without settings is left unchanged.
            pSelriNexProps.RemoveProperty("GeoTextProperties")
        End If

    End Sub
    Public Function MakeDataFrameName(ByRef pDoc As IMxDocument, ByRef Name As String) As String

        'Loop through the name until we reach one not yet taken

        Dim i As Object = 1
        ' Numbering starts at 1 and takes the first free suffix. For Name "Layers" with "Layers 1"
        ' and "Layers 2" taken, this returns "Layers 3". The loop ends because the document holds
        ' a finite number of maps.
        Dim ReturnName As String = Name & " " & i
        Dim pFrame As IMap = FindMap(pDoc, ReturnName)
        Do While Not pFrame Is Nothing

            i += 1
            ReturnName = Name & " " & i
            pFrame = FindMap(pDoc, ReturnName)

        Loop
        MakeDataFrameName = ReturnName
    End Function
    Public Function ParsePath(ByRef strPath As String, ByRef strPart As String) As String

        Dim pos As Integer
        Dim hasExt As Boolean

        ' The extension test only counts a "." after the last backslash. For "C:\data\map.mxd",
        ' pos is 8, FILE_ONLY gives "map.mxd", PATH_ONLY gives "C:\data\", DRIVE_ONLY gives "C:\"
        ' and FILEEXT_ONLY gives "mxd".
        pos = InStrRev(strPath, "\")
        ' Does the path name contain an extension.
        hasExt = (InStrRev(strPath, ".") > pos)
        ' What parts of path to return.
        Select Case strPart
            Case "FILE_ONLY"
                If hasExt Then ParsePath = Right$(strPath, Len(strPath) - pos) Else ParsePath = ""
            Case "PATH_ONLY"
                ' A path without an extension is returned whole, and FILE_ONLY then gives "".
                If hasExt Then ParsePath = Left$(strPath, pos) Else ParsePath = strPath
            Case "DRIVE_ONLY"
                ParsePath = Left$(strPath, 3)
            Case "FILEEXT_ONLY"
                If hasExt Then
                    ' At most three characters are returned, so an extension like ".shape" yields
                    ' "sha".
                    ParsePath = Mid$(strPath, InStrRev(strPath, ".") + 1, 3)
                Else
                    ParsePath = ""
                End If
            ' An unrecognised part name yields an empty string rather than an error.
            Case Else
                ParsePath = ""
        End Select


    End Function

    Public Function ExistsInProperties(ByRef pPropertySet As IPropertySet, ByRef pItem As Object, ByRef AsKey As Boolean) As Boolean
        Dim i As Object
        Dim vKeys As Object
        Dim vItems As Object
        ExistsInProperties = False

        ' AsKey picks whether pItem is compared with the keys or with the values. The = comparison
        ' on Object values is resolved at run time. An empty set returns False.
        pPropertySet.GetAllProperties(vKeys, vItems)

        For i = 0 To pPropertySet.Count - 1

            If AsKey Then
                If vKeys(i) = pItem Then
                    ExistsInProperties = True
                    Exit For
                End If
            Else
                If vItems(i) = pItem Then
                    ExistsInProperties = True
                    Exit For
                End If
            End If
        Next
    End Function
    Public Function TransformPointFromPageToMapUnits(ByVal pPoint As IPoint, _
                                                    ByVal pMXDoc As IMxDocument, _
                                                    ByVal pMap As IMap) As IPoint

        Dim pPageActiveView As IActiveView
        Dim pDataActiveView As IActiveView
        Dim lXb As Double
        Dim lYb As Double
        Dim pDisplayTransformationPage As IDisplayTransformation
        Dim pDisplayTransformationMap As IDisplayTransformation

        TransformPointFromPageToMapUnits = pPoint


        pPageActiveView = pMXDoc.PageLayout
        pDataActiveView = pMap

        pDisplayTransformationPage = pPageActiveView.ScreenDisplay.DisplayTransformation

        pDisplayTransformationMap = pDataActiveView.ScreenDisplay.DisplayTransformation

        'change from page units to display units
        pDisplayTransformationPage.FromMapPoint(pPoint, lXb, lYb)

        'change from display units to map/data units
        TransformPointFromPageToMapUnits = pDisplayTransformationMap.ToMapPoint(CInt(lXb), CInt(lYb))

    End Function

    Public Function GetUnitsDescription(ByVal pUnits As esriUnits) As String

        Select Case pUnits
            Case esriUnits.esriInches
                GetUnitsDescription = "Inches"
            Case esriUnits.esriPoints
                GetUnitsDescription = "Points"
            Case esriUnits.esriFeet
                GetUnitsDescription = "Feet"
            Case esriUnits.esriYards
                GetUnitsDescription = "Yards"
            Case esriUnits.esriMiles
                GetUnitsDescription = "Miles"
            Case esriUnits.esriNauticalMiles
                GetUnitsDescription = "Nautical miles"
            Case esriUnits.esriMillimeters
                GetUnitsDescription = "Millimeters"
            Case esriUnits.esriCentimeters
                GetUnitsDescription = "Centimeters"
            Case esriUnits.esriMeters
                GetUnitsDescription = "Meters"
            Case esriUnits.esriKilometers
                GetUnitsDescription = "Kilometers"
            Case esriUnits.esriDecimalDegrees
                GetUnitsDescription = "Decimal degrees"
            Case esriUnits.esriDecimeters
                GetUnitsDescription = "Decimeters"
            Case esriUnits.esriUnknownUnits
                GetUnitsDescription = "Unknown"
            ' Units that are not listed share the "Unknown" text with esriUnknownUnits.
            Case Else
                GetUnitsDescription = "Unknown"
        End Select

    End Function

#End Region
End Module
