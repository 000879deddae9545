''' <summary>
''' Registers the ARCSQUIRREL product as a single-key licence whose one parameter, at index 1 of a
''' two-slot array, is created, cleared and refilled with the strings "1" to "999".
''' </summary>
Public Class XGLicenceDataARCSquirrel
    Inherits XGLicenceData


    Public Sub New()
        MyBase.New()
        MyBase.Product = "ARCSQUIRREL"
    End Sub

    Protected Friend Overrides Sub PopulateParameters()

        ReDim Me.ParameterArray(1)

        Me.InstallerType = XGCore.Enums.InstallerTypes.SingleKey

        CreateEmptyParameters(1, 1)

        Me.ParameterArray(1).Values.Clear()

        For lnCounter As Integer = 1 To 999
            Me.ParameterArray(1).Values.Add(lnCounter.ToString())
        Next

    End Sub
End Class
