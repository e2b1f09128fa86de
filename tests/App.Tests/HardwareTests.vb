''' <summary>Writes wmi.txt for the WMI stand-in while it lives; "|" in a line stands for a tab.</summary>
Friend Class WmiFile
    Implements IDisposable
    Private ReadOnly dataFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "wmi.txt")

    Friend Sub New(ByVal lines As IEnumerable(Of String))
        File.WriteAllLines(dataFile, lines.Select(Function(line) line.Replace("|", vbTab)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(dataFile)
    End Sub
End Class

Public Class HardwareTests
    Private Const Board As String = "Win32_BaseBoard|SerialNumber=AB12CD34"
    Private Shared ReadOnly Disks() As String = {"Win32_DiskDrive|Model=Disk A|InterfaceType=IDE", "Win32_DiskDrive|Model=Disk B|InterfaceType=SCSI", "Win32_PhysicalMedia|SerialNumber= wd-123abc ", "Win32_PhysicalMedia|SerialNumber=S2X-456"}
    Private Const Processor As String = "Win32_Processor|ProcessorId=BFEBFBFF000906EA"
    Private Shared ReadOnly Adapters() As String = {"Win32_NetworkAdapterConfiguration|IPEnabled=False|MacAddress=11:11:11:11:11:11", "Win32_NetworkAdapterConfiguration|IPEnabled=True|MacAddress=00:1A:2B:3C:4D:5E"}
    Private Const Volume As String = "win32_logicaldisk|DeviceID=C:|VolumeSerialNumber=4A3B2C1D"

    Private Shared ReadOnly BoardID As String = Right("ABABABABAB" & modRCKLIC.NormalizeToAbc("AB12CD34"), 10)
    Private Shared ReadOnly DiskAID As String = Right("ABABABABAB" & modRCKLIC.NormalizeToAbc("WD123ABC"), 10)
    Private Shared ReadOnly DiskBID As String = Right("ABABABABAB" & modRCKLIC.NormalizeToAbc("S2X456"), 10)
    Private Shared ReadOnly ProcessorID As String = Right("ABABABABAB" & modRCKLIC.ConvertHexToAbc("BFEBFBFF96EA", 0), 10)
    Private Shared ReadOnly MacID As String = Right("ABABABABAB" & Main.NumToAbc(modRCKLIC.ParseHex("001A2B3C4D5E"), 0), 10)
    Private Shared ReadOnly VolumeID As String = Right("ABABABABAB" & modRCKLIC.NormalizeToAbc("4A3B2C1D"), 10)

    Private Shared Function AllSources() As List(Of String)
        Dim lines As New List(Of String) From {Board}
        lines.AddRange(Disks)
        lines.Add(Processor)
        lines.AddRange(Adapters)
        lines.Add(Volume)
        Return lines
    End Function

    <Fact>
    Public Sub EachIdComesFromItsWmiValues()
        Dim control = LoadedControl()
        Using New WmiFile(AllSources())
            Assert.Equal(BoardID, control.M_GetMotherBoardSerialNo())
            Assert.Equal(ProcessorID, control.M_GetProcessorId())
            Assert.Equal(MacID, control.M_GetMacAddress())
            Assert.Equal(DiskAID, control.M_GetHDDDSerialNo(0, ""))
            Assert.Equal(VolumeID, control.M_GetHDDLabelNo(Main.HDD_Drive.C))
        End Using
    End Sub

    <Fact>
    Public Sub AutoSeekTakesTheFirstSourceFound()
        Dim lines = AllSources()
        Dim steps = {
            Tuple.Create(Board, BoardID, Main.BASEBORD_HDD_PROC_MAC_LABEL.E_BASEBORDNO),
            Tuple.Create("Win32_PhysicalMedia", DiskAID, Main.BASEBORD_HDD_PROC_MAC_LABEL.E_HDDSR),
            Tuple.Create(Processor, ProcessorID, Main.BASEBORD_HDD_PROC_MAC_LABEL.E_PROCESSORID),
            Tuple.Create("Win32_NetworkAdapterConfiguration", MacID, Main.BASEBORD_HDD_PROC_MAC_LABEL.E_MACADDRESS),
            Tuple.Create(Volume, VolumeID, Main.BASEBORD_HDD_PROC_MAC_LABEL.E_HDDLABEL)}
        ' Each step loads the control, then removes that source so that the next one is found.
        For Each [step] In steps
            Using New WmiFile(lines)
                Dim control = LoadedControl()
                Assert.Equal([step].Item2, control.P_UniqueID)
                Assert.Equal([step].Item3, control.P_UniqueID_Type)
            End Using
            lines.RemoveAll(Function(line) line.StartsWith([step].Item1))
        Next
    End Sub

    <Fact>
    Public Sub DisksAreFoundByModelSerialAndPosition()
        Dim control = LoadedControl()
        Using New WmiFile(AllSources())
            Dim serial As String = ""
            Dim drives As List(Of ModulePublic.DriveInfo) = Nothing
            Assert.True(control.M_ValidateSerialNoByModel("Disk B", serial, drives))
            Assert.Equal(DiskBID, serial)
            Assert.Equal(2, drives.Count)
            serial = ""
            Assert.False(control.M_ValidateSerialNoByModel("Disk C", serial, drives))
            Assert.Equal("", serial)
            Assert.True(control.M_ValidateSerialNoByID(DiskAID, serial, drives))
            Assert.Equal(DiskAID, serial)

            Dim model As String = ""
            Assert.Equal(DiskBID, control.M_GetHDDDSerialNoForSpecificDrive(Main.IDE_DRIVE_NUMBER.PRIMARY_SLAVE, model))
            Assert.Equal("Disk B", model)
            Assert.Equal("ABABABABAB", control.M_GetHDDDSerialNoForSpecificDrive(Main.IDE_DRIVE_NUMBER.SECONDARY_MASTER, model))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutWmiEveryIdIsTheBlankId()
        Dim control = LoadedControl()
        Dim model As String = ""
        For Each id In {control.M_GetMotherBoardSerialNo(), control.M_GetProcessorId(), control.M_GetMacAddress(), control.M_GetHDDDSerialNo(0, ""),
                        control.M_GetHDDLabelNo(Main.HDD_Drive.C), control.M_GetHDDDSerialNoForSpecificDrive(Main.IDE_DRIVE_NUMBER.PRIMARY_MASTER, model)}
            Assert.Equal("ABABABABAB", id)
        Next
    End Sub
End Class
