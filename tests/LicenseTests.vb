''' <summary>
''' Checks License: IsValid and IsValidOLD both refuse a made-up number, and the CPU, board and OS
''' ids match this machine's /etc/machine-id as the Management classes report it, with GetUniqueId
''' equal to the CPU id.
''' </summary>
Public Class LicenseTests

    <Fact>
    Public Sub LicenceChecksRefuseAWrongNumber()
        Dim license As New License()
        Assert.False(license.IsValid(0, "12345", "BFEBFBFF000206A7"))
        Assert.False(license.IsValidOLD(1, "12345"))
    End Sub

    <Fact>
    Public Sub MachineIdsComeFromWmi()
        Dim machineId As String = File.ReadAllText("/etc/machine-id").Trim()
        Dim license As New License()
        Assert.Equal(machineId.Substring(0, 16).ToUpperInvariant(), license.GetCPUId())
        Assert.Equal(license.GetCPUId(), license.GetUniqueId())
        Assert.Equal(machineId, license.GetMoboId())
        Assert.Equal(machineId, license.GetOsSerial())
    End Sub

End Class
