''' <summary>
''' Prints the contents of three list files named on the command line, then reports a file kind for
''' each remaining argument. The first path goes to InitTrails and the other two go to InitLucks.
''' The third call also fills an upgrades dictionary, which is printed after it returns.
''' </summary>
Module Program

    ''' <summary>
    ''' Usage: Example traits-list luck-list upgrade-list [original-file-name ...]
    ''' Prints every entry of the three lists, the upgrade groups, and for each name its kind
    ''' with the original and stored names.
    ''' </summary>
    Sub Main(args As String())
        ' Only indices 0 and 1 of the returned array are read, so it must hold at least two maps.
        Dim trails As IDictionary(Of Integer, String)() = FileStructure.InitTrails(args(0))
        For i As Integer = 0 To 1
            For Each entry As KeyValuePair(Of Integer, String) In trails(i)
                Console.WriteLine("trails(" & i & ") " & entry.Key & "," & entry.Value)
            Next
        Next

        For Each entry As KeyValuePair(Of Integer, String) In FileStructure.InitLucks(args(1))
            Console.WriteLine("lucks " & entry.Key & "," & entry.Value)
        Next

        ' InitLucks fills this caller-owned dictionary with groups keyed by line position.
        Dim upgrades As New Dictionary(Of Integer, List(Of Integer))
        For Each entry As KeyValuePair(Of Integer, String) In FileStructure.InitLucks(args(2), upgrades)
            Console.WriteLine("upgrades " & entry.Key & "," & entry.Value)
        Next
        For Each group As KeyValuePair(Of Integer, List(Of Integer)) In upgrades
            Console.WriteLine("group at line " & group.Key & ": " & String.Join(",", group.Value))
        Next

        For j As Integer = 3 To args.Length - 1
            Dim index As Integer = FileStructure.GetDataOrgFilenameIndex(args(j))
            Console.WriteLine(args(j) & " index " & index)
            ' -1 marks an unlisted name, so only a found index is cast to a FileNames kind.
            If index <> -1 Then
                Dim kind As FileStructure.FileNames = CType(index, FileStructure.FileNames)
                Console.WriteLine("    kind " & kind.ToString() & ", original " & FileStructure.GetDataOrgFilename(kind) & ", stored " & FileStructure.GetDataObfFilename(kind))
            End If
        Next
    End Sub

End Module
