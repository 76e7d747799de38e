Imports solleVanFile
Imports Zenvito.DigitalSENTRY

Public Class SolleVanFileTests
    Implements IDisposable

    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "servers-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mIni As New dsIniFile

    Private Const ServersIni As String =
        "[INIGlobal]" & vbCrLf & "INIFileVersion=1.0.0" & vbCrLf &
        "[Yard]" & vbCrLf & "NetworkName=YARD" & vbCrLf & "AutoConnect=0" & vbCrLf & "TCPIPAddress=10.0.0.256" & vbCrLf & "RefreshInterval=x" & vbCrLf &
        "[Lobby]" & vbCrLf & "NetworkName=LOBBY-DVR" & vbCrLf & "AutoConnect=True" & vbCrLf & "TCPIPAddress=10.0.0.5" & vbCrLf & "RefreshInterval=45" & vbCrLf

    Public Sub New()
        Directory.CreateDirectory(mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

    Private Function LoadServers(ByRef file As String) As dsServerFile
        file = Path.Combine(mDir, "Servers.ini")
        System.IO.File.WriteAllText(file, ServersIni)
        Dim servers As New dsServerFile
        servers.ReadFile(file, False, "operator", "secret", "")
        Return servers
    End Function

    <Fact>
    Public Sub ReadFile_LoadsTheSystemsOfAnIniFile()
        Dim file As String = Nothing
        Dim servers As dsServerFile = LoadServers(file)

        Assert.Equal(2, servers.Count)
        Dim lobby As dsiSystem = servers.Item("Lobby")
        Assert.Equal(1, lobby.SystemID)
        Assert.Equal("LOBBY-DVR", lobby.NetworkName)
        Assert.Equal("10.0.0.5", lobby.TCPIPAddress)
        Assert.True(lobby.AutoConnect)
        Assert.Equal(45, lobby.RefreshInterval)
        Assert.Equal("operator", lobby.UserId)
        Assert.Equal("Yard", servers.Item(2).SystemName)
        Assert.Equal(20, servers.Item("Yard").RefreshInterval)
        Assert.Equal("", servers.Item("Yard").TCPIPAddress)
        Assert.False(servers.Item("Yard").AutoConnect)

        Dim names As New List(Of String)
        For Each system As dsiSystem In servers
            names.Add(system.SystemName)
        Next
        Assert.Equal({"Lobby", "Yard"}, names)
        Assert.True(servers.SystemExists("lobby"))
        Assert.False(servers.SystemExists("Gate"))
    End Sub

    <Fact>
    Public Sub Changes_AreWrittenToTheIniFileAtOnce()
        Dim file As String = Nothing
        Dim servers As dsServerFile = LoadServers(file)

        servers.AddSystem("Gate", True, "GATE", 30, "10.0.0.7", "operator", "secret")
        servers.AddSystem("Dock", True, "DOCK", 30, "10.0.0", "operator", "secret")
        Assert.Equal(3, servers.Count)
        Assert.False(servers.SystemExists("Dock"))
        Assert.Equal("10.0.0.7", mIni.GetStringValue(file, "Gate", "TCPIPAddress"))
        Assert.Equal("30", mIni.GetStringValue(file, "Gate", "RefreshInterval"))

        servers.NetworkName("Gate", "GATE-2")
        servers.RefreshInterval("Gate", 15)
        servers.AutoConnect("Gate", False)
        servers.TCPIPAddress("Gate", "10.0.0.8")
        servers.TCPIPAddress("Gate", "300.0.0.8")
        servers.UserId("Gate", "guard")
        servers.Password("Gate", "pw")
        servers.NetworkName("Nowhere", "X")
        Assert.Equal("GATE-2", mIni.GetStringValue(file, "Gate", "NetworkName"))
        Assert.Equal("15", mIni.GetStringValue(file, "Gate", "RefreshInterval"))
        Assert.Equal("False", mIni.GetStringValue(file, "Gate", "AutoConnect"))
        Assert.Equal("10.0.0.8", mIni.GetStringValue(file, "Gate", "TCPIPAddress"))
        Assert.Equal("10.0.0.8", servers.Item("Gate").TCPIPAddress)
        Assert.Equal("guard", servers.Item("Gate").UserId)
        Assert.Equal("", mIni.GetStringValue(file, "Gate", "UserId"))

        servers.DeleteSystem("Yard")
        Assert.Equal(2, servers.Count)
        Assert.True(mIni.GetSectionNames(file))
        Assert.Equal("INIGlobal" & vbNullChar & "Gate" & vbNullChar & "Lobby", mIni.AllSections)
        Assert.Equal("1.0.0", mIni.GetStringValue(file, "INIGlobal", "INIFileVersion"))
    End Sub

    <Fact>
    Public Sub ReadFile_ConvertsALegacyRecordsetFileToIni()
        Dim dss As String = Path.Combine(mDir, "Old.dss")
        System.IO.File.WriteAllText(dss,
            "<xml xmlns:s='uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882' xmlns:dt='uuid:C2F41010-65B3-11d1-A29F-00AA00C14882' " &
            "xmlns:rs='urn:schemas-microsoft-com:rowset' xmlns:z='#RowsetSchema'><s:Schema id='RowsetSchema'><s:ElementType name='row' content='eltOnly'>" &
            "<s:AttributeType name='SystemName'><s:datatype dt:type='string' dt:maxLength='128'/></s:AttributeType>" &
            "<s:AttributeType name='IPAddress'><s:datatype dt:type='string' dt:maxLength='15'/></s:AttributeType>" &
            "<s:AttributeType name='AutoConnect'><s:datatype dt:type='boolean'/></s:AttributeType>" &
            "<s:AttributeType name='NetworkName'><s:datatype dt:type='string' dt:maxLength='128'/></s:AttributeType>" &
            "</s:ElementType></s:Schema><rs:data>" &
            "<z:row SystemName='Vault' IPAddress='10.0.1.1' AutoConnect='True' NetworkName='VAULT'/>" &
            "<z:row SystemName='Annex' IPAddress='10.0.1.2' AutoConnect='False' NetworkName='ANNEX'/>" &
            "</rs:data></xml>")

        Dim servers As New dsServerFile
        servers.ReadFile(dss, False, "operator", "secret", "")

        Assert.Equal(2, servers.Count)
        Assert.Equal("Annex", servers.Item(1).SystemName)
        Assert.Equal(20, servers.Item("Vault").RefreshInterval)
        Dim ini As String = Path.Combine(mDir, "Old.ini")
        Assert.Equal("10.0.1.1", mIni.GetStringValue(ini, "Vault", "TCPIPAddress"))
        Assert.Equal("ANNEX", mIni.GetStringValue(ini, "Annex", "NetworkName"))
    End Sub
End Class
