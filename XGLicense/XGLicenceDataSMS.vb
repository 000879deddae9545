''' <summary>
''' Defines the SMS product as a single-key licence with parameters at indices 1 to 11. Entries 1 to
''' 5 and 11 are untitled option lists such as "SITE" or "CONS,APP,CONS;APP", and the range 6 to 10
''' is filled by CreateEmptyParameters before entry 11 is set.
''' </summary>
Public Class XGLicenceDataSMS
    Inherits XGLicenceData


    Public Sub New()
        MyBase.New()
        MyBase.Product = "SMS"
    End Sub

    Protected Friend Overrides Sub PopulateParameters()

        ReDim ParameterArray(11)
        InstallerType = XGCore.Enums.InstallerTypes.SingleKey

        Me.ParameterArray(1) = CreateUntitledParameter(1, "SITE")
        Me.ParameterArray(2) = CreateUntitledParameter(2, "MAINT,SURVEY,MAINT;SURVEY")
        Me.ParameterArray(3) = CreateUntitledParameter(3, "CONS,APP,CONS;APP")
        Me.ParameterArray(4) = CreateUntitledParameter(4, "GRANT,STOCK,BUDGET,BUDGET;STOCK,BUDGET;STOCK;GRANT")
        Me.ParameterArray(5) = CreateUntitledParameter(5, "JOB,CONTRACTOR,JOB;CONTRACTOR")

        CreateEmptyParameters(6, 10)

        ParameterArray(11) = CreateUntitledParameter(11, "GIS")

    End Sub
End Class
