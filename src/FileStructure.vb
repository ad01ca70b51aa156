' Maps each FileNames member to a pair of data file names held in two parallel arrays, and reads
' comma-separated text lists into integer-keyed dictionaries. The name lookups index both arrays
' by the enum's numeric value, so the enum order and both arrays' order must stay aligned. Each
' reader opens a UTF-8 file, skips blank lines, and takes the first two comma fields of a line as
' key and text.
Imports System.IO
Imports System.Text

Public NotInheritable Class FileStructure

    ''' <summary>
    ''' Each value is used directly as an array index, from 0 to 13, so it must match its entry's
    ''' position in both name arrays.
    ''' </summary>
    Public Enum FileNames
        GameGridData = 0
        GameObjectData = 1
        GameWorldData = 2
        GameTerrianData = 3
        GameUnitData = 4
        GameDeadUnitData = 5
        GameAllUnitLogData = 6
        GameFactionData = 7
        GameTownData = 8
        GameHonorVillageData = 9
        GameHonorHillData = 10
        GameCommonData = 11
        GameMapData = 12
        GameSavedataInfo = 13
    End Enum

    ''' <summary>
    ''' Holds 14 entries in FileNames order; only the last entry is identical to its counterpart in
    ''' aryOrginalFilenames.
    ''' </summary>
    Private Shared aryObfuscatedFilenames As String() = {
        "1V5i793M2Ol7H@CBpcLu+A==",
        "ay+Buyfz1LSFydRUQcbLfg==",
        "eMZk7avfjaaSiFBwLwtZHg==",
        "LC9TKXHyJ2XWT6Fdkgxs+A==",
        "O33a@9fkh++YwffVNeV1RA==",
        "O33a@9fkh+8yY0g1c2@89Q==",
        "O33a@9fkh+9d5nka84Pi7w==",
        "soegnXJ65qU3ZS4O9xLDgg==",
        "soegnXJ65qUCT4iKXaSMyA==",
        "soegnXJ65qUWQ4n8nKNSZPdGJBGYyoQB",
        "soegnXJ65qVvJ6@ttzq7KFMeZbNxECzf",
        "soegnXJ65qXeZOR5PIl6Kg==",
        "W5hmZoonQsc=",
        "CacheData"
    }

    ''' <summary>
    ''' Also searched by GetDataOrgFilenameIndex, where a duplicated name would only ever resolve to
    ''' its first position.
    ''' </summary>
    Private Shared aryOrginalFilenames As String() = {
        "DataGrid",
        "DataObject",
        "DataWorld",
        "DataTerr",
        "DataUnit",
        "DataUnitDie",
        "DataUnitLog",
        "DataBuildSchool",
        "DataBuildTown",
        "DataBuildHonorVillage",
        "DataBuildHonorHill",
        "DataBuildCommon",
        "DataMap",
        "CacheData"
    }

    ''' <summary>
    ''' The first seven non-blank lines go to dic(0) and every later one to dic(1); for example, ten
    ''' non-blank lines give seven and three entries. A repeated key makes Add throw, as does a line
    ''' without a comma or with a non-numeric first field.
    ''' </summary>
    Public Shared Function InitTrails(LuckList As String) As IDictionary(Of Integer, String)()
        Dim dic(1) As IDictionary(Of Integer, String)
        dic(0) = New Dictionary(Of Integer, String)
        dic(1) = New Dictionary(Of Integer, String)
        ' Incremented only inside the blank-line check, so blank lines do not count toward the
        ' seven.
        Dim j As Integer = 1

        Using fs As New FileStream(LuckList, FileMode.Open)
            Using reader As New StreamReader(fs, Encoding.UTF8)
                While Not reader.EndOfStream
                    Dim values As String = reader.ReadLine
                    If Trim(values) <> vbNullString Then
                        ' Fields after the second are ignored, so text containing a comma is cut
                        ' at that comma.
                        Dim ary As String() = values.Split(CChar(","))
                        If j <= 7 Then
                            dic(0).Add(CInt(ary(0)), ary(1))
                        Else
                            dic(1).Add(CInt(ary(0)), ary(1))
                        End If
                        j += 1
                    End If
                End While
            End Using
        End Using

        Return dic
    End Function

    Public Shared Function InitLucks(LuckList As String) As Dictionary(Of Integer, String)
        Dim dic As New Dictionary(Of Integer, String)
        Using fs As New FileStream(LuckList, FileMode.Open)
            Using reader As New StreamReader(fs, Encoding.UTF8)
                While Not reader.EndOfStream
                    Dim values As String = reader.ReadLine
                    If Trim(values) <> vbNullString Then
                        Dim ary As String() = values.Split(CChar(","))
                        dic.Add(CInt(ary(0)), ary(1))
                    End If
                End While
            End Using
        End Using

        Return dic
    End Function

    Public Shared Function InitLucks(LuckList As String, ByRef Upgrades As Dictionary(Of Integer, List(Of Integer))) As Dictionary(Of Integer, String)
        Dim dic As New Dictionary(Of Integer, String)
        Using fs As New FileStream(LuckList, FileMode.Open)
            Using reader As New StreamReader(fs, Encoding.UTF8)
                Dim i As Integer = 1
                ' Any previous contents are discarded; the caller must pass an existing dictionary
                ' for Clear to succeed.
                Upgrades.Clear()
                While Not reader.EndOfStream
                    Dim values As String = reader.ReadLine
                    If Trim(values) <> vbNullString Then
                        If values.Contains("|") Then
                            Dim ary As String() = values.Split(CChar("|"))
                            Dim ups As New List(Of Integer)
                            For Each s As String In ary
                                Dim ss As String() = s.Split(CChar(","))
                                dic.Add(CInt(ss(0)), ss(1))
                                ups.Add(CInt(ss(0)))
                            Next
                            Upgrades.Add(i, ups)
                        Else
                            Dim ary As String() = values.Split(CChar(","))
                            dic.Add(CInt(ary(0)), ary(1))
                        End If
                    End If
                    ' Counted outside the blank-line check so that Upgrades keys stay equal to
                    ' line positions even when blank lines occur.
                    i += 1
                End While
            End Using
        End Using

        Return dic
    End Function

    Public Shared Function GetDataObfFilename(DataType As FileNames) As String
        ' A value outside 0–13 makes the array access throw IndexOutOfRangeException.
        Return aryObfuscatedFilenames(CInt(DataType))
    End Function

    Public Shared Function GetDataOrgFilename(DataType As FileNames) As String
        Return aryOrginalFilenames(CInt(DataType))
    End Function

    Public Shared Function GetDataOrgFilenameIndex(fn As String) As Integer
        ' Returns -1 for an unknown name; the match is exact and case-sensitive, and any other
        ' result equals the matching FileNames value.
        Return Array.IndexOf(aryOrginalFilenames, fn)
    End Function

End Class
