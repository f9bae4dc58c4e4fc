' Stand-in for the GIS host's Framework library, which is not to be had here: the running
' application (AppRef) and the property page interfaces, with only what SybeRa calls.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework

    Public Interface IApplication
        ReadOnly Property Document As IMxDocument
        ReadOnly Property Templates As ITemplates
    End Interface

    Public Interface ITemplates
        ReadOnly Property Count As Integer
        ReadOnly Property Item(index As Integer) As String
    End Interface

    ''' <summary>
    ''' Every instance answers with the one running application. The host (the example or a test)
    ''' sets its document and its template paths, the document's own path last.
    ''' </summary>
    <ProgId("esriFramework.AppRef")>
    Public Class AppRef
        Implements IApplication

        Public Shared Property RunningDocument As IMxDocument
        Public Shared ReadOnly RunningTemplates As New Templates

        Public ReadOnly Property Document As IMxDocument Implements IApplication.Document
            Get
                Return RunningDocument
            End Get
        End Property

        Public ReadOnly Property Templates As ITemplates Implements IApplication.Templates
            Get
                Return RunningTemplates
            End Get
        End Property
    End Class

    Public Class Templates
        Inherits List(Of String)
        Implements ITemplates

        Private ReadOnly Property TemplateCount As Integer Implements ITemplates.Count
            Get
                Return Count
            End Get
        End Property

        Private ReadOnly Property TemplatePath(index As Integer) As String Implements ITemplates.Item
            Get
                Return Me(index)
            End Get
        End Property
    End Class

    Public Interface IComPropertyPageSite
        Sub PageChanged()
    End Interface

    Public Interface IComPropertyPage
        Property Priority As Integer
        Property Title As String
        ReadOnly Property Height As Integer
        ReadOnly Property Width As Integer
        ReadOnly Property HelpFile As String
        ReadOnly Property HelpContextID(controlID As Integer) As Integer
        ReadOnly Property IsPageDirty As Boolean
        WriteOnly Property PageSite As IComPropertyPageSite
        Function Activate() As Integer
        Function Applies(objects As ISet) As Boolean
        Sub SetObjects(objects As ISet)
        Sub Show()
        Sub Hide()
        Sub Apply()
        Sub Cancel()
        Sub Deactivate()
    End Interface

End Namespace
