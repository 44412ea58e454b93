''' <summary>
''' Checks how Nothing, DBNull and empty strings are turned into each other. Nz returns the fallback
''' for DBNull or Nothing and returns any other value unchanged.
''' </summary>
Public Class NullAndNothingTests
    <Fact>
    Public Sub ConvertsNothingAndDBNull()
        Assert.Equal("x", clsNullAndNothing.Nz(DBNull.Value, "x"))
        Assert.Equal("x", clsNullAndNothing.Nz(Nothing, "x"))
        Assert.Equal(3, clsNullAndNothing.Nz(3, "x"))
        Assert.Same(DBNull.Value, clsNullAndNothing.NullStrOrNothing2DBNull(""))
        ' With the second argument False, an empty string stays empty and does not become DBNull.
        Assert.Equal("", clsNullAndNothing.NullStrOrNothing2DBNull("", False))
        Assert.Same(DBNull.Value, clsNullAndNothing.Nothing2DBNull(Nothing))
        Assert.Null(clsNullAndNothing.DBNull2Nothing(DBNull.Value))
        Assert.Null(clsNullAndNothing.NullStr2Nothing(""))
        Assert.Equal("", clsNullAndNothing.DBNull2NullStr(DBNull.Value))
        Assert.False(clsNullAndNothing.Nothing2Bool(Nothing))
    End Sub
End Class
