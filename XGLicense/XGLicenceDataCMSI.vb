''' <summary>
''' Describes the CMSI licence, marked with the CmsiAms installer type, by sizing the parameter
''' array to indices 0 to 12 and filling entries 1 to 12 through Parameters. Entry 1 picks the
''' product from "CMSi,AMS,CMSi;AMS", entries 2 to 11 are three-letter options built from YesNoText,
''' and entry 12 uses NotDefinedText, while index 0 is never assigned.
''' </summary>
Public Class XGLicenceDataCMSI
    Inherits XGLicenceData

    Sub New()
        MyBase.New()
        MyBase.Product = "CMSI"
    End Sub

    Protected Friend Overrides Sub PopulateParameters()

        ReDim ParameterArray(12)
        InstallerType = XGCore.Enums.InstallerTypes.CmsiAms

        Me.Parameters(1) = New XGLicenceParameter("Product", "CMSi,AMS,CMSi;AMS")
        Me.Parameters(2) = New XGLicenceParameter("ACT", YesNoText)
        Me.Parameters(3) = New XGLicenceParameter("ADR", YesNoText)
        Me.Parameters(4) = New XGLicenceParameter("BWK", YesNoText)
        Me.Parameters(5) = New XGLicenceParameter("ELM", YesNoText)
        Me.Parameters(6) = New XGLicenceParameter("JRG", YesNoText)
        Me.Parameters(7) = New XGLicenceParameter("MAP", YesNoText)
        Me.Parameters(8) = New XGLicenceParameter("OVK", YesNoText)
        Me.Parameters(9) = New XGLicenceParameter("PCT", YesNoText)
        Me.Parameters(10) = New XGLicenceParameter("SUB", YesNoText)
        Me.Parameters(11) = New XGLicenceParameter("VGT", YesNoText)
        Me.Parameters(12) = New XGLicenceParameter("Parameter 12", NotDefinedText)

    End Sub
End Class
