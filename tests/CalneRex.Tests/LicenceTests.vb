Imports ZwcadStandin

''' <summary>A gated command without a licence starts TelreVia.exe (waiting for it) and refuses.</summary>
Public Class LicenceTests

    <Fact>
    Public Sub GatedCommand_WithoutLicence_StartsTelreVia_AndRefuses()
        If RanInChild(GetType(LicenceTests)) Then Return
        ' The launcher's start command (Powertools palette, licence level 3).
        Assert.True(DesignerPalettes.Refused(Sub() Run("CALDATEC-POWERTOOLS")), "TelreVia.exe was not started")
        Assert.Empty(Host.Errors)
        Assert.Null(ModuleField("basInit", "psPowertools"))
        Assert.False(CBool(ModuleField("Common", "RegChecked")))
    End Sub

End Class
