' Stand-in for the GIS host's esriSystem library, which is not to be had here: named property
' sets, their deep copy, sets of objects and the unit constants, with only what SybeRa calls.
Namespace ESRI.ArcGIS.esriSystem

    Public Enum esriUnits
        esriUnknownUnits
        esriInches
        esriPoints
        esriFeet
        esriYards
        esriMiles
        esriNauticalMiles
        esriMillimeters
        esriCentimeters
        esriMeters
        esriKilometers
        esriDecimalDegrees
        esriDecimeters
    End Enum

    Public Interface IPropertySet
        ReadOnly Property Count As Integer
        Sub SetProperty(name As String, value As Object)
        Function GetProperty(name As String) As Object
        Sub RemoveProperty(name As String)
        Sub GetAllProperties(ByRef names As Object, ByRef values As Object)
    End Interface

    ''' <summary>Named values in the order they were first set; names ignore case.</summary>
    Public Class PropertySet
        Implements IPropertySet

        Private ReadOnly m_values As New Specialized.OrderedDictionary(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly Property Count As Integer Implements IPropertySet.Count
            Get
                Return m_values.Count
            End Get
        End Property

        Public Sub SetProperty(name As String, value As Object) Implements IPropertySet.SetProperty
            m_values(name) = value
        End Sub

        Public Function GetProperty(name As String) As Object Implements IPropertySet.GetProperty
            If Not m_values.Contains(name) Then Throw New ArgumentException("The property set holds no property named " & name & ".")
            Return m_values(name)
        End Function

        Public Sub RemoveProperty(name As String) Implements IPropertySet.RemoveProperty
            m_values.Remove(name)
        End Sub

        Public Sub GetAllProperties(ByRef names As Object, ByRef values As Object) Implements IPropertySet.GetAllProperties
            Dim nameArray(m_values.Count - 1) As Object
            Dim valueArray(m_values.Count - 1) As Object
            m_values.Keys.CopyTo(nameArray, 0)
            m_values.Values.CopyTo(valueArray, 0)
            names = nameArray
            values = valueArray
        End Sub
    End Class

    Public Interface IObjectCopy
        Function Copy(source As Object) As Object
    End Interface

    ''' <summary>Copies property sets deeply, nested sets included; other values are shared.</summary>
    Public Class ObjectCopy
        Implements IObjectCopy

        Public Function Copy(source As Object) As Object Implements IObjectCopy.Copy
            Dim sourceSet = TryCast(source, IPropertySet)
            ' Any value that is not a property set comes back here as the very same object, unlike
            ' ArcObjects' ObjectCopy, which writes out and reads back any persistable object into
            ' a new one.
            If sourceSet Is Nothing Then Return source
            Dim names As Object = Nothing, values As Object = Nothing
            sourceSet.GetAllProperties(names, values)
            Dim result As New PropertySet
            For i = 0 To sourceSet.Count - 1
                result.SetProperty(CStr(names(i)), Copy(values(i)))
            Next
            Return result
        End Function
    End Class

    Public Interface ISet
        ReadOnly Property Count As Integer
        Sub Add(item As Object)
        Sub Reset()
        Function [Next]() As Object
    End Interface

    ''' <summary>A set of objects, walked with Reset and Next; Next gives Nothing at the end.</summary>
    Public Class SetClass
        Implements ISet

        Private ReadOnly m_items As New List(Of Object)
        Private m_position As Integer

        Public ReadOnly Property Count As Integer Implements ISet.Count
            Get
                Return m_items.Count
            End Get
        End Property

        Public Sub Add(item As Object) Implements ISet.Add
            m_items.Add(item)
        End Sub

        Public Sub Reset() Implements ISet.Reset
            m_position = 0
        End Sub

        Public Function [Next]() As Object Implements ISet.Next
            If m_position >= m_items.Count Then Return Nothing
            m_position += 1
            Return m_items(m_position - 1)
        End Function
    End Class

End Namespace
