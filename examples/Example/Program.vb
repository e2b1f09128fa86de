' A host's part: it creates the control, loads it behind the demo screen, then makes a kind-1 MID,
' its activation code, and checks the code, which writes RCKLIC1.DLL into the current folder.
Module Program
    <STAThread()> _
    Sub Main()
        Dim control As New RCK02Net.RCK02
        control.Load_RCKProperty()
        Console.WriteLine("Unique ID:           " & control.P_UniqueID)
        Console.WriteLine("Licence:             " & control.P_LicenseNo)

        Dim mid As String = control.P_GetMID1
        Dim activationCode As String = control.M_GetAct1(mid)
        Console.WriteLine("MID 1:               " & mid)
        Console.WriteLine("Activation code 1:   " & activationCode)

        Dim folder As String = Environment.CurrentDirectory
        Dim uniqueID As String = ""
        Dim softwareID As Short
        Console.WriteLine("Check (0 = accepted): " & control.M_UnprotectAct1(activationCode, uniqueID, softwareID, folder))
        Console.WriteLine("RCKLIC1.DLL holds:   " & control.M_GetActCode1FromRCKLIC1_DLL(folder))
    End Sub
End Module
