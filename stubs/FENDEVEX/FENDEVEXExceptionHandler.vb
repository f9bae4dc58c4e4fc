' Stand-in for the maker's FENDEVEXExceptionHandler library, which is served nowhere: the error
' report and the licence level, with only what SybeRa calls.
Namespace FENDEVEXExceptionHandler

    Public Enum esriLicenseTypes
        ESRINoLicense
        ESRIArcInfoLicense
    End Enum

    Public Module Common_Functions

        ''' <summary>
        ''' The licence check. This stand-in always refuses: it answers no licence and sets the flag
        ''' False.
        ''' </summary>
        Public Function LicenseLevel(ByRef isArcInfo As Boolean) As esriLicenseTypes
            isArcInfo = False
            Return esriLicenseTypes.ESRINoLicense
        End Function

    End Module

    Public NotInheritable Class HandledExceptionManager

        ''' <summary>
        ''' Tells the user what happened and the exception's own message, on standard error, and
        ''' returns at once (the maker's dialog is not rebuilt).
        ''' </summary>
        Public Shared Sub ShowDialog(message As String, Optional effect As String = "",
                                     Optional advice As String = "", Optional exception As Exception = Nothing)
            Console.Error.WriteLine(message & If(exception Is Nothing, "", exception.Message))
        End Sub

    End Class

End Namespace
