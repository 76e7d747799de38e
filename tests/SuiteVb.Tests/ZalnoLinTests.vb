Imports ZalnoLin

Public Class ZalnoLinTests
    Implements IDisposable

    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "zalnolin-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

    <Fact>
    Public Sub FileUtil_SavesAppendsReadsAndKillsFiles()
        Dim util As New cFileUtil
        Dim file As String = Path.Combine(mDir, "notes.txt")

        Assert.False(util.FileExists(file))
        Assert.True(util.SaveTextToFile(file, "first"))
        Assert.True(util.FileExists(file))
        Assert.True(util.DirExists(mDir))
        Assert.True(util.AppendToTextFile(file, " second"))
        Assert.Equal("first second" & vbCrLf, util.GetFile(file))

        Assert.True(util.KillFile(file))
        Assert.False(util.FileExists(file))
        Assert.True(util.KillFile(file))
    End Sub

    <Fact>
    Public Sub FileInfo_SplitsTheNameAndReportsTheFile()
        Dim info As New dsFileInfo
        info.FullFileName = "C:\Program Files\Recorder\server.exe"
        Assert.Equal("server.exe", info.FileName)
        Assert.Equal("C:\Program Files\Recorder\", info.FilePath)
        Assert.False(info.FileExists())
        Assert.Equal("File doesn't exist in C:\Program Files\Recorder\", info.FileVersion())

        Dim file As String = Path.Combine(mDir, "server.exe")
        System.IO.File.WriteAllText(file, "binary")
        info.FullFileName = file
        Assert.True(info.FileExists())
        ' Version.dll is Windows': without it the version can't be read.
        Assert.Equal("Version Information not supported", info.FileVersion())
    End Sub

    <Fact>
    Public Sub SaveRSToCSV_WritesEveryRow()
        Dim rs As New ADODB.Recordset
        rs.Fields.Append("Name", ADODB.DataTypeEnum.adVarChar, 20)
        rs.Fields.Append("Port", ADODB.DataTypeEnum.adInteger)
        rs.Open()
        rs.AddNew()
        rs.Fields("Name").Value = "Lobby"
        rs.Fields("Port").Value = 18772
        rs.Update()
        rs.AddNew()
        rs.Fields("Name").Value = "Yard"
        rs.Update()
        rs.MoveFirst()

        Dim file As String = Path.Combine(mDir, "systems.csv")
        System.IO.File.WriteAllText(file, "old")
        Assert.True(New cFileUtil().SaveRSToCSV(rs, file))
        Assert.Equal("Lobby,18772" & vbCr & "Yard," & vbCr & vbCrLf, System.IO.File.ReadAllText(file))
        Assert.True(rs.EOF)
    End Sub
End Class
