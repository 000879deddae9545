''' <summary>
''' Sets up the CAMSV5 product as a single-key licence with one untitled parameter at index 1
''' offering "YES,NO"; index 0 stays unset.
''' </summary>
Public Class XGLicenceDataCAMSv5
    Inherits XGLicenceData


    Public Sub New()
        MyBase.New()
        MyBase.Product = "CAMSV5"
    End Sub

    Protected Friend Overrides Sub PopulateParameters()

        ReDim ParameterArray(1)
        Me.InstallerType = XGCore.Enums.InstallerTypes.SingleKey

        Me.ParameterArray(1) = CreateUntitledParameter(1, "YES,NO")

    End Sub
End Class
