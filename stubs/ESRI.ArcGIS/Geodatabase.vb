' Stand-in for the GIS host's Geodatabase library, which is not to be had here: tables, feature
' classes, selection sets, joins and spatial queries, held in memory, with only what SybeRa calls.
' Where clauses are read by System.Data's row filter; spatial tests go to NetTopologySuite.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Enum esriSpatialRelEnum
        esriSpatialRelIntersects = 1
    End Enum

    Public Interface IQueryFilter
        Property WhereClause As String
    End Interface

    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry As IGeometry
        Property GeometryField As String
        Property SpatialRel As esriSpatialRelEnum
    End Interface

    Public Class SpatialFilter
        Implements ISpatialFilter

        Public Property WhereClause As String Implements IQueryFilter.WhereClause
        Public Property Geometry As IGeometry Implements ISpatialFilter.Geometry
        Public Property GeometryField As String Implements ISpatialFilter.GeometryField
        Public Property SpatialRel As esriSpatialRelEnum Implements ISpatialFilter.SpatialRel
    End Class

    Public Interface IField
        ReadOnly Property Name As String
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(index As Integer) As IField
    End Interface

    Public Interface IFields2
        Inherits IFields
    End Interface

    Public Interface IRow
        ReadOnly Property OID As Integer
        ReadOnly Property Value(index As Integer) As Object
    End Interface

    Public Interface IFeature
        Inherits IRow
        ReadOnly Property Shape As IGeometry
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
    End Interface

    Public Interface ITable
        ReadOnly Property Fields As IFields
        Function GetRow(oid As Integer) As IRow
    End Interface

    Public Interface IFeatureClass
        ReadOnly Property ShapeFieldName As String
        Function Search(filter As IQueryFilter, recycling As Boolean) As IFeatureCursor
    End Interface

    Public Interface ISelectionSet
        Sub Search(filter As IQueryFilter, recycling As Boolean, ByRef cursor As IFeatureCursor)
    End Interface

    Public Interface IRelQueryTable
    End Interface

    Public Interface IGeoDataset
    End Interface

    Public Class Field
        Implements IField

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String Implements IField.Name
    End Class

    Public Class Fields
        Inherits List(Of IField)
        Implements IFields2

        Private ReadOnly Property FieldCount As Integer Implements IFields.FieldCount
            Get
                Return Count
            End Get
        End Property

        Private ReadOnly Property FieldAt(index As Integer) As IField Implements IFields.Field
            Get
                Return Me(index)
            End Get
        End Property
    End Class

    ''' <summary>A row of a table; its first column is the object id.</summary>
    Public Class Row
        Implements IRow

        Friend ReadOnly Data As DataRow

        Friend Sub New(data As DataRow)
            Me.Data = data
        End Sub

        Public ReadOnly Property OID As Integer Implements IRow.OID
            Get
                Return CInt(Data(0))
            End Get
        End Property

        Public ReadOnly Property Value(index As Integer) As Object Implements IRow.Value
            Get
                Return Data(index)
            End Get
        End Property
    End Class

    Public Class Feature
        Inherits Row
        Implements IFeature

        Friend Sub New(data As DataRow)
            MyBase.New(data)
        End Sub

        Public ReadOnly Property Shape As IGeometry Implements IFeature.Shape
            Get
                Return CType(Data(FeatureClass.ShapeField), IGeometry)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A named table of attribute rows. Its fields are OBJECTID, numbered from 1, then the given
    ''' fields, whose types are those of the first row's values.
    ''' </summary>
    Public Class Table
        Implements ITable

        Friend ReadOnly Data As New DataTable

        Public Sub New(name As String, ParamArray fieldNames() As String)
            Data.TableName = name
            Data.Columns.Add("OBJECTID", GetType(Integer)).AutoIncrementSeed = 1
            Data.Columns("OBJECTID").AutoIncrement = True
            For Each fieldName In fieldNames
                Data.Columns.Add(fieldName, GetType(Object))
            Next
        End Sub

        Public Function AddRow(ParamArray values() As Object) As IRow
            Return Wrap(AddValues(1, values))
        End Function

        Friend Function AddValues(firstField As Integer, values() As Object) As DataRow
            For i = 0 To values.Length - 1
                If Data.Rows.Count = 0 Then Data.Columns(firstField + i).DataType = values(i).GetType()
            Next
            Dim newRow = Data.NewRow()
            For i = 0 To values.Length - 1
                newRow(firstField + i) = values(i)
            Next
            Data.Rows.Add(newRow)
            Return newRow
        End Function

        Friend Overridable Function Wrap(data As DataRow) As IRow
            Return New Row(data)
        End Function

        Public ReadOnly Property Fields As IFields Implements ITable.Fields
            Get
                Dim result As New Fields
                For Each column As DataColumn In Data.Columns
                    result.Add(New Field(column.ColumnName))
                Next
                Return result
            End Get
        End Property

        Friend Function FindRow(oid As Integer) As DataRow
            Return Data.Select("OBJECTID = " & oid).Single()
        End Function

        Public Overridable Function GetRow(oid As Integer) As IRow Implements ITable.GetRow
            Return Wrap(FindRow(oid))
        End Function
    End Class

    ''' <summary>A table whose rows are features; the shape is the field after OBJECTID.</summary>
    Public Class FeatureClass
        Inherits Table
        Implements IFeatureClass

        Friend Const ShapeField As String = "Shape"

        Public Sub New(name As String, ParamArray fieldNames() As String)
            MyBase.New(name, fieldNames)
            Data.Columns.Add(ShapeField, GetType(Object)).SetOrdinal(1)
        End Sub

        Public Function AddFeature(shape As IGeometry, ParamArray values() As Object) As IFeature
            Dim newRow = AddValues(2, values)
            newRow(ShapeField) = shape
            Return CType(Wrap(newRow), IFeature)
        End Function

        Friend Overrides Function Wrap(data As DataRow) As IRow
            Return New Feature(data)
        End Function

        Public ReadOnly Property ShapeFieldName As String Implements IFeatureClass.ShapeFieldName
            Get
                Return ShapeField
            End Get
        End Property

        ''' <summary>The features that pass the where clause and intersect the filter's geometry.</summary>
        Friend Function Find(filter As IQueryFilter) As IEnumerable(Of IFeature)
            Dim spatial = TryCast(filter, ISpatialFilter)
            ' Here filter must not be Nothing, since its WhereClause is read at once, while
            ' ArcObjects accepts a null filter and returns every feature; SpatialRel and
            ' GeometryField are never read either, so any geometry is tested for intersection
            ' against the shape field alone.
            Return Data.Select(filter.WhereClause).Select(Function(found) CType(Wrap(found), IFeature)).
                Where(Function(found) spatial Is Nothing OrElse spatial.Geometry Is Nothing OrElse Intersects(spatial.Geometry, found.Shape))
        End Function

        ''' <summary>
        ''' The recycling flag is ignored, and every feature the cursor returns is a separate object
        ''' over its own row, whereas a recycling cursor in ArcObjects hands back one feature object
        ''' refilled on each call.
        ''' </summary>
        Public Function Search(filter As IQueryFilter, recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return New FeatureCursor(Find(filter))
        End Function
    End Class

    Public Class FeatureCursor
        Implements IFeatureCursor

        Private ReadOnly m_features As IEnumerator(Of IFeature)

        Public Sub New(features As IEnumerable(Of IFeature))
            m_features = features.ToList().GetEnumerator()
        End Sub

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return If(m_features.MoveNext(), m_features.Current, Nothing)
        End Function
    End Class

    ''' <summary>The features of a feature class whose object ids it holds.</summary>
    Public Class SelectionSet
        Implements ISelectionSet

        Private ReadOnly m_featureClass As FeatureClass
        Private ReadOnly m_oids As Integer()

        Public Sub New(featureClass As FeatureClass, ParamArray oids() As Integer)
            m_featureClass = featureClass
            m_oids = oids
        End Sub

        Public Sub Search(filter As IQueryFilter, recycling As Boolean, ByRef cursor As IFeatureCursor) Implements ISelectionSet.Search
            ' The recycling flag is ignored here too.
            cursor = New FeatureCursor(m_featureClass.Find(filter).Where(Function(found) m_oids.Contains(found.OID)))
        End Sub
    End Class

    ''' <summary>
    ''' A feature class joined to a table where its key field equals the table's. Each field is
    ''' named after its table, as in "Parcels.NAME"; a row holds the feature's fields, then the
    ''' joined ones, which are empty when no row of the table matches.
    ''' </summary>
    Public Class RelQueryTable
        Inherits Table
        Implements IRelQueryTable

        Private ReadOnly m_source As Table, m_sourceKey As String, m_destination As Table, m_destinationKey As String

        Public Sub New(source As FeatureClass, sourceKey As String, destination As Table, destinationKey As String)
            MyBase.New(source.Data.TableName)
            Data.Columns.Clear()
            m_source = source
            m_sourceKey = sourceKey
            m_destination = destination
            m_destinationKey = destinationKey
            For Each part In {source, destination}
                For Each column As DataColumn In part.Data.Columns
                    Data.Columns.Add(part.Data.TableName & "." & column.ColumnName, column.DataType)
                Next
            Next
        End Sub

        Public Overrides Function GetRow(oid As Integer) As IRow
            Dim sourceRow = m_source.FindRow(oid)
            Dim joined = m_destination.Data.Rows.Cast(Of DataRow)().FirstOrDefault(Function(candidate) Equals(candidate(m_destinationKey), sourceRow(m_sourceKey)))
            Dim values = sourceRow.ItemArray.Concat(If(joined?.ItemArray, New Object(m_destination.Data.Columns.Count - 1) {}))
            Dim joinedRow = Data.NewRow()
            joinedRow.ItemArray = values.Select(Function(value) If(value, DBNull.Value)).ToArray()
            Return New Row(joinedRow)
        End Function
    End Class

End Namespace
