' Stand-in for the GIS host's component category registration (ESRI.ArcGIS.ADF.CATIDs), which is
' not to be had here: it writes and removes the element property page category under a class key
' in the registry.
Imports Microsoft.Win32

Namespace ESRI.ArcGIS.ADF.CATIDs

    Public NotInheritable Class ElementPropertyPages

        ''' <summary>This stand-in's own identifier for the element property page category.</summary>
        Public Const CATID As String = "{5D6F1C2B-7A44-4E37-9C1E-2B6A0E9F4A10}"

        ''' <summary>Adds the category under a class key such as "HKEY_CLASSES_ROOT\CLSID\{...}".</summary>
        Public Shared Sub Register(regKey As String)
            Registry.SetValue(regKey & "\Implemented Categories\" & CATID, "", "")
        End Sub

        Public Shared Sub Unregister(regKey As String)
            Dim classKey = regKey.Substring(regKey.IndexOf("\"c) + 1)
            Registry.ClassesRoot.DeleteSubKey(classKey & "\Implemented Categories\" & CATID, False)
        End Sub
    End Class

End Namespace
