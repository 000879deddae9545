Imports XGCore.Enums


''' <summary>
''' Declares Generate and Validate, each returning a success flag, alongside failure events that
''' carry a list of error messages and the licence data they work on.
''' </summary>
Public Interface IXGLicenceHandler

    Event GenerationFailed(ByVal errorMessages As List(Of String))
    Event ValidationFailed(ByVal errorMessages As List(Of String))

    Function Generate() As Boolean
    Function Validate() As Boolean

    Property LicenceData() As XGLicenceData

    Property Errors() As List(Of String)
    ReadOnly Property InstallerType() As InstallerTypes

End Interface
