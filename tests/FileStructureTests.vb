''' <summary>
''' Checks how FileStructure reads list files and maps file kinds to names. Each list test writes
''' lines to a fresh temp file through WriteList, using "id,name" entries, blank lines and "|" to
''' join entries into an upgrade group. The name tests check that the enum, original names and
''' stored names line up in both directions.
''' </summary>
Public Class FileStructureTests

    ''' <summary>
    ''' Writes the given lines to a new temp file and returns its path.
    ''' </summary>
    Private Shared Function WriteList(ParamArray lines As String()) As String
        Dim name As String = Path.GetTempFileName()
        File.WriteAllLines(name, lines)
        Return name
    End Function

    <Fact>
    Public Sub InitTrails_PutsFirstSevenEntriesInFirstMap()
        ' With nine entries, ids 1 to 7 must land in the first map and 8 and 9 in the second.
        Dim maps = FileStructure.InitTrails(WriteList("1,A", "2,B", "3,C", "4,D", "5,E", "6,F", "7,G", "8,H", "9,I"))
        Assert.Equal(7, maps(0).Count)
        Assert.Equal("G", maps(0)(7))
        Assert.Equal(2, maps(1).Count)
        Assert.Equal("H", maps(1)(8))
    End Sub

    <Fact>
    Public Sub InitTrails_BlankLineDoesNotShiftSplit()
        ' The blank line is not an entry, so G is still the seventh and only H spills over.
        Dim maps = FileStructure.InitTrails(WriteList("1,A", "", "2,B", "3,C", "4,D", "5,E", "6,F", "7,G", "8,H"))
        Assert.Equal(7, maps(0).Count)
        Assert.Equal("G", maps(0)(7))
        Assert.Equal("H", Assert.Single(maps(1)).Value)
    End Sub

    <Fact>
    Public Sub InitLucks_ReadsEveryEntry()
        Dim dic = FileStructure.InitLucks(WriteList("1,A", "", "2,B"))
        Assert.Equal(2, dic.Count)
        Assert.Equal("B", dic(2))
    End Sub

    <Fact>
    Public Sub InitLucks_WithUpgrades_ReadsGroups()
        Dim upgrades As New Dictionary(Of Integer, List(Of Integer))
        ' "2,B|3,C" gives two entries and a group keyed 2 holding ids 2 and 3.
        Dim dic = FileStructure.InitLucks(WriteList("1,A", "2,B|3,C"), upgrades)
        Assert.Equal(3, dic.Count)
        Assert.Equal("C", dic(3))
        Assert.Equal({2, 3}, upgrades(2))
    End Sub

    <Fact>
    Public Sub InitLucks_WithUpgrades_KeysCountBlankLinesAndSecondLoadClears()
        Dim upgrades As New Dictionary(Of Integer, List(Of Integer))
        FileStructure.InitLucks(WriteList("1,A|2,B"), upgrades)
        FileStructure.InitLucks(WriteList("", "1,A", "2,B|3,C"), upgrades)
        Assert.Equal(3, Assert.Single(upgrades).Key)
    End Sub

    <Fact>
    Public Sub InitLucks_WithUpgrades_MissingFileThrowsAndKeepsUpgrades()
        Dim upgrades As New Dictionary(Of Integer, List(Of Integer))
        FileStructure.InitLucks(WriteList("1,A|2,B"), upgrades)
        ' The missing path throws, yet the group from the previous load must survive.
        Assert.Throws(Of FileNotFoundException)(Sub() FileStructure.InitLucks(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()), upgrades))
        Assert.Equal(1, Assert.Single(upgrades).Key)
    End Sub

    <Fact>
    Public Sub InitLucks_RepeatedIdThrows()
        ' A repeated id must raise ArgumentException instead of replacing the first entry.
        Assert.Throws(Of ArgumentException)(Sub() FileStructure.InitLucks(WriteList("1,A", "1,B")))
    End Sub

    <Fact>
    Public Sub GetDataObfFilename_ReturnsStoredName()
        Assert.Equal("W5hmZoonQsc=", FileStructure.GetDataObfFilename(FileStructure.FileNames.GameMapData))
    End Sub

    <Fact>
    Public Sub GetDataOrgFilename_MapsKindToNameAndBack()
        Assert.Equal("DataUnit", FileStructure.GetDataOrgFilename(FileStructure.FileNames.GameUnitData))
        Assert.Equal(FileStructure.FileNames.GameMapData, CType(FileStructure.GetDataOrgFilenameIndex("DataMap"), FileStructure.FileNames))
    End Sub

    <Fact>
    Public Sub NameTables_StayAlignedWithEnum()
        ' Every kind must round-trip through its original name, so a kind without a table entry
        ' fails here.
        For Each kind As FileStructure.FileNames In [Enum].GetValues(GetType(FileStructure.FileNames))
            Assert.Equal(CInt(kind), FileStructure.GetDataOrgFilenameIndex(FileStructure.GetDataOrgFilename(kind)))
            Assert.NotEmpty(FileStructure.GetDataObfFilename(kind))
        Next
    End Sub

    <Fact>
    Public Sub GetDataOrgFilenameIndex_UnlistedOrOtherCaseGivesMinusOne()
        ' The lookup is case-sensitive: "datamap" differs from "DataMap" only in case and still
        ' gives -1.
        Assert.Equal(-1, FileStructure.GetDataOrgFilenameIndex("DataNone"))
        Assert.Equal(-1, FileStructure.GetDataOrgFilenameIndex("datamap"))
    End Sub

End Class
