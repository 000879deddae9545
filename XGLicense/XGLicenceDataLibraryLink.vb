''' <summary>
''' Sets up the LIBRARYLINK product as a single-key licence whose only parameter, at index 1, offers
''' "FULL,VIEWER"; index 0 stays unset.
''' </summary>
Public Class XGLicenceDataLibraryLink
    Inherits XGLicenceData


    Public Sub New()
        MyBase.New()
        MyBase.Product = "LIBRARYLINK"
    End Sub


    Protected Friend Overrides Sub PopulateParameters()

        ReDim Me.ParameterArray(1)

        Me.InstallerType = XGCore.Enums.InstallerTypes.SingleKey

        Me.ParameterArray(1) = CreateUntitledParameter(1, "FULL,VIEWER")

    End Sub
End Class
