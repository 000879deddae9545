''' <summary>
''' Sets up the PHOTO LIBRARY product, its name spelled with a space, as a single-key licence whose
''' sole parameter at index 1 offers "FULL,VIEWER".
''' </summary>
Public Class XGLicenceDataPhotoLibrary
    Inherits XGLicenceData

    Public Sub New()
        MyBase.New()
        MyBase.Product = "PHOTO LIBRARY"
    End Sub

    Protected Friend Overrides Sub PopulateParameters()

        ReDim ParameterArray(1)

        Me.InstallerType = XGCore.Enums.InstallerTypes.SingleKey
        Me.ParameterArray(1) = CreateUntitledParameter(1, "FULL,VIEWER")

    End Sub
End Class
