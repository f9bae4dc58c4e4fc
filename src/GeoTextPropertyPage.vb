' Provides an ArcMap property page, hosted as a COM component, for editing the settings stored
' with a geo-text text element: its data frame, feature layer, label expression, text wrapping,
' query point, offset, buffer and result-combining options. SetObjects picks the element and takes
' a deep copy of its property set, and Activate loads that copy into the form through
' SetupForActivation and PopulateForm. Each control change handler then runs UpdateProperties,
' which writes every control value back into the copy and marks the page dirty. Apply copies the
' working set onto the element and redraws it. The m_bInitializing flag mutes the handlers while
' the form is filled in by code, so loading never counts as an edit.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports FENDEVEXExpressions
Imports ESRI.ArcGIS.Geodatabase

Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.ComponentModel.Design

''' <summary>
''' The first GUID is the class ID under which the registration functions below write the page's
''' registry entry; the ProgId gives the page its COM name.
''' </summary>
<ComClass("99A89581-DB16-4931-809D-31CB780BF437", "B4BF2BB9-7D9C-40B5-B1F6-61983C60235C", "BE547F42-DBA0-4380-9705-0B61291BCB53"), ProgId("SybeRa.GeoTextPropertyPage")> _
Public Class GeoTextPropertyPage
    Inherits UserControl
    Implements IComPropertyPage

    ''' <summary>
    ''' True while the form is being filled by code, from construction until SetupForActivation
    ''' finishes; the change handlers return early while it is set, so programmatic control updates
    ''' neither write into m_GeoTextProperties nor mark the page dirty.
    ''' </summary>
    Private m_bInitializing As Boolean

    '*******************************************************************
    '*                 Property Page Common Functions
    '
    '
    '*******************************************************************
    <ComVisible(False), ComRegisterFunction()> Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Runs when the assembly is registered for COM and adds the class to the ArcGIS element
        ' property page category, which is how ArcMap comes to offer this page for graphic
        ' elements.
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Mirror of registration: removes the class from the same component category when the
        ' assembly is unregistered.
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are escapes in String.Format, so the key gets literal braces around
        ' the class GUID, e.g. HKEY_CLASSES_ROOT\CLSID\{99a89581-db16-4931-809d-31cb780bf437} for
        ' this class.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ElementPropertyPages.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        ' Builds the same key as registration so the entry being removed matches the one added.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ElementPropertyPages.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
        ' Set before InitializeComponent so that any change events raised while the designer code
        ' sets initial control values are ignored.
        m_bInitializing = True
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        System.Windows.Forms.Application.EnableVisualStyles()
        'add any initialization after the InitializeComponent() call
        m_pageTitle = "Geo-Text"
    End Sub

    ''' <summary>
    ''' Tracks unsaved edits in the working property set; UpdateProperties raises it, and Activate,
    ''' Apply and Cancel clear it.
    ''' </summary>
    Private m_dirtyFlag As Boolean = False

    Private m_pageTitle As String
    Private m_pageSite As IComPropertyPageSite
    Private m_TextElement As ITextElement 'TextElement being edited
    Private m_GeoTextProperties As IPropertySet 'working copy of its geo-text properties
    ''' <summary>
    ''' Map frames found on the page layout, in layout order; the Collection is 1-based, so item i
    ''' lines up with cmbDataFrame index i because index 0 of the combo is &lt;None&gt;.
    ''' </summary>
    Private m_pDataFrames As Collection
    Private m_pDataFrame As IMapFrame
    ''' <summary>
    ''' Feature layers of the current data frame, added in the same order as their names are added
    ''' to cmbFeatureLayer.
    ''' </summary>
    Private m_pFeatureLayers As Collection
    Private m_pFeatureLayer As IFeatureLayer
    Private m_pExpressionBuilder As FENDEVEXExpressions.FENDEVEXExpressionEvaluator
    ' -------------- Settings read by SetupForActivation ----------------------
    Private m_sDataFrameName As String
    ''' <summary>
    ''' Each of these mirrors one key of m_GeoTextProperties; the two name fields and the query
    ''' point type are also maintained by handlers and written back by UpdateProperties, while the
    ''' others only serve to load the form.
    ''' </summary>
    Private m_sFeatureLayerName As String
    Private m_sExpression As String
    Private m_bWrapText As Boolean
    Private m_iWrapLength As Short
    Private m_sQueryPointType As String
    Private m_dQueryPointX As Double
    Private m_dQueryPointY As Double
    ''' <summary>
    ''' Index into the nine cmbQueryFramePosition entries, row by row, from 0 = Top Left to 8 =
    ''' Bottom Right.
    ''' </summary>
    Private m_iQueryPointFrame As Short
    Private m_bOffsetQueryPoint As Boolean
    Private m_dOffsetX As Double
    Private m_dOffsetY As Double
    Private m_bBufferQueryPoint As Boolean
    Private m_dBufferDistance As Double
    Private m_bVisibleOnly As Boolean
    Private m_bExtractSingle As Boolean
    Private m_bDelimeterNewLine As Boolean
    Private m_sDelimeter As String
    Private m_bSubstituteNoFeature As Boolean
    Private m_sSubstituteText As String
    '-----------------------------------------------------
    Private m_bValidDataFrame As Boolean
    Private m_bValidLayer As Boolean
    Private m_bValidExpression As Boolean
    Private m_bCanDrawText As Boolean

    ''' <summary>
    ''' Notifies the page site only when the flag actually changes, so repeated calls with the same
    ''' value raise no extra PageChanged; with no site set, the flag still changes but nobody is
    ''' told.
    ''' </summary>
    Private Sub SetPageDirty(ByVal dirty As Boolean)

        If m_dirtyFlag <> dirty Then

            m_dirtyFlag = dirty
            If Not m_pageSite Is Nothing Then

                m_pageSite.PageChanged()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Called by the host when the page is shown: loads the working property set into the controls,
    ''' then clears the dirty flag so freshly loaded values are not reported as edits. The window
    ''' handle, narrowed to 32 bits, is what the host embeds in its property sheet.
    ''' </summary>
    Public Overloads Function Activate() As Integer Implements IComPropertyPage.Activate

        Call SetupForActivation()
        Call SetPageDirty(False)

        Return Me.Handle.ToInt32()

    End Function

    ''' <summary>
    ''' Returns True as soon as the selection holds at least one text element for which
    ''' HasGeoTextProperties is True; null or empty sets, and sets holding only other objects, give
    ''' False.
    ''' </summary>
    Public Overloads Function Applies(ByVal objects As ESRI.ArcGIS.esriSystem.ISet) As Boolean Implements IComPropertyPage.Applies

        Dim bApplies As Boolean

        If objects Is Nothing Then Return False

        Dim obj As Object

        If objects.Count = 0 Then Return False

        bApplies = False

        ' Reset rewinds the enumeration so the walk starts at the first member even if the set was
        ' enumerated before.
        objects.Reset()
        obj = objects.Next()
        Do Until obj Is Nothing

            If TypeOf obj Is ESRI.ArcGIS.Carto.ITextElement Then

                If General_Functions.HasGeoTextProperties(CType(obj, ESRI.ArcGIS.Carto.ITextElement)) Then
                    bApplies = True
                    Exit Do
                End If

            End If

            obj = objects.Next

        Loop

        Return bApplies

    End Function

    Public Overloads Sub Apply() Implements IComPropertyPage.Apply

        Dim pSybeRaManager As SybeRa.SybeRaManager

        ' Nothing is written when no control has changed since the last load or apply.
        If Not m_dirtyFlag Then Exit Sub

        Dim pObjectCopy As ESRI.ArcGIS.esriSystem.IObjectCopy
        ' The element gets a fresh deep copy rather than m_GeoTextProperties itself, so later
        ' edits on the page keep working on a separate set until the next Apply.
        pObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopy
        Dim pNewProperties As IPropertySet
        pNewProperties = CType(pObjectCopy.Copy(m_GeoTextProperties), ESRI.ArcGIS.esriSystem.IPropertySet)

        'set the new properties
        Call General_Functions.SetGeoTextProperties(m_TextElement, pNewProperties)

        'redraw the Text Element  
        pSybeRaManager = New SybeRa.SybeRaManager
        pSybeRaManager.SetTextElement(m_TextElement)
        ' The text is regenerated only when the manager reports it can be drawn for this element;
        ' otherwise only the stored properties change.
        If pSybeRaManager.CanDrawText(m_TextElement) Then pSybeRaManager.UpdateText()

        SetPageDirty(False)

    End Sub

    Public Overloads Sub Cancel() Implements IComPropertyPage.Cancel

        ' Edits live only in the working copy, so cancelling just clears the dirty flag; the
        ' element's own properties were not touched.
        If m_dirtyFlag Then

            SetPageDirty(False)

        End If

    End Sub

    Public Overloads Sub Deactivate() Implements IComPropertyPage.Deactivate

        ' Releases every ArcObjects reference the page holds and then disposes the control itself.
        m_TextElement = Nothing
        m_GeoTextProperties = Nothing
        m_pDataFrames = Nothing
        m_pDataFrame = Nothing
        m_pFeatureLayers = Nothing
        m_pFeatureLayer = Nothing
        m_pExpressionBuilder = Nothing

        Me.Dispose(True)

    End Sub

    Public ReadOnly Property Height1() As Integer Implements IComPropertyPage.Height

        Get

            Height1 = Me.Height

            Exit Property

        End Get

    End Property

    ''' <summary>
    ''' No help is provided: context 0 for every control and an empty help file name.
    ''' </summary>
    Public ReadOnly Property HelpContextID(ByVal controlID As Integer) As Integer Implements IComPropertyPage.HelpContextID

        Get

            HelpContextID = 0

            Exit Property

        End Get

    End Property

    Public ReadOnly Property HelpFile() As String Implements IComPropertyPage.HelpFile

        Get

            HelpFile = ""

            Exit Property

        End Get

    End Property

    Public Overloads Sub Hide1() Implements IComPropertyPage.Hide

    End Sub

    Public ReadOnly Property IsPageDirty() As Boolean Implements IComPropertyPage.IsPageDirty

        Get

            IsPageDirty = m_dirtyFlag

            Exit Property

        End Get

    End Property

    Public WriteOnly Property PageSite() As IComPropertyPageSite Implements IComPropertyPage.PageSite

        Set(ByVal value As IComPropertyPageSite)

            ' The site is kept so SetPageDirty and UpdateProperties can call PageChanged; while it
            ' is Nothing those calls are skipped.
            m_pageSite = value

            Exit Property

        End Set

    End Property

    ''' <summary>
    ''' Priority is fixed at 0 and any value assigned is ignored.
    ''' </summary>
    Public Property Priority() As Integer Implements IComPropertyPage.Priority

        Get

            Priority = 0

            Exit Property

        End Get

        Set(ByVal Value As Integer)


        End Set

    End Property

    ''' <summary>
    ''' Takes the text element to edit from the selection and keeps a deep copy of its geo-text
    ''' properties as the working set. The loop does not stop at the first match, so with several
    ''' qualifying elements the last one enumerated wins; when none qualifies, or the set is null or
    ''' empty, the element and properties held before are left as they were.
    ''' </summary>
    Public Overloads Sub SetObjects(ByVal objects As ESRI.ArcGIS.esriSystem.ISet) Implements IComPropertyPage.SetObjects

        If objects Is Nothing Then Exit Sub

        Dim obj As Object

        If objects.Count = 0 Then Exit Sub

        objects.Reset()
        obj = objects.Next()
        Do Until obj Is Nothing

            If TypeOf obj Is ESRI.ArcGIS.Carto.ITextElement Then
                If General_Functions.HasGeoTextProperties(CType(obj, ESRI.ArcGIS.Carto.ITextElement)) Then

                    m_TextElement = CType(obj, ESRI.ArcGIS.Carto.ITextElement)

                    Dim pGeoTextProperties As ESRI.ArcGIS.esriSystem.IPropertySet

                    pGeoTextProperties = General_Functions.GetGeoTextProperties(CType(obj, ESRI.ArcGIS.Carto.ITextElement))

                    Dim pObjectCopy As ESRI.ArcGIS.esriSystem.IObjectCopy
                    pObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopy
                    ' All form edits go into this copy; the element's stored properties change
                    ' only in Apply.
                    m_GeoTextProperties = CType(pObjectCopy.Copy(pGeoTextProperties), IPropertySet)

                End If
            End If

            obj = objects.Next

        Loop

        Exit Sub

    End Sub

    Public Overloads Sub Show1() Implements IComPropertyPage.Show

    End Sub

    ''' <summary>
    ''' The title is fixed in the constructor; assigning Title has no effect.
    ''' </summary>
    Public Property Title() As String Implements IComPropertyPage.Title

        Get

            Title = m_pageTitle

            Exit Property

        End Get

        Set(ByVal Value As String)


            Exit Property

        End Set

    End Property

    Public ReadOnly Property Width1() As Integer Implements IComPropertyPage.Width

        Get

            Width1 = Me.Width

            Exit Property

        End Get

    End Property

    ''' <summary>
    ''' Reads every setting from the working set into the member fields, fills the form from them
    ''' via PopulateForm, then enables the settings tab by license level. It reads
    ''' m_GeoTextProperties directly, so SetObjects must have supplied a working set first.
    ''' </summary>
    Private Sub SetupForActivation()

        m_bInitializing = True

        'pick out the settings for the GeoText
        m_sDataFrameName = CStr(m_GeoTextProperties.GetProperty("DataFrameName"))
        m_sFeatureLayerName = CStr(m_GeoTextProperties.GetProperty("FeatureLayerName"))
        m_sExpression = CStr(m_GeoTextProperties.GetProperty("Expression"))
        m_bWrapText = CBool(m_GeoTextProperties.GetProperty("WrapText"))
        m_iWrapLength = CShort(m_GeoTextProperties.GetProperty("WrapLength"))
        m_sQueryPointType = CStr(m_GeoTextProperties.GetProperty("QueryPointType"))
        m_dQueryPointX = CDbl(m_GeoTextProperties.GetProperty("QueryPointX"))
        m_dQueryPointY = CDbl(m_GeoTextProperties.GetProperty("QueryPointY"))
        m_iQueryPointFrame = CShort(m_GeoTextProperties.GetProperty("QueryPointFrame"))
        m_bOffsetQueryPoint = CBool(m_GeoTextProperties.GetProperty("OffsetQueryPoint"))
        m_dOffsetX = CDbl(m_GeoTextProperties.GetProperty("OffsetX"))
        m_dOffsetY = CDbl(m_GeoTextProperties.GetProperty("OffsetY"))
        m_bBufferQueryPoint = CBool(m_GeoTextProperties.GetProperty("BufferQueryPoint"))
        m_dBufferDistance = CDbl(m_GeoTextProperties.GetProperty("BufferDistance"))
        m_bVisibleOnly = CBool(m_GeoTextProperties.GetProperty("VisibleOnly"))
        m_bExtractSingle = CBool(m_GeoTextProperties.GetProperty("ExtractSingle"))
        m_bDelimeterNewLine = CBool(m_GeoTextProperties.GetProperty("DelimeterNewLine"))
        m_sDelimeter = CStr(m_GeoTextProperties.GetProperty("Delimeter"))
        m_bSubstituteNoFeature = CBool(m_GeoTextProperties.GetProperty("SubstituteNoFeature"))
        m_sSubstituteText = CStr(m_GeoTextProperties.GetProperty("SubstituteText"))
        Dim iVersion As Integer = CInt(m_GeoTextProperties.GetProperty("Version"))

        'get some other bookkeeping info
        m_bValidDataFrame = False
        ' The validity flags start False and are set again by PopulateForm only when the stored
        ' frame and layer names are found on the current layout.
        m_bValidLayer = False
        m_bValidExpression = False

        PopulateForm()

        'This code is used to disable the tab control is using ArcView or ArcEditor 
        Dim bArcInfoLicence As Boolean = False
        Dim eLicenseLevel As FENDEVEXExceptionHandler.esriLicenseTypes
        eLicenseLevel = Common_Functions.LicenseLevel(bArcInfoLicence)

        ' Below the ArcInfo license level the whole tab control is disabled, so the values are
        ' shown but cannot be edited; the test relies on the numeric order of the license
        ' enumeration.
        If eLicenseLevel < FENDEVEXExceptionHandler.esriLicenseTypes.ESRIArcInfoLicense Then
            Me.SSTabGeoTextProperties.Enabled = False
        Else
            Me.SSTabGeoTextProperties.Enabled = True
        End If
        Me.Refresh()

        ' Cleared only after all controls hold their loaded values, so from here on each control
        ' change counts as an edit.
        m_bInitializing = False


    End Sub

    ''' <summary>
    ''' Rebuilds every list from the live document and then selects the entries matching the loaded
    ''' settings. The data frame and feature layer combos start with &lt;None&gt; at index 0, so a
    ''' stored name that is no longer present leaves &lt;None&gt; shown and its validity flag False.
    ''' </summary>
    Private Sub PopulateForm()

        'initalize the options in the  combo boxes
        Dim oApp As Object
        ' AppRef gives the running ArcMap application, from which the current map document and its
        ' page layout are read.
        oApp = CreateObject("esriFramework.AppRef")
        Dim pApp As IApplication = CType(oApp, IApplication)
        Dim pMxDoc As IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)

        Dim pPageLayout As IPageLayout = pMxDoc.PageLayout

        Me.cmbDataFrame.Items.Clear()
        Me.cmbDataFrame.Items.Add("<None>")

        Me.cmbFeatureLayer.Items.Clear()
        Me.cmbFeatureLayer.Items.Add("<None>")

        Me.cmbDataFrame.SelectedIndex = 0
        Me.cmbFeatureLayer.SelectedIndex = 0

        Dim sFeatureLayer As String

        Me.cmbQueryFramePosition.Items.Clear()
        ' Order matters: QueryPointFrame is stored as the index into this list, e.g. 4 selects
        ' Center and 8 Bottom Right.
        Me.cmbQueryFramePosition.Items.Add("Top Left")
        Me.cmbQueryFramePosition.Items.Add("Top Center")
        Me.cmbQueryFramePosition.Items.Add("Top Right")
        Me.cmbQueryFramePosition.Items.Add("Center Left")
        Me.cmbQueryFramePosition.Items.Add("Center")
        Me.cmbQueryFramePosition.Items.Add("Center Right")
        Me.cmbQueryFramePosition.Items.Add("Bottom Left")
        Me.cmbQueryFramePosition.Items.Add("Bottom Center")
        Me.cmbQueryFramePosition.Items.Add("Bottom Right")

        ' Fresh collections on each load, so frames and layers from an earlier activation are not
        ' carried over.
        Me.m_pDataFrames = New Collection
        Me.m_pFeatureLayers = New Collection

        'get a collection of the data frames on the layout
        GetDataFrames(pPageLayout)

        Dim bFoundDataFrame As Boolean = False
        Dim i As Integer
        Dim lMapFrameIndex As Integer
        Dim pMapFrame As ESRI.ArcGIS.Carto.IMapFrame
        Dim pElement As ESRI.ArcGIS.Carto.IElement
        Dim pElementProps As IElementProperties
        Dim sElementName As String

        ' Every frame's name is listed; when several frames share the stored name, the last match
        ' is the one selected and used. Example: with frames A, B, C and stored name B, the match
        ' comes at i = 2, so combo index 2 (after <None> at 0 and A at 1) is selected.
        For i = 1 To Me.m_pDataFrames.Count

            pMapFrame = CType(Me.m_pDataFrames.Item(i), ESRI.ArcGIS.Carto.IMapFrame)
            pElement = CType(pMapFrame, IElement)
            pElementProps = CType(pElement, IElementProperties)
            sElementName = pElementProps.Name

            If sElementName = m_sDataFrameName Then

                m_pDataFrame = pMapFrame
                bFoundDataFrame = True
                lMapFrameIndex = i

            End If
            Me.cmbDataFrame.Items.Add(sElementName)

        Next i

        If bFoundDataFrame Then

            Me.cmbDataFrame.SelectedIndex = lMapFrameIndex
            Me.m_bValidDataFrame = True

            ' Buffer distances are in the data frame's map units, so this label follows the
            ' selected frame.
            Me.lblBufferDistance.Text = "(" & General_Functions.GetUnitsDescription(Me.m_pDataFrame.Map.MapUnits) & ")"


            'get a collection of the feature layers in the data frame
            Dim j As Integer
            ' Top-level feature layers are added directly, composite layers are walked
            ' recursively, and anything else goes through AddLayerToLists, which drops it unless
            ' it is a feature layer.
            For j = 0 To Me.m_pDataFrame.Map.LayerCount - 1

                'find out if the layer is a feature layer, if so, add it to the collection
                If TypeOf Me.m_pDataFrame.Map.Layer(j) Is ESRI.ArcGIS.Carto.IFeatureLayer Then

                    AddLayerToLists(Me.m_pDataFrame.Map.Layer(j))

                ElseIf TypeOf Me.m_pDataFrame.Map.Layer(j) Is ESRI.ArcGIS.Carto.ICompositeLayer Then

                    GetCompositeLayerLayers(CType(Me.m_pDataFrame.Map.Layer(j), ESRI.ArcGIS.Carto.ICompositeLayer))

                Else

                    AddLayerToLists(Me.m_pDataFrame.Map.Layer(j))

                End If

            Next j

        End If

        'show the feature layer that was selected

        Dim bFoundFeatureLayer As Boolean = False
        ' Layers are matched by name only. A stored name of "<None>" also matches item 0, so
        ' bFoundFeatureLayer is then True as well.
        For i = 0 To Me.cmbFeatureLayer.Items.Count - 1
            sFeatureLayer = Me.cmbFeatureLayer.Items.Item(i).ToString
            If sFeatureLayer = m_sFeatureLayerName Then

                bFoundFeatureLayer = True
                Me.cmbFeatureLayer.Text = sFeatureLayer

                ' Layer names other than <None> enter the combo only when the stored data frame
                ' was found, so m_pDataFrame is set whenever this lookup runs.
                If Not sFeatureLayer = "<None>" Then

                    'this is where you  should set the feature layer object
                    Me.m_pFeatureLayer = General_Functions.FindFeatureLayer(m_sFeatureLayerName, Me.m_pDataFrame.Map)

                End If
            End If
        Next i

        Me.m_bValidLayer = bFoundFeatureLayer

        ' With no data frames on the layout only <None> is listed and the combo is disabled.
        If Me.cmbDataFrame.Items.Count <= 1 Then

            Me.cmbDataFrame.Enabled = False

        Else

            Me.cmbDataFrame.Enabled = True

        End If
        Me.txtExpression.Text = m_sExpression
        ' The expression builder needs a layer's table, so its button is enabled only when a
        ' feature layer object was resolved.
        Me.cmdExpression.Enabled = Not Me.m_pFeatureLayer Is Nothing

        If Me.m_bWrapText Then
            Me.chkWrapText.CheckState = CheckState.Checked
        Else
            Me.chkWrapText.CheckState = CheckState.Unchecked
        End If
        Me.txtWrapLength.Text = CStr(Me.m_iWrapLength)

        ' A stored QueryPointType other than Label, Fixed or Frame leaves all three options
        ' unchecked.
        Me.OptQueryLabelPoint.Checked = (Me.m_sQueryPointType = "Label")
        Me.OptQueryFixedPoint.Checked = (Me.m_sQueryPointType = "Fixed")
        Me.OptQueryMapFrame.Checked = (Me.m_sQueryPointType = "Frame")

        ' The stored index must lie within 0 to 8, or be -1 for no selection; any other value
        ' makes the assignment throw.
        Me.cmbQueryFramePosition.SelectedIndex = Me.m_iQueryPointFrame
        Me.txtQueryX.Text = CStr(m_dQueryPointX)
        Me.txtQueryY.Text = CStr(m_dQueryPointY)

        If Me.m_bOffsetQueryPoint Then
            Me.chkOffset.CheckState = CheckState.Checked
        Else
            Me.chkOffset.CheckState = CheckState.Unchecked
        End If
        Me.txtOffsetX.Text = CStr(Me.m_dOffsetX)
        Me.txtOffsetY.Text = CStr(Me.m_dOffsetY)

        If Me.m_bBufferQueryPoint Then
            Me.chkBuffer.CheckState = CheckState.Checked
        Else
            Me.chkBuffer.CheckState = CheckState.Unchecked
        End If
        Me.txtBufferDistance.Text = CStr(Me.m_dBufferDistance)

        If Me.m_bVisibleOnly Then
            Me.chkVisibleOnly.CheckState = CheckState.Checked
        Else
            Me.chkVisibleOnly.CheckState = CheckState.Unchecked
        End If

        If Me.m_bSubstituteNoFeature Then
            Me.chkNoFeatureFound.CheckState = CheckState.Checked
        Else
            Me.chkNoFeatureFound.CheckState = CheckState.Unchecked
        End If
        Me.txtNoFeatureFound.Text = m_sSubstituteText

        ' Each option pair is set from a single Boolean, so exactly one of the two is checked.
        Me.optExtractOne.Checked = Me.m_bExtractSingle
        Me.optExtractAll.Checked = (Not Me.m_bExtractSingle)


        Me.optCombineNewLine.Checked = Me.m_bDelimeterNewLine
        Me.optCombineChar.Checked = (Not Me.m_bDelimeterNewLine)
        Me.txtDelimeter.Text = Me.m_sDelimeter

        Dim pPage As ESRI.ArcGIS.Carto.IPage
        pPage = pMxDoc.PageLayout.Page

        ' Query point and offset coordinates are labelled in page units, unlike the buffer
        ' distance, which uses map units.
        Me.lblQueryPointX.Text = "(" & General_Functions.GetUnitsDescription(pPage.Units) & ")"
        Me.lblOffsetPointX.Text = "(" & General_Functions.GetUnitsDescription(pPage.Units) & ")"

    End Sub

    ''' <summary>
    ''' Collects map frames from the page layout's top-level graphics: frames themselves, frames
    ''' inside elements that enumerate other elements, and frames that are direct members of group
    ''' elements. Nesting is followed one level only, so a frame inside a group within a group is
    ''' not collected. Frames are appended to m_pDataFrames in the order met, which fixes their
    ''' order in the data frame combo.
    ''' </summary>
    Private Sub GetDataFrames(ByRef PageLayout As IPageLayout)

        Dim lGroupIndex As Integer
        Dim pElement As IElement
        Dim pInnerElement As IElement
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pEnumElement As IEnumElement
        Dim pMapFrame As IMapFrame
        Dim pGroupElement As IGroupElement
        Dim pGroupElementElement As IElement

        pGraphicsContainer = CType(PageLayout, IGraphicsContainer)
        pGraphicsContainer.Reset()
        pElement = pGraphicsContainer.Next

        Do Until pElement Is Nothing

            If TypeOf pElement Is IMapFrame Then

                pMapFrame = CType(pElement, IMapFrame)
                Me.m_pDataFrames.Add(pMapFrame)

            ElseIf TypeOf pElement Is IEnumElement Then

                ' Because this test comes before the group test, an element that is both an
                ' element enumeration and a group is walked only through its enumeration.
                pEnumElement = CType(pElement, IEnumElement)
                pEnumElement.Reset()

                pInnerElement = pEnumElement.Next
                Do While Not pInnerElement Is Nothing

                    If TypeOf pInnerElement Is IMapFrame Then
                        pMapFrame = CType(pInnerElement, IMapFrame)
                        Me.m_pDataFrames.Add(pMapFrame)
                    End If

                    pInnerElement = pEnumElement.Next

                Loop

            ElseIf TypeOf pElement Is IGroupElement Then

                pGroupElement = CType(pElement, IGroupElement)

                For lGroupIndex = 0 To pGroupElement.ElementCount - 1

                    pGroupElementElement = pGroupElement.Element(lGroupIndex)
                    If TypeOf pGroupElementElement Is IMapFrame Then

                        pMapFrame = CType(pGroupElementElement, IMapFrame)
                        Me.m_pDataFrames.Add(pMapFrame)

                    End If

                Next lGroupIndex

            End If

            pElement = pGraphicsContainer.Next()

        Loop


    End Sub

    ''' <summary>
    ''' Adds a valid feature layer's name to cmbFeatureLayer and the layer itself to
    ''' m_pFeatureLayers together, keeping the two in step; invalid layers and layers of any other
    ''' kind are ignored.
    ''' </summary>
    Private Sub AddLayerToLists(ByRef pLayer As ILayer)

        'make sure the layer is valid - otherwise, exit
        If pLayer.Valid = False Then Exit Sub

        If TypeOf pLayer Is IFeatureLayer Then

            Me.cmbFeatureLayer.Items.Add(pLayer.Name)
            Me.m_pFeatureLayers.Add(pLayer)

        End If

    End Sub

    ''' <summary>
    ''' Walks a composite layer depth first, recursing into nested composites and skipping invalid
    ''' members, so feature layers at any depth are listed in index order.
    ''' </summary>
    Private Sub GetCompositeLayerLayers(ByRef pCompLayer As ICompositeLayer)

        Dim i As Integer

        For i = 0 To pCompLayer.Count - 1

            If pCompLayer.Layer(i).Valid Then

                If TypeOf pCompLayer.Layer(i) Is ICompositeLayer Then

                    GetCompositeLayerLayers(CType(pCompLayer.Layer(i), ICompositeLayer))

                Else

                    AddLayerToLists(pCompLayer.Layer(i))

                End If

            End If

        Next i

    End Sub

    ''' <summary>
    ''' Writes the state of every control into the working property set and marks the page dirty;
    ''' the control change handlers call it. Data frame and layer names come from the member fields
    ''' the combo handlers maintain, not from the combos, and numeric text that fails IsNumeric is
    ''' stored as 0.
    ''' </summary>
    Private Sub UpdateProperties()

        If m_bInitializing Then Exit Sub

        'write the text element's geo text properties (; Note that the point is not modified
        'if no data frame or layer is set, disable Expression builder button
        If (Me.m_sDataFrameName = "<None>") Then

            Me.cmdExpression.Enabled = False

        ElseIf (Me.m_sFeatureLayerName = "<None>") Then

            Me.cmdExpression.Enabled = False

        Else

            Me.cmdExpression.Enabled = True

        End If

        ' Names are written as held, so a frame or layer that is no longer present keeps its name
        ' here while CanDrawText below turns False.
        Me.m_GeoTextProperties.SetProperty("DataFrameName", m_sDataFrameName)
        Me.m_GeoTextProperties.SetProperty("FeatureLayerName", m_sFeatureLayerName)
        Me.m_GeoTextProperties.SetProperty("Expression", Me.txtExpression.Text)

        If Me.chkWrapText.CheckState = CheckState.Checked Then
            Me.m_GeoTextProperties.SetProperty("WrapText", True)
        Else
            Me.m_GeoTextProperties.SetProperty("WrapText", False)
        End If

        ' WrapLength keeps only the whole part of a positive number: 12.7 becomes 12, while 0.5,
        ' -3 or non-numeric text becomes 0. The key press filter stops most non-digits being
        ' typed, but pasted text does not pass through KeyPress and reaches only this check.
        If IsNumeric(Me.txtWrapLength.Text) Then
            'disallow negative wrap length
            If Int(Val(Me.txtWrapLength.Text)) > 0 Then
                Me.m_GeoTextProperties.SetProperty("WrapLength", Int(Val(Me.txtWrapLength.Text)))
            Else
                Me.m_GeoTextProperties.SetProperty("WrapLength", 0)
            End If
        Else
            Me.m_GeoTextProperties.SetProperty("WrapLength", 0)
        End If

        ' If no query option is checked, the type loaded or last chosen is kept and written again.
        If Me.OptQueryLabelPoint.Checked Then
            Me.m_sQueryPointType = "Label"
        ElseIf Me.OptQueryMapFrame.Checked Then
            Me.m_sQueryPointType = "Frame"
        ElseIf Me.OptQueryFixedPoint.Checked Then
            Me.m_sQueryPointType = "Fixed"
        End If
        Me.m_GeoTextProperties.SetProperty("QueryPointType", Me.m_sQueryPointType)
        If IsNumeric(Me.txtQueryX.Text) Then
            Me.m_GeoTextProperties.SetProperty("QueryPointX", CDbl(Val(Me.txtQueryX.Text)))
        Else
            Me.m_GeoTextProperties.SetProperty("QueryPointX", 0)
        End If

        If IsNumeric(Me.txtQueryY.Text) Then
            Me.m_GeoTextProperties.SetProperty("QueryPointY", CDbl(Val(Me.txtQueryY.Text)))
        Else
            Me.m_GeoTextProperties.SetProperty("QueryPointY", 0)
        End If

        ' Stores the position list index, which is -1 when nothing is selected.
        Me.m_GeoTextProperties.SetProperty("QueryPointFrame", Me.cmbQueryFramePosition.SelectedIndex)

        If Me.chkOffset.CheckState = CheckState.Checked Then
            Me.m_GeoTextProperties.SetProperty("OffsetQueryPoint", True)
        Else
            Me.m_GeoTextProperties.SetProperty("OffsetQueryPoint", False)
        End If
        If IsNumeric(Me.txtOffsetX.Text) Then
            Me.m_GeoTextProperties.SetProperty("OffsetX", CDbl(Val(Me.txtOffsetX.Text)))
        Else
            Me.m_GeoTextProperties.SetProperty("OffsetX", 0)
        End If

        If IsNumeric(Me.txtOffsetY.Text) Then
            Me.m_GeoTextProperties.SetProperty("OffsetY", Val(Me.txtOffsetY.Text))
        Else
            Me.m_GeoTextProperties.SetProperty("OffsetY", 0)
        End If

        If chkBuffer.CheckState = System.Windows.Forms.CheckState.Checked Then
            Me.m_GeoTextProperties.SetProperty("BufferQueryPoint", True)
        Else
            Me.m_GeoTextProperties.SetProperty("BufferQueryPoint", False)
        End If

        If IsNumeric(Me.txtBufferDistance.Text) Then
            Me.m_GeoTextProperties.SetProperty("BufferDistance", CDbl(Val(Me.txtBufferDistance.Text)))
        Else
            Me.m_GeoTextProperties.SetProperty("BufferDistance", 0)
        End If

        If Me.chkVisibleOnly.CheckState = CheckState.Checked Then
            Me.m_GeoTextProperties.SetProperty("VisibleOnly", True)
        Else
            Me.m_GeoTextProperties.SetProperty("VisibleOnly", False)
        End If

        If Me.optExtractOne.Checked Then
            Me.m_GeoTextProperties.SetProperty("ExtractSingle", True)
        Else
            Me.m_GeoTextProperties.SetProperty("ExtractSingle", False)
        End If


        If Me.optCombineNewLine.Checked Then
            Me.m_GeoTextProperties.SetProperty("DelimeterNewLine", True)
        Else
            Me.m_GeoTextProperties.SetProperty("DelimeterNewLine", False)
        End If
        Me.m_GeoTextProperties.SetProperty("Delimeter", Me.txtDelimeter.Text)

        If Me.chkNoFeatureFound.CheckState = CheckState.Checked Then
            Me.m_GeoTextProperties.SetProperty("SubstituteNoFeature", True)
        Else
            Me.m_GeoTextProperties.SetProperty("SubstituteNoFeature", False)
        End If
        Me.m_GeoTextProperties.SetProperty("SubstituteText", Me.txtNoFeatureFound.Text)

        'just check the data frame and the layer names for now
        If Me.m_bValidLayer And Me.m_bValidDataFrame Then
            Me.m_bCanDrawText = True
        Else
            Me.m_bCanDrawText = False
        End If
        Me.m_GeoTextProperties.SetProperty("CanDrawText", Me.m_bCanDrawText)
        'update the properties version
        Me.m_GeoTextProperties.SetProperty("Version", 1)

        ' The flag is set directly and PageChanged is called on every update, not only when the
        ' flag first turns True as it would be through SetPageDirty.
        Me.m_dirtyFlag = True
        If Not m_pageSite Is Nothing Then

            m_pageSite.PageChanged()

        End If

    End Sub

    ''' <summary>
    ''' Opens the expression builder on the current layer's attribute table, offering the $$ tokens
    ''' below alongside the real fields, and puts a non-empty result into the expression box, whose
    ''' TextChanged handler then stores it.
    ''' </summary>
    Private Sub cmdExpression_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExpression.Click

        Dim sExpression As String
        Dim pDataFrame As ESRI.ArcGIS.Carto.IMapFrame
        Dim pDisplayTable As ESRI.ArcGIS.Carto.IDisplayTable
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim pFieldNames As Collection
        Dim pExpressionConstants As Collection
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass

        m_pExpressionBuilder = New FENDEVEXExpressions.FENDEVEXExpressionEvaluator

        Dim oApp As Object
        oApp = CreateObject("esriFramework.AppRef")
        Dim pApp As IApplication = CType(oApp, IApplication)

        pFieldNames = New Collection
        pExpressionConstants = New Collection

        'add the table constants
        pFieldNames.Add("$$MAPX")
        ' Each token is also the key in pExpressionConstants under which its description is
        ' stored, so the two collections must be extended together.
        pFieldNames.Add("$$MAPY")
        pFieldNames.Add("$$DATE")
        pFieldNames.Add("$$DATE_SHORT")
        pFieldNames.Add("$$DATE_MEDIUM")
        pFieldNames.Add("$$DATE_LONG")
        pFieldNames.Add("$$TIME_SHORT")
        pFieldNames.Add("$$TIME_MEDIUM")
        pFieldNames.Add("$$TIME_LONG")
        pFieldNames.Add("$$FRAME_NAME")

        'add the explanations for the table constants
        pExpressionConstants.Add("Geo-Text query point's X Coordiante", "$$MAPX")
        pExpressionConstants.Add("Geo-Text query point's Y Coordiante", "$$MAPY")
        pExpressionConstants.Add("Today's Date", "$$DATE")
        pExpressionConstants.Add("Today's Date - Short Format", "$$DATE_SHORT")
        pExpressionConstants.Add("Today's Date - Medium Format", "$$DATE_MEDIUM")
        pExpressionConstants.Add("Today's Date - Long Format", "$$DATE_LONG")
        pExpressionConstants.Add("Current Time - Short Format", "$$TIME_SHORT")
        pExpressionConstants.Add("Current Time - Medium Format", "$$TIME_MEDIUM")
        pExpressionConstants.Add("Current Time - Long Format", "$$TIME_LONG")
        pExpressionConstants.Add("Name of map series data frame", "$$FRAME_NAME")

        pFieldNames.Add("$$PROJECT_NAME")
        pFieldNames.Add("$$PROJECT_FULLNAME")
        pFieldNames.Add("$$PROJECT_PATH")
        pFieldNames.Add("$$PROJECT_DRIVE")
        pExpressionConstants.Add("Name of current project (MXD)", "$$PROJECT_NAME")
        pExpressionConstants.Add("Name of current project (MXD) with file path", "$$PROJECT_FULLNAME")
        pExpressionConstants.Add("File path where current project (MXD) is stored", "$$PROJECT_PATH")
        pExpressionConstants.Add("Drive letter where current project (MXD) is stored", "$$PROJECT_DRIVE")

        Dim pMxDoc As IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        ' The frame is looked up by its stored name only to confirm it is still on the layout; the
        ' table itself comes from m_pFeatureLayer.
        pDataFrame = General_Functions.FindDataFrame(pMxDoc, m_sDataFrameName)

        If pDataFrame Is Nothing Then

            ' Err.Raise throws a run-time error to the caller, so the Exit Sub after it is not
            ' reached.
            Err.Raise(vbObjectError + 513, "GeoTextProperties.Expression", "Parent Map Frame no longer exists in Layout.")
            Exit Sub

        End If

        pFeatureClass = m_pFeatureLayer.FeatureClass
        pDisplayTable = CType(Me.m_pFeatureLayer, ESRI.ArcGIS.Carto.IDisplayTable)
        ' The display table includes any fields joined to the layer, not only those of the feature
        ' class.
        pTable = pDisplayTable.DisplayTable
        sExpression = m_pExpressionBuilder.EditExpression(pTable, Me.txtExpression.Text, pFieldNames, pExpressionConstants)

        ' An empty result leaves the existing expression untouched.
        If Not sExpression = "" Then
            Me.txtExpression.Text = sExpression
        End If


    End Sub
    Private Sub txtExpression_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtExpression.MouseClick
        ' Clicking the expression box opens the builder too, but only when the button is enabled.
        If Me.cmdExpression.Enabled Then Me.cmdExpression_Click(cmdExpression, New System.EventArgs())

    End Sub

    ''' <summary>
    ''' Like the other text and check handlers below, it does nothing while the form is being loaded
    ''' and otherwise rewrites the whole property set.
    ''' </summary>
    Private Sub txtExpression_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtExpression.TextChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub


    Private Sub txtWrapLength_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWrapLength.TextChanged

        If (m_bInitializing) Then Exit Sub

        UpdateProperties()

    End Sub

    ''' <summary>
    ''' Lets through only the digits 0 to 9 (character codes 48 to 57) and Backspace; any other key
    ''' is turned into character 0 and marked handled, so typing a or - in the wrap length box
    ''' inserts nothing.
    ''' </summary>
    Private Sub txtWrapLength_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtWrapLength.KeyPress

        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If (KeyAscii < 48 Or KeyAscii > 57) And Chr(KeyAscii) <> vbBack Then
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Switching data frames rebuilds the layer list for the new frame and clears the expression,
    ''' then tries to reselect the previously chosen layer by name. Combo index i maps to
    ''' m_pDataFrames item i because &lt;None&gt; sits at index 0, e.g. the second frame listed is
    ''' at index 2 and is collection item 2.
    ''' </summary>
    Private Sub cmbDataFrame_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDataFrame.SelectedIndexChanged
        'update the feature layers in the combo box

        If m_bInitializing Then Exit Sub

        Dim i As Integer
        ' Kept before the layer list is reset, whose change handler sets the name to "<None>".
        Dim sPreviousLayerName As String = m_sFeatureLayerName

        'reset the combo box
        Me.cmbFeatureLayer.Items.Clear()
        ' Resetting the layer combo fires its own handler, and clearing the expression fires
        ' TextChanged, so UpdateProperties can run before the new frame name is stored; the final
        ' call at the end rewrites everything.
        Me.cmbFeatureLayer.Items.Add("<None>")
        Me.cmbFeatureLayer.Text = "<None>"

        Me.txtExpression.Text = ""
        Me.m_sDataFrameName = Me.cmbDataFrame.Text

        If Not m_sDataFrameName = "<None>" Then

            'get the map frame and map layers
            Me.m_bValidDataFrame = True
            ' Only the layer list is renewed; m_pDataFrames was built during activation and is not
            ' rescanned here, so frames added to the layout since then are not offered.
            Me.m_pFeatureLayers = New Collection
            Me.m_pDataFrame = CType(m_pDataFrames.Item(Me.cmbDataFrame.SelectedIndex), IMapFrame)
            Me.lblBufferDistance.Text = "(" & General_Functions.GetUnitsDescription(Me.m_pDataFrame.Map.MapUnits) & ")"

            'get a collection of the feature layers in the data frame
            Dim j As Integer
            For j = 0 To Me.m_pDataFrame.Map.LayerCount - 1

                'find out if the layer is a feature layer, if so, add it to the collection
                If TypeOf Me.m_pDataFrame.Map.Layer(j) Is IFeatureLayer Then

                    AddLayerToLists(Me.m_pDataFrame.Map.Layer(j))

                ElseIf TypeOf Me.m_pDataFrame.Map.Layer(j) Is ICompositeLayer Then

                    GetCompositeLayerLayers(CType(Me.m_pDataFrame.Map.Layer(j), ICompositeLayer))
                Else

                    AddLayerToLists(Me.m_pDataFrame.Map.Layer(j))

                End If

            Next j

            'find the datalayer name
            Dim bFoundFeatureLayer As Boolean = False
            ' With several layers of the same name, the last one listed is selected; m_bValidLayer
            ' ends False when the previous layer is absent from the new frame or no layer had been
            ' chosen.
            If (Not sPreviousLayerName = "<None>") Then
                For i = 0 To Me.cmbFeatureLayer.Items.Count - 1
                    Dim sLayer As String = Me.cmbFeatureLayer.Items.Item(i).ToString
                    If sLayer = sPreviousLayerName Then
                        bFoundFeatureLayer = True
                        Me.cmbFeatureLayer.Text = sLayer
                    End If
                Next i
                Me.m_bValidLayer = bFoundFeatureLayer
            Else
                Me.m_bValidLayer = False
            End If

        Else

            ' With <None> as frame no layers can be chosen, and the buffer label shows no units.
            Me.m_bValidDataFrame = False
            Me.lblBufferDistance.Text = "(Unknown)"

        End If

        UpdateProperties()

    End Sub

    ''' <summary>
    ''' Stores the chosen layer name and resolves the layer object by name in the current frame;
    ''' entries other than &lt;None&gt; exist only after a frame was loaded, so m_pDataFrame is set
    ''' whenever FindFeatureLayer is called here.
    ''' </summary>
    Private Sub cmbFeatureLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFeatureLayer.SelectedIndexChanged

        If m_bInitializing Then Exit Sub

        Me.m_sFeatureLayerName = Me.cmbFeatureLayer.Text
        If Me.cmbFeatureLayer.Text <> "<None>" Then

            'we have to find the pFeatureLayerobject
            Me.m_bValidLayer = True

            Me.m_sFeatureLayerName = Me.cmbFeatureLayer.Text
            Me.m_pFeatureLayer = General_Functions.FindFeatureLayer(m_sFeatureLayerName, Me.m_pDataFrame.Map)

        Else
            Me.m_bValidLayer = False

        End If

        UpdateProperties()

    End Sub

    Private Sub chkWrapText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWrapText.CheckedChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub

    ''' <summary>
    ''' Radio buttons raise CheckedChanged both on the option being cleared and on the one being
    ''' set; acting only when sender is checked makes one selection change run UpdateProperties
    ''' once. sender is read late-bound as an Object.
    ''' </summary>
    Private Sub OptQueryLabelPoint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptQueryLabelPoint.CheckedChanged

        If sender.Checked Then
            If m_bInitializing Then Exit Sub
            UpdateProperties()
        End If

    End Sub

    Private Sub OptQueryFixedPoint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptQueryFixedPoint.CheckedChanged

        If sender.Checked Then
            If m_bInitializing Then Exit Sub
            UpdateProperties()
        End If

    End Sub

    Private Sub OptQueryMapFrame_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptQueryMapFrame.CheckedChanged

        If sender.Checked Then
            If m_bInitializing Then Exit Sub
            UpdateProperties()
        End If

    End Sub


    Private Sub chkOffset_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOffset.CheckedChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub

    Private Sub txtQueryX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQueryX.TextChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub

    Private Sub txtQueryY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQueryY.TextChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub

    Private Sub txtOffsetX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOffsetX.TextChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub

    Private Sub txtOffsetY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOffsetY.TextChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub


    Private Sub cmbQueryFramePosition_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbQueryFramePosition.SelectedIndexChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub

    Private Sub chkVisibleOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisibleOnly.CheckedChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub

    Private Sub chkNoFeatureFound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNoFeatureFound.CheckedChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub


    Private Sub txtNoFeatureFound_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNoFeatureFound.TextChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub

    Private Sub txtDelimeter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelimeter.TextChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub

    ''' <summary>
    ''' Same pattern as the query point options: only the newly checked option of the pair triggers
    ''' an update.
    ''' </summary>
    Private Sub optExtractOne_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optExtractOne.CheckedChanged
        If sender.Checked Then
            If m_bInitializing Then Exit Sub
            UpdateProperties()
        End If
    End Sub

    Private Sub optExtractAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optExtractAll.CheckedChanged
        If sender.Checked Then
            If m_bInitializing Then Exit Sub
            UpdateProperties()
        End If
    End Sub

    ''' <summary>
    ''' The delimiter option pair follows the same rule, so switching between new line and character
    ''' combining writes the property set once.
    ''' </summary>
    Private Sub optCombineNewLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCombineNewLine.CheckedChanged
        If sender.Checked Then
            If m_bInitializing Then Exit Sub
            UpdateProperties()
        End If
    End Sub

    Private Sub optCombineChar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCombineChar.CheckedChanged
        If sender.Checked Then
            If m_bInitializing Then Exit Sub
            UpdateProperties()
        End If
    End Sub

    Private Sub chkBuffer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBuffer.CheckedChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub

    ''' <summary>
    ''' The distance typed here is stored as is, in the map units shown by lblBufferDistance for the
    ''' selected frame.
    ''' </summary>
    Private Sub txtBufferDistance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBufferDistance.TextChanged

        If m_bInitializing Then Exit Sub

        UpdateProperties()

    End Sub

End Class
