''' <summary>
''' Application-wide settings that the shared controls read. ErrorLogging stays Nothing until the
''' program sets it; ErrorBox then writes each error to it first.
''' </summary>
Public Module AppCommon
    Public Property ErrorLogging As BrareNex.Libraries.ErrorLogger = Nothing
End Module
