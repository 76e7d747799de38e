Imports solleVan
Imports dalteVia

Public Class SolleVanTests
    Implements IDisposable

    Private Const ServersKey As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Zenvito Technologies, Inc.\DigitalSENTRY"
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "solleVan-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

    Private Function OpenServers() As dsSystems
        Dim file As String = Path.Combine(mDir, "Servers.ini")
        System.IO.File.WriteAllText(file,
            "[INIGlobal]" & vbCrLf & "INIFileVersion=1.0.0" & vbCrLf &
            "[Lobby]" & vbCrLf & "NetworkName=LOBBY" & vbCrLf & "AutoConnect=True" & vbCrLf & "TCPIPAddress=10.0.0.5" & vbCrLf & "RefreshInterval=30" & vbCrLf &
            "[Yard]" & vbCrLf & "NetworkName=YARD" & vbCrLf & "AutoConnect=False" & vbCrLf & "TCPIPAddress=10.0.0.6" & vbCrLf & "RefreshInterval=30" & vbCrLf)
        ' The program keeps the servers file's name in the registry, where OpenFile looks it up.
        Microsoft.Win32.Registry.SetValue(ServersKey, "ServersFile", file)
        Dim systems As New dsSystems
        systems.OpenFile("operator", "secret", mDir)
        Return systems
    End Function

    <Fact>
    Public Sub OpenFile_BuildsOneSystemPerEntry()
        Dim systems As dsSystems = OpenServers()
        Assert.Equal(2, systems.Count)
        Assert.Equal("10.0.0.6", systems.GetASystemByName("yard").TCPIPAddress)
        Assert.Equal("Lobby", systems.GetASystemByIPAddress("10.0.0.5").SystemName)
        Assert.Null(systems.GetASystemByIPAddress("10.0.0.9"))
        Assert.Equal("operator", systems.UserRights.ConnectionInfo(systems("Lobby").SystemID).UserName)

        Dim gate As dsSystem = systems.Add("secret", "operator", 15, "10.0.0.7", False, "GATE", "Gate")
        Assert.Equal("10.0.0.7", gate.TCPIPAddress)
        Assert.Equal(3, systems.Count)
        systems.Remove("Yard")
        Assert.Equal(2, systems.Count)
        Assert.Null(systems.GetASystemByName("Yard"))
    End Sub

    <Fact>
    Public Sub System_PassesItsLoginToItsConnections()
        Dim systems As dsSystems = OpenServers()
        Dim lobby As dsSystem = systems("Lobby")
        lobby.TCPIPAddress = "10.0.0.15"
        Assert.Equal("10.0.0.15", systems.UserRights.ConnectionInfo(lobby.SystemID).ServerIP)
        Assert.False(lobby.UseTrustedConnection)

        Dim windowsLogin As New dsSystem(New dsEnvironment, "Annex", 5, "10.0.0.9")
        Assert.True(windowsLogin.UseTrustedConnection)
        Assert.Equal("10.0.0.9", windowsLogin.TCPIPAddress)
    End Sub

    <Fact>
    Public Sub MessageIgnored_FindsThePairPastRowsOfOtherComputers()
        Dim system As New dsSystem(New dsEnvironment, "Dock", 4, "10.0.0.8", "guard", "pw")
        system.ClearIgnoredMessageLists()
        ' The pairs the server accepted, as IgnoreMessage mirrors them (no server here).
        Dim ignored As ADODB.Recordset = CType(GetType(dsSystem).GetField("mrecIgnoreMessages", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(system), ADODB.Recordset)
        For Each computer As String In {"LOBBY", "YARD"}
            ignored.AddNew()
            ignored.Fields("Computer").Value = computer
            ignored.Fields("ErrorCode").Value = 7
            ignored.Update()
        Next
        Dim found As Threading.Tasks.Task(Of Boolean()) = Threading.Tasks.Task.Run(Function() New Boolean() {system.MessageIgnored("YARD", 7), system.MessageIgnored("GATE", 7)})
        Assert.True(found.Wait(5000))
        Assert.Equal({True, False}, found.Result)
    End Sub

    <Fact>
    Public Sub Lists_KeepTheirEntriesAndNames()
        Dim exempt As New dsThrottleExemptIPs
        exempt.AddAddress("10.0.0.1")
        exempt.AddAddress("10.0.0.2")
        exempt.UpdateAddress("10.0.0.1", "10.0.0.3")
        Assert.True(exempt.AddressExists("10.0.0.3"))
        Assert.False(exempt.AddressExists("10.0.0.1"))
        ' A new address that another entry holds leaves both entries as they were.
        exempt.UpdateAddress("10.0.0.3", "10.0.0.2")
        Assert.True(exempt.AddressExists("10.0.0.3"))
        Assert.True(exempt.AddressExists("10.0.0.2"))

        ' Zero-based input 39 is channel 40: board 2, camera 8. With no boards loaded the name is
        ' the device id.
        Assert.Equal("0BRD2CAM08", New dsComputer().GetCameraNameByInput(39, True))
        Assert.Equal("0BRD1CAM32", New dsComputer().GetCameraNameByInput(32, False))
        Assert.Equal("", New dsIPCamera().PortName)

        Dim roles As New dsUserRightDbRoles
        roles.AddMemberDbRole(" ann ", "PTZ Admin")
        Assert.Equal("ann", roles(1).MemberName)
    End Sub

    <Fact>
    Public Sub Connection_ConvertsTablesAndCommands()
        Dim table As New DataTable
        table.Columns.Add("Name", GetType(String))
        table.Columns.Add("Port", GetType(Integer))
        table.Rows.Add("Lobby", 18772)
        table.Rows.Add(DBNull.Value, 18773)
        Dim rs As ADODB.Recordset = clsMyConnection.ConvertToRecordset(table)
        Assert.Equal(2, rs.RecordCount)
        Assert.Equal("Lobby", rs.Fields("Name").Value)
        rs.MoveNext()
        Assert.True(IsDBNull(rs.Fields("Name").Value))
        Assert.Equal(18773, rs.Fields("Port").Value)

        Dim command As New ADODB.Command
        command.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        command.CommandText = "{ ? = call sp_GetCamera(?) }"
        command.Parameters.Append(command.CreateParameter("CameraId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, 7))
        command.Parameters.Append(command.CreateParameter("Name", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamOutput, 64))
        Dim sql As SqlClient.SqlCommand = New clsMyConnection().BuildSqlCommand(command)
        Assert.Equal("sp_GetCamera", sql.CommandText)
        Assert.Equal(CommandType.StoredProcedure, sql.CommandType)
        Assert.Equal(7, sql.Parameters("CameraId").Value)
        Assert.Equal(SqlDbType.VarChar, sql.Parameters("Name").SqlDbType)
        Assert.Equal(ParameterDirection.Output, sql.Parameters("Name").Direction)

        Assert.True(New clsMyConnection().IPAddressIsValid("10.0.0.1"))
        Assert.False(New clsMyConnection().IPAddressIsValid("10.0.0.1.5"))
    End Sub

    <Fact>
    Public Sub SharedBase_ReadsTagsPathsAndSettings()
        Dim sharedBase As New zcAsiSharedBase
        Assert.Equal("12", sharedBase.GetTagParm("ABC=12;DEF;GHI=x", "ABC"))
        Assert.Equal(True, sharedBase.GetTagParm("ABC=12;DEF;GHI=x", "DEF"))
        Assert.Null(sharedBase.GetTagParm("ABC=12", "XYZ"))
        Assert.True(IsDBNull(sharedBase.GetTagParm("ABC=12", "AB")))
        Assert.Equal("C:\Data\", sharedBase.GetPathPart("C:\Data\file.txt"))
        Assert.Equal("file.txt", sharedBase.GetNamePart("C:\Data\file.txt"))
        Assert.Equal("", sharedBase.GetPathPart("file.txt"))

        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\SuiteTests", "Port", "18772")
        Assert.Equal("18772", sharedBase.GetSysParm("\HKEY_CURRENT_USER\Software\SuiteTests", "Port", "0"))
        Assert.Equal("0", sharedBase.GetSysParm("\HKEY_CURRENT_USER\Software\SuiteTests", "Missing", "0"))

        Dim row As DataRow = New DataTable().Columns.Add("ServerName").Table.Rows.Add("Lobby")
        Dim value As String = "none"
        Assert.Equal("ServerName", Helper.GetColumnName(row, "SERVERNAME"))
        Assert.True(Helper.TryFetchValue(row, "servername", value))
        Assert.Equal("Lobby", value)
        Assert.False(Helper.TryFetchNonNullValue(row, "Port", value))
    End Sub

    <Fact>
    Public Sub Environment_ReadsItsSettingsFromTheRegistry()
        Const Settings As String = "HKEY_LOCAL_MACHINE\SOFTWARE\BririFen, Inc.\DigitalSENTRY"
        Microsoft.Win32.Registry.SetValue(Settings, "ColorBackground", 255)
        Microsoft.Win32.Registry.SetValue(Settings, "ClientMultiInst", 1)
        Microsoft.Win32.Registry.SetValue(Settings, "ClientResolution", 77)
        Microsoft.Win32.Registry.SetValue(Settings, "RecordedGraph", 0)

        Dim environment As New dsEnvironment
        environment.PopulateEnvironment_Registry()
        Assert.Equal(255, environment.ColorBackGround)
        Assert.True(environment.ClientMultiInst)
        Assert.Equal(dsEnvironment.dsClientResolution.dsClient1024x768, environment.ClientResolution)
        ' With no RecordedGraphInUse value, the stored graph is read and kept.
        Assert.Equal(dsEnvironment.enumVideoMethod.dsVideoRVCTL, environment.RecordedVideoDisplayMethod)

        environment.ResetColorsToDefaults()
        Assert.Equal(&HC0C0C0, environment.ColorBackGround)
        Assert.Equal(&HFF, environment.ColorEvent)
    End Sub
End Class
