Public Class CmdLineParserTests
    <Fact>
    Public Sub ParsesSwitchesValuesAndFlags()
        Dim p As New clsCmdLineParser
        p.ParseArguments("-db=C:\x.mdb /user admin --verbose")
        Assert.Equal(3, p.ParamCount)
        Assert.Equal("C:\x.mdb", p.GetParamValueByName("db"))
        Assert.Equal("admin", p.GetParamValueByName("USER"))
        Assert.Equal("true", p.GetParamValueByName("verbose"))
        Assert.Equal("none", p.GetParamValueByName("missing", "none"))
        ' A value in its own token may hold ":" or "=", as a drive path does.
        p.ParseArguments("-db C:\x.mdb /user admin")
        Assert.Equal(2, p.ParamCount)
        Assert.Equal("C:\x.mdb", p.GetParamValueByName("db"))
    End Sub
End Class
