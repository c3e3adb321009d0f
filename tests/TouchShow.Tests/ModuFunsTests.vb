' Checks ModuFuns' ini and settings storage and its point parsing; each test removes the temp file
' or setting it creates.
Imports System.IO
Imports TouchShow
Imports Xunit

' ModuFuns' settings and conversions; the rest of TouchShow is WPF, which Mono does not run.
Public Class ModuFunsTests
    <Fact>
    Public Sub Uini_RoundTrip_KeepsOtherKeysAndSections()
        ' Each run gets a new GUID-named file, so the first GetUini finds nothing and returns the
        ' default 4 as the string "4".
        Dim ini As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".ini")
        Try
            Assert.Equal("4", ModuFuns.GetUini("parm", "styleMode", 4, ini))
            ModuFuns.SaveUini("parm", "styleMode", ViewTypeMode.WheelLeft, ini)
            ModuFuns.SaveUini("parm", "pos1", "540,140", ini)
            ModuFuns.SaveUini("other", "pos1", "x", ini)
            ModuFuns.SaveUini("parm", "styleMode", ViewTypeMode.Albumn, ini)
            Assert.Equal(ViewTypeMode.Albumn, CType(ModuFuns.GetUini("parm", "styleMode", 4, ini), ViewTypeMode))
            ' Section and key names match without regard to case.
            Assert.Equal("540,140", ModuFuns.GetUini("PARM", "Pos1", "500,100", ini))
            Assert.Equal("x", ModuFuns.GetUini("other", "pos1", "", ini))
            Assert.Equal("300,300", ModuFuns.GetUini("parm", "pos2", "300,300", ini))
            ' The five lines are [parm], styleMode, pos1, [other] and pos1, so saving styleMode
            ' again replaced its line rather than adding one.
            Assert.Equal(5, File.ReadAllLines(ini).Length)
        Finally
            File.Delete(ini)
        End Try
    End Sub

    <Fact>
    Public Sub Str2Pnt_ReadsXAndY()
        Dim p = ModuFuns.Str2Pnt("163.5,140")
        Assert.Equal(163.5, p.X)
        Assert.Equal(140.0, p.Y)
        ' A string with no comma gives a Y of 0.
        Assert.Equal(0.0, ModuFuns.Str2Pnt("20").Y)
    End Sub

    <Fact>
    Public Sub SettingsC_DefaultUntilSaved()
        Dim key As String = "test" & Guid.NewGuid.ToString("N")
        Try
            Assert.Equal("1051", ModuFuns.GetSettingsC(key, "1051"))
            ModuFuns.SaveSettingsC(key, "1050")
            Assert.Equal("1050", ModuFuns.GetSettingsC(key, "1051"))
        Finally
            ' Removing the TouchShow/C setting lets later runs start from the default again.
            DeleteSetting("TouchShow", "C", key)
        End Try
    End Sub
End Class
