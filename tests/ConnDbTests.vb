''' <summary>
''' Tests of the settings and connection helpers. Values written to myconfig.xml are expected back,
''' or the default when the section or key is absent. connMyDb must open an Access file or a SQL
''' Server catalog as the system section says, and set MySql, isConnDb and constr. Chan shifts
''' characters. Each connection test calls DisconnMyDB before connMyDb and rewrites the shared
''' settings file.
''' </summary>
Public Class ConnDbTests

    <Fact>
    Public Sub SettingIsReadBackAndMissingKeyGivesTheDefault()
        Assert.True(WriteConfigInfo("test", "Color", "blue", "myconfig.xml"))
        Assert.Equal("blue", GetConfigInfo("test", "Color", "", "myconfig.xml"))
        Assert.Equal("none", GetConfigInfo("test", "Missing", "none", "myconfig.xml"))
        Assert.Equal("none", GetConfigInfo("nosection", "Color", "none", "myconfig.xml"))
    End Sub

    <Fact>
    Public Sub ConnectsToTheShippedDatabaseAndFailsOnAMissingFile()
        WriteConfigInfo("system", "DBType", "ACCESS", "myconfig.xml")
        WriteConfigInfo("system", "AccessDbPath", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data\mydata.mdb"), "myconfig.xml")
        DisconnMyDB()
        Assert.True(connMyDb())
        ' MySql mirrors the DBType setting written above.
        Assert.Equal("ACCESS", MySql)
        Assert.True(isConnDb)

        DisconnMyDB()
        WriteConfigInfo("system", "AccessDbPath", "/nonexistent/mydata.mdb", "myconfig.xml")
        Assert.False(connMyDb())
        Assert.False(isConnDb)
    End Sub

    <Fact>
    Public Sub ConnectsToTheSqlServerCatalogFromShiftedSettings()
        Dim data As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        ' The catalog patrol is looked for as data\patrol.mdb, so the shipped database is copied
        ' under that name.
        IO.File.Copy(IO.Path.Combine(data, "mydata.mdb"), IO.Path.Combine(data, "patrol.mdb"), True)
        WriteConfigInfo("system", "DBType", "SQL", "myconfig.xml")
        ' SQL settings are stored shifted by Chan(…, True); the connection succeeds only if
        ' connMyDb shifts them back.
        WriteConfigInfo("system", "SQLServerName", Chan("(local)", True), "myconfig.xml")
        WriteConfigInfo("system", "SQLUser", Chan("sa", True), "myconfig.xml")
        WriteConfigInfo("system", "SQLpws", Chan("secret", True), "myconfig.xml")
        WriteConfigInfo("system", "SQLDBName", Chan("patrol", True), "myconfig.xml")
        DisconnMyDB()
        Assert.True(connMyDb())
        Assert.Equal("SQL", MySql)
        Assert.Contains("Initial Catalog=patrol;", constr)

        DisconnMyDB()
        WriteConfigInfo("system", "SQLDBName", Chan("absent", True), "myconfig.xml")
        Assert.False(connMyDb())
        ' Restores ACCESS so later tests that read the shared settings file connect to the Access
        ' database.
        WriteConfigInfo("system", "DBType", "ACCESS", "myconfig.xml")
    End Sub

    <Fact>
    Public Sub ChanShiftsEachCharacterByTwo()
        ' Each code point rises by two: 'a' (97) becomes 'c' (99). False lowers it by two.
        Assert.Equal("cd", Chan("ab", True))
        Assert.Equal("ab", Chan("cd", False))
        Assert.Equal("", Chan("", True))
    End Sub
End Class
