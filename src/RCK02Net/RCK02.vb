Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports LicenseState
Imports LicenseCodes
Imports HardwareQueries
Imports VolumeSerial
Namespace RCK02Net
''' <summary>
''' Licensing control that builds MID request codes and produces and checks activation codes of four
''' kinds. Accepted codes are stored in per-kind licence files. Every code depends on the program
''' ID, sequence and software ID held in the P_ properties, so changing any of them changes all
''' codes produced afterwards.
''' </summary>
Public Class RCK02
#Region "Global Variable"
    ''' <summary>
    ''' The P_VersionNo setter ignores assignments, so this value is fixed.
    ''' </summary>
    Dim MyVersionNo As String = "2.0"

    Event P_SoftwareIDChange()              'Change Event For P_SoftwareID Property
    Event P_UniqueIDIsAsChange()            'Change Event For P_UniqueID Property
    Event P_ProgramIDChange()               'Change Event For P_ProgramID Property
    Event P_SequenceChange()                'Change Event For P_Sequence Property
    Event P_UniqueIDSeekChange()            'Change Event For P_UniqueSeekiD Property

    Dim MyP_SoftwareID As Short = 1         'Local Copy of P_SoftwareID Property
    Dim MyP_ProgramID As String = ""        'Local Copy of P_ProgramID Property
    Dim MyP_Sequence As String = ""         'Local Copy of P_Sequence Property
    Dim MyP_UniqueSeekiD As Main.AUTO_MANUAL = Main.AUTO_MANUAL.E_AUTO_SEEK     'Local Copy of P_UniqueSeekiD Property
    Dim MyP_UniqueIDType As Main.AUTO_BASEBORD_HDD_PROC_MAC = Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK   'Local Copy of P_UniqueIDSeeUnikType Property
    Dim MySavedSoftwareID As Short

    Dim MyActCode1 As String
    Dim MyActCode2 As String
    Dim MyActCode3 As String
    Dim MyActCode4 As String

    ''' <summary>
    ''' Selects the branch each P_ setter takes. False stores values unchecked, skipping the range,
    ''' length and demo rules. True validates them and raises change events. In this class only the
    ''' design-mode path of Load sets it.
    ''' </summary>
    Public IsFormLoaded As Boolean = False
    Dim AllowNameSet As Boolean = False
    Dim AllowActSet As Boolean = False

#End Region

    Public Sub New()
        MyBase.New()

        ' This caption is also used as the message box title in the P_ProgramID setter.
        modRCKLIC.MessageTitle = "Copy Controller Ver 2.0"

        Randomize(DateAndTime.Timer * 100)
        ' Replaced by a fixed value when the properties are read during Load.
        modRCKLIC.RandomSeed = DateAndTime.Timer

        ' Until Load finishes, MyMidCode and MyActCode accept assignments. Load clears both flags,
        ' and after that their setters drop any value silently.
        AllowNameSet = True
        AllowActSet = True

        InitializeComponent()

        lblVersionName.Text = "Copy Controller Ver 2.0"

        Visible = False
    End Sub

    'LoadRCKProperty  SubRoutine Descriptin is as follow
    '1. update all Copy Controller properties as per local RCK Property Variables (Thats means as per stored property value)
    '2. calcualte/update all Global/temp Copy Controller Variables 
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811")> _
          Public Sub Load_RCKProperty()
        ' Runs the same path as the Load event. A second run reads the properties again, but
        ' MyMidCode and MyActCode keep their first values because Load has already locked their
        ' setters.
        RCK02_Load(Nothing, Nothing)
    End Sub

    Private Sub RCK02_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' In design mode IsFormLoaded is set before ReadProperties. The setters called from
        ' KPKDesignModeRun therefore run their validation, message boxes, key refresh and change
        ' events. At run time IsFormLoaded stays False here, so those setters store values without
        ' checks.
        If IsDesignmode1() Then
            IsFormLoaded = True
            Call ReadProperties()
            KPKDesignModeRun()
        Else
            Call ReadProperties()
        End If
        ' Nothing in this class sets these flags to True again, so the lock lasts for the life of
        ' the control.
        AllowNameSet = False
        AllowActSet = False
    End Sub
#Region "Copy Controller without Property code region"

    Public Sub ShowAboutBox()
        Dim frm3 As New FrmDemoScreen
        frm3.lblCopyControlerVer.Text = "Copy Controller Ver 2.0"
        frm3.LblDemoCopy.Text = ""
        frm3.ShowDialog()
        frm3.Close()
        frm3.Dispose()
        frm3 = Nothing
    End Sub

#End Region

#Region "Copy Controller Ambient Property Code Region"
    Public Property P_VersionNo() As String
        Get
            Return MyVersionNo
        End Get
        Set(ByVal Value As String)
            'Version is dropped. No set allowed from client.
        End Set
    End Property

    Public Property P_SoftwareID() As Short
        Get
            ' In demo mode callers always see 1, whatever is stored.
            If modRCKLIC.LicenseNo = 100 Then
                Return 1
            Else
                Return MyP_SoftwareID
            End If
        End Get
        Set(ByVal Value As Short)
            ' Before the control is loaded the value is stored without the 1 to 26 range check or
            ' the demo rule, so values outside that range are kept as is.
            If IsFormLoaded = False Then
                MyP_SoftwareID = Value
            Else
                If (Value < 1) Or (Value > 26) Then
                    Call MsgBox("SoftwareID Must Be Between 1 To 26", MsgBoxStyle.Exclamation, "Copy Controller Ver 2.0")
                ElseIf (modRCKLIC.LicenseNo = 100) And (Value <> 1) Then
                    ' Value is a ByVal parameter, so this assignment changes nothing stored.
                    ' MyP_SoftwareID keeps its previous value.
                    Value = 1

                    Call MsgBox("You can not change Software ID in Demo version", MsgBoxStyle.OkOnly, "Copy Controller Ver 2.0")
                Else
                    If (MyP_SoftwareID <> Value) Then
                        MyP_SoftwareID = Value
                        Call LicenseCodec.RefreshStoredRandomKeys()
                    End If
                    ' The change event fires for every accepted value, even one equal to the
                    ' current value. The stored keys are refreshed only on a real change.
                    RaiseEvent P_SoftwareIDChange()
                End If
            End If
        End Set
    End Property

    Private Property P_UniqueSeekiD() As Main.AUTO_MANUAL
        Get
            Return MyP_UniqueSeekiD
        End Get
        Set(ByVal Value As Main.AUTO_MANUAL)
            MyP_UniqueSeekiD = Value
            ' Switching to auto-seek also resets the manual ID type. A later return to manual mode
            ' starts from E_AUTOSEEK unless the type is set again.
            If (Value = Main.AUTO_MANUAL.E_AUTO_SEEK) Then MyP_UniqueIDType = Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK
            ' The hardware ID is recomputed before the stored random keys are refreshed. Both
            ' happen on every assignment, including one of the current value.
            Call UpdateUniqueKey()
            Call LicenseCodec.RefreshStoredRandomKeys()
            RaiseEvent P_UniqueIDSeekChange()
        End Set
    End Property

    Private Property P_UniqueIDSeeUnikType() As Main.AUTO_BASEBORD_HDD_PROC_MAC
        Get
            ' Reading this property in auto-seek mode overwrites the stored manual type with
            ' E_AUTOSEEK, so the getter has a side effect.
            If MyP_UniqueSeekiD = Main.AUTO_MANUAL.E_AUTO_SEEK Then MyP_UniqueIDType = Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK
            Return MyP_UniqueIDType
        End Get
        Set(ByVal Value As Main.AUTO_BASEBORD_HDD_PROC_MAC)
            MyP_UniqueIDType = Value
            Call UpdateUniqueKey()
            Call LicenseCodec.RefreshStoredRandomKeys()
            RaiseEvent P_UniqueIDIsAsChange()
        End Set
    End Property

    ''' <summary>
    ''' Read-only in effect, because the setter ignores its value. The getter returns the hardware
    ''' ID last set by UpdateUniqueKey.
    ''' </summary>
    Public Property P_UniqueID() As String
        Get
            Return modRCKLIC.UniqueID
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property P_UniqueID_Type() As Main.BASEBORD_HDD_PROC_MAC_LABEL
        Get
            Return modRCKLIC.IdentifierSource
        End Get
        Set(ByVal Value As Main.BASEBORD_HDD_PROC_MAC_LABEL)

        End Set
    End Property
    'Read as Read Only
    Public Property P_GetMID1() As String
        Get
            Dim CalcuProgramIDNo, SequenceNo, MIDCode1 As String
            ' The MIDSD setting must hold exactly two characters from A to Z. Anything else,
            ' including an empty or missing setting, is replaced by a new key from RandomLetterPair
            ' and saved, so later calls reuse that key.
            Dim MidSeed As String = modRCKLIC.GetOrSaveSetting("G", "MIDSD", "")
            If Len(MidSeed) = 2 Then
                If Not (Asc(Mid(MidSeed, 1, 1)) >= Asc("A") And Asc(Mid(MidSeed, 1, 1)) <= Asc("Z") And Asc(Mid(MidSeed, 2, 1)) >= Asc("A") And Asc(Mid(MidSeed, 2, 1)) <= Asc("Z")) Then MidSeed = ""
            Else
                MidSeed = ""
            End If
            If MidSeed = "" Then
                MidSeed = LicenseCodec.RandomLetterPair()
                modRCKLIC.GetOrSaveSetting("S", "MIDSD", MidSeed)
            End If
            CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
            SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
            ' The MID carries the hardware ID and its source, so it changes when UpdateUniqueKey
            ' picks a different ID.
            MIDCode1 = LicenseCodec.EncodeSerialWithLabel(CalcuProgramIDNo, MidSeed, modRCKLIC.UniqueID, modRCKLIC.IdentifierSource, MyP_SoftwareID, modRCKLIC.LicenseNo, SequenceNo)
            Return Main.PastDasIntoString(MIDCode1, "5444", "")
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property P_ProgramID() As String
        Get
            If modRCKLIC.LicenseNo = 100 Then
                Return "0123456789ABCDEF01234567"
            Else
                ' The field holds the ShuffleKeyString(True, ...) form; passing False returns the
                ' text the setter was given.
                Return LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
            End If
        End Get
        Set(ByVal Value As String)
            If IsFormLoaded = False Then
                ' Before load the value is stored without the 24-character and hex checks, and no
                ' keys are refreshed or events raised.
                MyP_ProgramID = LicenseCodec.ShuffleKeyString(True, Value, "")
            Else
                If Len(Value) <> 24 Then
                    Call MsgBox("ProgramID Must have 24 Character (All Character of ProgramID Must be 0 To 9 OR A To F)", MsgBoxStyle.Exclamation, modRCKLIC.MessageTitle)
                ElseIf Not (modRCKLIC.IsHexString(Value)) Then
                    Call MsgBox("Invalid ProgramID !,All Character of ProgramID Must be 0 To 9 OR A To F", MsgBoxStyle.Exclamation, modRCKLIC.MessageTitle)
                ElseIf (modRCKLIC.LicenseNo = 100) And (Value <> "0123456789ABCDEF01234567") Then
                    ' As in P_SoftwareID, reassigning Value stores nothing, so MyP_ProgramID is
                    ' left unchanged.
                    Value = "0123456789ABCDEF01234567"
                    Call MsgBox("You can not change Program ID in Demo version", MsgBoxStyle.OkOnly, "Copy Controller Ver 2.0")
                Else
                    ' Comparing with the decoded current value means reassigning the same ID does
                    ' not refresh keys, repaint or raise the event. In demo mode this branch is
                    ' reached only with the demo ID, which is not stored.
                    If (modRCKLIC.LicenseNo <> 100) And (Value <> LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")) Then
                        MyP_ProgramID = LicenseCodec.ShuffleKeyString(True, Value, "")
                        Call LicenseCodec.RefreshStoredRandomKeys()
                        Refresh()
                        RaiseEvent P_ProgramIDChange()
                    End If
                End If
            End If
        End Set
    End Property

    Public Property P_LicenseNo() As String
        Get
            If modRCKLIC.LicenseNo = 100 Then
                Return "DEMO"
            Else
                ' Worked: LicenseNo 7 gives Str " 7", trimmed to "7", padded to "00007", so the
                ' result is "L00007". Only the last five characters survive: 123456 gives
                ' "L23456", and -3 gives "L000-3".
                Return "L" & Strings.Right("0000" & Trim(Str(modRCKLIC.LicenseNo)), 5)
            End If
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property P_Sequence() As String
        Get
            If modRCKLIC.LicenseNo = 100 Then
                Return "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            Else
                Return LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
            End If
        End Get
        Set(ByVal Value As String)
            If IsFormLoaded = False Then
                MyP_Sequence = LicenseCodec.ShuffleKeyString(True, Value, "")
            Else
                ' The rules are checked in this order: characters, then repeats, then a length of
                ' 26. A string failing several rules shows only the first message.
                Dim RetSeqStringIsInvalidNo As Short = LicenseCodec.ValidateKeyText(Value)
                If RetSeqStringIsInvalidNo = -1 Then
                    Call MsgBox("Invalid Sequence number. All character must be between (A to Z) OR (0 to 9) ", MsgBoxStyle.OkOnly, "Copy Controller Ver 2.0")
                ElseIf RetSeqStringIsInvalidNo = -2 Then
                    Call MsgBox("Invalid Sequence number. Any character of Sequence string must not be repeat", MsgBoxStyle.OkOnly, "Copy Controller Ver 2.0")
                ElseIf Len(Value) <> 26 Then
                    Call MsgBox("Sequence String length Must be 26 character", MsgBoxStyle.OkOnly, "Copy Controller Ver 2.0")

                ElseIf (modRCKLIC.LicenseNo = 100) And (Value <> "ABCDEFGHIJKLMNOPQRSTUVWXYZ") Then
                    ' Reassigning Value stores nothing, so MyP_Sequence is left unchanged.
                    Value = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                    Call MsgBox("You can not change Sequence no in Demo version", MsgBoxStyle.OkOnly, "Copy Controller Ver 2.0")
                Else
                    ' As with the program ID, an unchanged sequence is not stored again and raises
                    ' no event.
                    If (modRCKLIC.LicenseNo <> 100) And (Value <> LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")) Then
                        MyP_Sequence = LicenseCodec.ShuffleKeyString(True, Value, "")
                        Call LicenseCodec.RefreshStoredRandomKeys()
                        RaiseEvent P_SequenceChange()
                    End If
                End If
            End If
        End Set
    End Property
#End Region

#Region "Register Code Key Code Region"
    Public Property MyMidCode() As String
        Get
            Return modRCKLIC.PendingCode
        End Get
        Set(ByVal Value As String)
            If Not (AllowNameSet) Then
                'Nothing will chage
            Else
                modRCKLIC.PendingCode = Value
            End If
        End Set
    End Property

    Public Property MyActCode() As String
        Get
            Return modRCKLIC.SavedCode
        End Get
        Set(ByVal Value As String)
            If Not (AllowActSet) Then
                'Nothing will chage
            Else
                modRCKLIC.SavedCode = Value
            End If
        End Set
    End Property

    Public Property Set_Activation() As String
        Get
            ' Always returns an empty string, so the form opens again each time * is entered.
            Return ""
        End Get
        Set(ByVal Value As String)

            If Not (IsDesignmode1()) Then Exit Property
            ' Acts only at design time and only for the exact text *; any other value is ignored.
            If Not (Value = "*") Then Exit Property
            Dim F_Activation As New Activation.ActivationForm
            F_Activation.lblCopyControlerVer.Text = "Copy Controller Ver 2.0"

            F_Activation.ShowDialog()
            F_Activation.Dispose()
            F_Activation = Nothing
            ' After the activation form closes, the design-mode checks run again so the properties
            ' reflect the new activation state.
            KPKDesignModeRun()
        End Set
    End Property
#End Region

#Region "All Public Function"
    '*************************************************Purpose : Check and UnProtect Midcode 1 which is Provieded by Code Generator Application************************************************\\
    '*************************************************Input : pMIDCode as string, p_UniqueID, P_UniqueID_Type as Enums and Pipolprogramid is String and ForeColor of textbox as integer****************************\\
    '*************************************************Output :
    Public Function M_UnProtectMID1(ByVal pMIDCode1 As String, ByRef pUniqueID As String, ByRef pUniqueID_Type As Main.BASEBORD_HDD_PROC_MAC_LABEL, ByRef pSoftwareID As Short) As Short

        Dim CalcuProgramIDNo As String = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
        Dim SequenceNo As String = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
        ' A nonzero result means the MID was rejected, and M_GetAct1 treats it that way.
        Dim RetValue As Short = LicenseCodec.ParseSerial17(pMIDCode1, CalcuProgramIDNo, pUniqueID, pUniqueID_Type, pSoftwareID, modRCKLIC.LicenseNo, SequenceNo)
        Return RetValue
    End Function

    '*************************************************Purpose : Generate Activation Code of MIdcode Provided as String. Retrun Result as String************************************************\\
    '*************************************************Input : pMIDCode as String*******************************************************************************************************\\
    '*************************************************Output :
    Public Function M_GetAct1(ByVal pMIDCode1 As String) As String

        Dim CalcuProgramIDNo, Act48CodeStr, SequenceNo, Return_Result As String
        Dim Return_Code As Short
        Dim pUniqueID As String = ""
        Dim pSoftwareID As Short

        CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")

        Dim pUniqueID_Type As Main.BASEBORD_HDD_PROC_MAC_LABEL
        SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
        Return_Code = LicenseCodec.ParseSerial17(pMIDCode1, CalcuProgramIDNo, pUniqueID, pUniqueID_Type, pSoftwareID, modRCKLIC.LicenseNo, SequenceNo)

        If (Return_Code <> 0) Then
            ' A failed parse comes back as its number in text. Str puts a leading space before
            ' non-negative numbers, which Trim removes; -2 becomes "-2".
            Return Trim(Str(Return_Code))
        Else
            Dim SequenceNoB4Due As String
            ' Worked input: a MID starting "AB", hardware ID "X1" and software ID 3 give
            ' GenerateTwoLetterCode("ABX13"). The first two characters are taken from the MID
            ' exactly as passed in.
            SequenceNoB4Due = LicenseCodec.GenerateTwoLetterCode(Strings.Left(pMIDCode1, 2) & pUniqueID & CStr(pSoftwareID))
            Act48CodeStr = LicenseCodec.EncodeShortSerial(CalcuProgramIDNo, SequenceNoB4Due, pUniqueID, pSoftwareID, modRCKLIC.LicenseNo, SequenceNo)
            Return_Result = Main.PastDasIntoString(Act48CodeStr, "4444", "")
            Return Return_Result
        End If
    End Function

    '   Verify and UnProtect Actiovation Code provided by User which will provide by code generator Application. When Activation is correct then 
    '   Return Code =0. Then pUniqueID , pSoftwareID, pExtraCharacterWidth, pExtraCharacter parameter will return value
    '   And if passed pIsCreateRCKLIC1_DLLIfSuccess = True parameter then Ativation code will write in RCKLic1 File.
    '   and return code !=0 then all other reaurn paraer will be Null
    Public Function M_UnprotectAct1(ByVal pActivationCode1 As String, ByRef pUniqueID As String, ByRef pSoftwareID As Short, ByVal pActivationCodeFilePath As String, Optional ByRef pIsCreateRCKLIC1_DLLIfSuccess As Boolean = True) As Short
        Dim RetValue As Short
        Dim CalcuProgramIDNo, SequenceNo As String
        Dim RetUnProtSoftID As Short
        Dim RetUnProtUniqID As String = ""
        CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")

        SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
        RetValue = LicenseCodec.ParseSerial16(pActivationCode1, CalcuProgramIDNo, RetUnProtUniqID, RetUnProtSoftID, modRCKLIC.LicenseNo, SequenceNo)
        ' The outputs are copied whatever the parse result.
        pUniqueID = RetUnProtUniqID
        pSoftwareID = RetUnProtSoftID
        If RetValue = 0 Then
            If pIsCreateRCKLIC1_DLLIfSuccess Then
                ' The file is written only when the code differs from MyActCode1. Only
                ' M_GetActCode1FromRCKLIC1_DLL sets MyActCode1, so without that call first an
                ' unchanged code is written again.
                If pActivationCode1 <> MyActCode1 Then LicenseCodec.AccessLicenseFile1(False, pActivationCode1, pActivationCodeFilePath)
            End If
            If (modRCKLIC.UniqueID <> RetUnProtUniqID) Then RetValue = -4
            ' This check runs after the hardware ID check, so a code that fails both returns -5.
            If (MyP_SoftwareID <> RetUnProtSoftID) Then RetValue = -5
        End If
        Return RetValue
    End Function

    Public Function M_GetActCode1FromRCKLIC1_DLL(ByVal ActivationCodeFilePath As String) As String
        MyActCode1 = LicenseCodec.AccessLicenseFile1(True, "", ActivationCodeFilePath)
        Return MyActCode1
    End Function

#End Region


#Region "Two Programs code"
    '*****************************************************************Purpose : Store UniquID, SoftwareID And ProgramID in Midcode that is provided by User as String. Retrun Result Code. If Success then passing mid code will contain the result, Other wise will be nothing******************\\
    '*****************************************************************Input : pMIDCode As String with ByRef, pExtraCharacter As String=AAA*******************************************************************************************************\\
    '*****************************************************************Output :
    Public Function P_GetMID2(ByRef pMIDCode As String, Optional ByVal pExtraCharacter As String = "AAA") As Short
        pMIDCode = ""
        ' Both error returns leave pMIDCode empty.
        If (Len(pExtraCharacter) <> 3) Then Return -1     'Invalid DesciptCode Length
        If Not (LicenseCodec.IsUpperLetterCode(pExtraCharacter)) Then Return -2

        Dim CalcuProgramIDNo, MidSeed, SequenceNo, MIDCode2 As String

        ' Uses its own MIDSD2 setting with the same two-letter rule as P_GetMID1, so each kind
        ' keeps a separate key.
        MidSeed = modRCKLIC.GetOrSaveSetting("G", "MIDSD2", "")
        If Len(MidSeed) = 2 Then
            If Not (LicenseCodec.IsUpperLetterCode(MidSeed)) Then MidSeed = ""
        Else
            MidSeed = ""
        End If
        If MidSeed = "" Then
            MidSeed = LicenseCodec.RandomLetterPair()
            modRCKLIC.GetOrSaveSetting("S", "MIDSD2", MidSeed)
        End If
        CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
        SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
        MIDCode2 = LicenseCodec.EncodeSerialWithSuffix(CalcuProgramIDNo, MidSeed, modRCKLIC.UniqueID, modRCKLIC.IdentifierSource, MyP_SoftwareID, modRCKLIC.LicenseNo, SequenceNo, pExtraCharacter)
        pMIDCode = Main.PastDasIntoString(MIDCode2, "5555", "")
        Return 0
    End Function


    '********************************************Purpose : Check and UnProtect Midcode 2 which is Provieded by Code Generator Application************************************************\\
    '********************************************Input : pMIDCode as string, p_UniqueID, P_UniqueID_Type as Enums and Pipolprogramid is String and ForeColor of textbox as integer****************************\\
    '********************************************Output :
    Public Function M_UnProtectMID2(ByVal pMIDCode2 As String, ByRef pUniqueID As String, ByRef pUniqueID_Type As Main.BASEBORD_HDD_PROC_MAC_LABEL, ByRef pSoftwareID As Short, ByRef pExtraCharacter As String) As Short

        Dim CalcuProgramIDNo As String = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
        Dim SequenceNo As String = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
        Return LicenseCodec.ParseSerial20(pMIDCode2, CalcuProgramIDNo, pUniqueID, pUniqueID_Type, pSoftwareID, pExtraCharacter, modRCKLIC.LicenseNo, SequenceNo)
    End Function

    '********************************************Purpose : Generate Activation Code of MIdcode Provided as String. Retrun Result as String************************************************\\
    '********************************************Input : pMIDCode as String*******************************************************************************************************\\
    '********************************************Output :
    Public Function M_GetAct2(ByVal pMIDCode2 As String, Optional ByVal pExtraCharacter As String = "AAA") As String
        Dim CalcuProgramIDNo, Act48CodeStr, SeqNoB4Due, SequenceNo As String
        Dim Return_Code As Short
        Dim pSoftwareID As Short
        Dim pUniqueID As String = ""
        Dim pExtraCharacterRet As String = ""
        Dim pUniqueID_Type As Main.BASEBORD_HDD_PROC_MAC_LABEL
        If Len(pExtraCharacter) <> 3 Then
            Return "-4"
        ElseIf Not ((Mid(pExtraCharacter, 1, 1) >= "A" And Mid(pExtraCharacter, 1, 1) <= "Z") And (Mid(pExtraCharacter, 2, 1) >= "A" And Mid(pExtraCharacter, 2, 1) <= "Z") And (Mid(pExtraCharacter, 3, 1) >= "A" And Mid(pExtraCharacter, 3, 1) <= "Z")) Then
            Return "-5"
        Else

            CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
            SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
            ' The extra characters parsed from the MID are discarded. The activation code carries
            ' the pExtraCharacter given to this call.
            Return_Code = LicenseCodec.ParseSerial20(pMIDCode2, CalcuProgramIDNo, pUniqueID, pUniqueID_Type, pSoftwareID, pExtraCharacterRet, modRCKLIC.LicenseNo, SequenceNo)
            If (Return_Code <> 0) Then Return Trim(Str(Return_Code))
            SeqNoB4Due = LicenseCodec.GenerateTwoLetterCode(Strings.Left(pMIDCode2, 2) & pUniqueID & CStr(pSoftwareID))
            Act48CodeStr = LicenseCodec.EncodeSerialPadded(CalcuProgramIDNo, SeqNoB4Due, pUniqueID, pSoftwareID, pExtraCharacter, modRCKLIC.LicenseNo, SequenceNo)
            Return Main.PastDasIntoString(Act48CodeStr, "4555", "")
        End If
    End Function

    '*********************Purpose : Verify and UnProtect Actiovation Code provided by User which will provide by code generator Application. When Activation is correct then Return Code =0. Then pUniqueID , pSoftwareID, pExtraCharacterWidth, pExtraCharacter parameter will return value**********************************\\
    '*********************And if passed pIsCreateRCKLIC2_DLLIfSuccess = True parameter then Ativation code will write in RCKLic2 File.*************************************************************\\
    '*********************and return code !=0 then all other reaurn paraer will be Null************************\\
    '*********************Input : pActivationCode244As String, ByRef  pUniqueID As String, ByRef pSoftwareID As Byte, ByRef pExtraCharacter As String, ByVal pActivationCodeFilePath As String, Optional ByRef pIsCreateRCKLIC2_DLLIfSuccess As Boolean = True)************************\\
    '*********************Output :
    Public Function M_UnprotectAct2(ByVal pActivationCode2 As String, ByRef pUniqueID As String, ByRef pSoftwareID As Short, ByRef pExtraCharacter As String, ByVal pActivationCodeFilePath As String, Optional ByRef pIsCreateRCKLIC2_DLLIfSuccess As Boolean = True) As Short
        Dim RetValue As Short
        Dim CalcuProgramIDNo, SequenceNo As String
        Dim RetUnProtSoftID As Short
        Dim RetUnProtUniqID As String = ""
        CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
        SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
        RetValue = LicenseCodec.ParseSerial19(pActivationCode2, CalcuProgramIDNo, RetUnProtUniqID, RetUnProtSoftID, pExtraCharacter, modRCKLIC.LicenseNo, SequenceNo)
        pUniqueID = RetUnProtUniqID
        pSoftwareID = RetUnProtSoftID
        If RetValue = 0 Then
            If pIsCreateRCKLIC2_DLLIfSuccess Then
                ' As in M_UnprotectAct1, the write is skipped only when the code equals
                ' MyActCode2, which M_GetActCode2FromRCKLIC2_DLL sets.
                If pActivationCode2 <> MyActCode2 Then LicenseCodec.AccessLicenseFile2(False, pActivationCode2, pActivationCodeFilePath)
            End If


            If (modRCKLIC.UniqueID <> RetUnProtUniqID) Then RetValue = -4
            If (MyP_SoftwareID <> RetUnProtSoftID) Then RetValue = -5
        End If
        Return RetValue
    End Function

    Public Function M_GetActCode2FromRCKLIC2_DLL(ByVal ActivationCodeFilePath As String) As String
        MyActCode2 = LicenseCodec.AccessLicenseFile2(True, "", ActivationCodeFilePath)
        Return MyActCode2
    End Function

#End Region


#Region "Three Programs code"
    '*********************Purpose : Store UniquID, SoftwareID And ProgramID in Midcode that is provided by User as String. Retrun Result Code. If Success then passing mid code will contain the result, Other wise will be nothing ***************************************\\
    '*********************Input : pMIDCode As String with ByRef, pExtraCharacter As String***************************************************************************************************************************************\\
    '*********************Output :
    Public Function P_GetMID3(ByRef pMIDCode As String, ByVal pExtraCharacter As String) As Short
        pMIDCode = ""
        If (Len(pExtraCharacter) <> 20) Then Return -1     'Invalid DesciptCode Length
        If Not (LicenseCodec.IsUpperLetterCode(pExtraCharacter)) Then Return -2

        Dim CalcuProgramIDNo, MidSeed, SequenceNo, MIDCode3 As String

        ' Separate MIDSD3 key, with the same two-letter rule.
        MidSeed = modRCKLIC.GetOrSaveSetting("G", "MIDSD3", "")
        If Len(MidSeed) = 2 Then
            If Not (LicenseCodec.IsUpperLetterCode(MidSeed)) Then MidSeed = ""
        Else
            MidSeed = ""
        End If
        If MidSeed = "" Then
            MidSeed = LicenseCodec.RandomLetterPair()
            modRCKLIC.GetOrSaveSetting("S", "MIDSD3", MidSeed)
        End If
        CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
        SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
        ' Unlike kinds 1 and 2, no hardware ID is passed in. MID3 and its activation code are
        ' therefore not tied to modRCKLIC.UniqueID.
        MIDCode3 = LicenseCodec.EncodeLongSerial(CalcuProgramIDNo, MidSeed, modRCKLIC.LicenseNo, MyP_SoftwareID, SequenceNo, pExtraCharacter)
        pMIDCode = Main.PastDasIntoString(MIDCode3, "65555", "")
        Return 0
    End Function


    '********************************************Purpose : Unprotect or Check Midcode 3 which is Provieded by user************************************************\\
    '********************************************Input : pMIDCode as string, ByRef pSoftwareID As Byte, ByRef pExtraCharacter As String, pExtraCharacterWidth As Byte****************************\\
    '********************************************Output :
    Public Function M_UnProtectMID3(ByVal pMIDCode As String, ByRef pSoftwareID As Short, ByRef pExtraCharacter As String) As Short

        Dim CalcuProgramIDNo As String = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
        Dim SequenceNo As String = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
        Return LicenseCodec.ParseSerial26(pMIDCode, CalcuProgramIDNo, pSoftwareID, pExtraCharacter, modRCKLIC.LicenseNo, SequenceNo)
    End Function

    '********************************************Purpose : Generate Activation Code of MIdcode Provided as String. Retrun Result as String************************************************\\
    '********************************************Input : pMIDCode as String*******************************************************************************************************\\
    '********************************************Output :
    Public Function M_GetAct3(ByVal pMIDCode As String, ByVal pExtraCharacter As String) As String
        Dim CalcuProgramIDNo, Act48CodeStr, SeqNoB4Due, TestStr, SequenceNo As String
        Dim Return_Code As Short
        Dim pSoftwareID As Short
        If Len(pExtraCharacter) <> 20 Then
            Return "-4"
        ElseIf Not LicenseCodec.IsUpperLetterCode(pExtraCharacter) Then
            Return "-5"
        Else
            TestStr = ""

            CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
            SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
            Return_Code = LicenseCodec.ParseSerial26(pMIDCode, CalcuProgramIDNo, pSoftwareID, TestStr, modRCKLIC.LicenseNo, SequenceNo)
            If (Return_Code <> 0) Then Return Trim(Str(Return_Code))
            ' The two-letter code therefore uses only the MID prefix and software ID. A MID
            ' starting "AB" with software ID 3 gives the input "AB3".
            SeqNoB4Due = LicenseCodec.GenerateTwoLetterCode(Strings.Left(pMIDCode, 2) & CStr(pSoftwareID))
            Act48CodeStr = LicenseCodec.EncodePrefixedSerial(CalcuProgramIDNo, SeqNoB4Due, pSoftwareID, pExtraCharacter, modRCKLIC.LicenseNo, SequenceNo)
            Return Main.PastDasIntoString(Act48CodeStr, "75555", "")
        End If
    End Function

    '*********************Purpose : Verify and UnProtect Actiovation Code provided by User which will provide by code generator Application. When Activation is correct then Return Code =0. Then pSoftwareID, pExtraCharacterWidth, pExtraCharacter parameter will return value********************************************\\
    '*********************And if passed pIsCreateRCKLIC3_DLLIfSuccess = True parameter then Ativation code will write in RCKLic3 File.***********************************************************\\
    '*********************and return code !=0 then all other reaurn paraer will be Null**************************************************************************************************\\
    '*********************Input : pActivationCode243As String, ByRef pSoftwareID As Byte, ByRef pExtraCharacter As String, pExtraCharacterWidth As Byte, pActivationCodeFilePath As String, Optional ByRef pIsCreateRCKLIC3_DLLIfSuccess As Boolean = True) As Short************************************************************************\\
    '*********************Output :   20110412
    Public Function M_UnprotectAct3(ByVal pActivationCode As String, ByRef pSoftwareID As Short, ByRef pExtraCharacter As String, ByVal pActivationCodeFilePath As String, Optional ByRef pIsCreateRCKLIC3_DLLIfSuccess As Boolean = True) As Short
        Dim RetValue As Short 'Function
        Dim CalcuProgramIDNo, SequenceNo As String
        Dim RetUnProtSoftID As Short

        CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
        SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
        RetValue = LicenseCodec.ParseSerial27(pActivationCode, CalcuProgramIDNo, RetUnProtSoftID, pExtraCharacter, modRCKLIC.LicenseNo, SequenceNo)
        pSoftwareID = RetUnProtSoftID
        If RetValue = 0 Then
            If pIsCreateRCKLIC3_DLLIfSuccess Then
                If (pActivationCode <> MyActCode3) Then
                    Call LicenseCodec.AccessLicenseFileByIndex(False, pActivationCode, pActivationCodeFilePath, 3, Len(pActivationCode))
                End If

            End If
            ' Kind 3 has no hardware ID check. Here -4 means a software ID mismatch, whereas for
            ' kinds 1 and 2 -4 means a hardware ID mismatch.
            If (MyP_SoftwareID <> RetUnProtSoftID) Then RetValue = -4
        End If
        Return Trim(Str(RetValue))
    End Function

    Public Function M_GetActCode3FromRCKLIC3_DLL(ByVal ActivationCodeFilePath As String) As String
        ' Reads back a fixed width of 31 characters, whereas writing uses the length of the code
        ' passed in.
        MyActCode3 = LicenseCodec.AccessLicenseFileByIndex(True, "", ActivationCodeFilePath, 3, 31)
        Return MyActCode3
    End Function

#End Region

#Region "Four Programs code"
    ''' <summary>
    ''' Store UniquID, SoftwareID And ProgramID in Midcode that is provided by User as String. Retrun Result Code. If Success then passing mid code will contain the result, Other wise will be nothing
    ''' </summary>
    ''' <param name="pMIDCode">MIDCode</param>
    ''' <param name="pExtraCharacter">Extra Character which is provided by User as String and Lenght of pExtraCharacter Parameter must matched with pExtraCharacterWidth parameter</param>
    ''' <param name="pExtraCharacterWidth">Length of Extra Character Provided by User. Grater then Zero</param>
    ''' <returns>Return New Midcode String and Return value as arranged below
    ''' 0=Success
    '''-1=Invalid ExtraCharacter Length
    '''-2=Invalid ExtraCharacter Length must be in Hex or Decimal Number
    '''-3= Insufficient Space in MIDCode
    '''-4= Some internal Error. Send this midcode to RCK designer for resolved of error</returns>
    ''' <remarks></remarks>
    Public Function P_GetMID4(ByRef pMIDCode As String, ByVal pExtraCharacter As String, ByVal pExtraCharacterWidth As String) As Short

        pMIDCode = ""
        Dim RetValue As Short
        Dim RetProcCode As Integer
        If (Len(pExtraCharacter) <> pExtraCharacterWidth) Then
            RetValue = -1     'Invalid DesciptCode Length
        ElseIf Not (LicenseCodec.IsUpperLetterCode(pExtraCharacter)) Then
            RetValue = -2
        Else
            Dim CalcuProgramIDNo, MidSeed, SequenceNo, MIDCode4 As String

            MidSeed = modRCKLIC.GetOrSaveSetting("G", "MIDSD4", "")
            If Len(MidSeed) = 2 Then
                If Not (LicenseCodec.IsUpperLetterCode(MidSeed)) Then MidSeed = ""
            Else
                MidSeed = ""
            End If
            If MidSeed = "" Then
                MidSeed = LicenseCodec.RandomLetterPair()
                modRCKLIC.GetOrSaveSetting("S", "MIDSD4", MidSeed)
            End If
            CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
            SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")

            MIDCode4 = LicenseCodec.EncodeFixedWidthSerial(CalcuProgramIDNo, MidSeed, modRCKLIC.LicenseNo, MyP_SoftwareID, SequenceNo, pExtraCharacter, pExtraCharacterWidth, RetProcCode)
            ' Unlike the other kinds, MID4 is returned without a dash mask. It is handed back even
            ' when RetProcCode reports an error.
            pMIDCode = MIDCode4
            If RetProcCode = 0 Then
                RetValue = 0
            Else
                If RetProcCode = -1 Then
                    RetValue = -3
                End If
                If RetProcCode = -2 Then
                    RetValue = -4
                End If
            End If
        End If
        Return RetValue
    End Function

    ''' <summary>
    ''' Unprotect Midcode2 which is Provieded by user as string.
    ''' </summary>
    ''' <param name="pMIDCode">Midcode which will be provided by user as String</param>
    ''' <param name="pSoftwareID">If Midcode is unprotect successfully then function return UnProtect SoftwareID as Bytes</param>
    ''' <param name="pExtraCharacter">If Midcode is unprotect successfully then fucntion return pExtraCharacter as String </param>
    ''' <param name="pExtraCharacterWidth">If Midcode is unprotect successfully then fucntion return pExtraCharacterWidth as Bytes</param>
    ''' <returns>0 if UnProtect MIDCode is successfully with some valida data error no. as describe below</returns>
    ''' <remarks></remarks><returns>Unprotect Midcode is Succes than return 0 or any other right code 
    '''-1= Incorrect length of Midcode provided by User
    ''' or-2= Crc Check failed of Midcode provided by User 
    ''' or-3= Due process failed, Midcode may incorrect 
    ''' or-4= UniquiID of Computer is not matched
    ''' or-5= InCorrect ProgramID provided By User
    ''' or-6= SoftwareID Provided by User is not matched </returns> 
    Public Function M_UnProtectMID4(ByVal pMIDCode As String, ByRef pSoftwareID As Short, ByRef pExtraCharacter As String, ByRef pExtraCharacterWidth As Integer) As Short

        Dim CalcuProgramIDNo As String = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
        Dim RetFunValue As Short

        Dim SequenceNo As String = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
        RetFunValue = LicenseCodec.ParseVariableSerial(pMIDCode, CalcuProgramIDNo, pSoftwareID, pExtraCharacter, pExtraCharacterWidth, modRCKLIC.LicenseNo, SequenceNo)
        Return RetFunValue
    End Function


    ''' <summary>
    ''' Generate Activation Code of MIdcode Provided as String. Retrun Result as String
    ''' </summary>
    ''' <param name="pMIDCode">MIDCode</param>
    ''' <param name="pMIDExtraCharacterWidth">Length of Extra Character Provided by User in MidCode. Grater then Zero</param>
    ''' <param name="pActExtraCharacter">Activation Extra Character which is provided by User as String and Lenght of pActExtraCharacter Parameter must matched with pActExtraCharacterWidth parameter</param>
    ''' <param name="pActExtraCharacterWidth">Length of Actiovation Extra Character provided by User</param>
    ''' <returns>Activation Code as String. When return string is "-X" [- symbol with integer number] then Some Error occured
    '''-5= InValid Length of Acrivation Extra Character, Lenght of pActExtraCharacter Parameter must matched with pActExtraCharacterWidth parameter
    '''-6= InValid Activation Extra Character String, ActivationExtraCharacter String Must be hex or Decimal Number 
    '''-7= InCorrect Length of MIDCode
    '''-8= MIDCode is Changed or CRC mismatched</returns>
    Public Function M_GetAct4(ByVal pMIDCode As String, ByVal pMIDExtraCharacterWidth As Integer, ByVal pActExtraCharacter As String, ByVal pActExtraCharacterWidth As Integer) As String
        Dim CalcuProgramIDNo, Act48CodeStr, SequenceNo As String
        Dim Return_Code As Short
        Dim RetProcCode As Integer
        Dim TempMidCode4_Char As String
        Dim pSoftwareID As Short

        If Len(pActExtraCharacter) <> pActExtraCharacterWidth Then
            Return "-5"
        ElseIf Not LicenseCodec.IsUpperLetterCode(pActExtraCharacter) Then
            Return "-6"
        Else
            TempMidCode4_Char = ""

            CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")

            SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")

            ' The MID's extra characters are read using the width the caller passes, then
            ' discarded. Only the software ID is used below.
            Return_Code = LicenseCodec.ParseVariableSerial(pMIDCode, CalcuProgramIDNo, pSoftwareID, TempMidCode4_Char, pMIDExtraCharacterWidth, modRCKLIC.LicenseNo, SequenceNo)



            If (Return_Code <> 0) Then
                Return Trim(Str(Return_Code))
            End If

            Dim Seq_Uniq_SoftLevi As String

            ' Worked: a MID starting "AB" gives "BA". Unlike kinds 1 to 3, no
            ' GenerateTwoLetterCode call is made for kind 4.
            Seq_Uniq_SoftLevi = StrReverse(Mid(pMIDCode, 1, 2))

            Act48CodeStr = LicenseCodec.EncodeVariableWidthSerial(CalcuProgramIDNo, Seq_Uniq_SoftLevi, pSoftwareID, pActExtraCharacter, pActExtraCharacterWidth, modRCKLIC.LicenseNo, SequenceNo, RetProcCode)
            M_GetAct4 = Act48CodeStr
            ' Encoder code -1 becomes "-7" and -2 becomes "-8", replacing the code text assigned
            ' above.
            If RetProcCode <> 0 Then
                If RetProcCode = -1 Then
                    M_GetAct4 = "-7"
                End If
                If RetProcCode = -2 Then
                    M_GetAct4 = "-8"
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Verify and UnProtect Actiovation Code provided by User which will provide by code generator Application. When Activation is correct then Return Code =0. Then pUniqueID , pSoftwareID, pExtraCharacterWidth, pExtraCharacter parameter will return value
    ''' </summary>
    ''' <param name="pActivationCode">Activtion ond n maximum 48 character which is provided by User</param>
    ''' <param name="pSoftwareID">If activation successfully UnPrtect then it will provide SoftwareID as byte</param>
    ''' <param name="pExtraCharacter">If activation successfully UnPrtect then it will provide Extra character which is provided by User while generate Activation cose, as String</param>
    ''' <param name="pExtraCharacterWidth">Length ot Extra character Extra character which is provided by User while generate Activation cose</param>
    ''' <param name="pActivationCodeFilePath">File Path to open or create RCKLIC4.DLL file at run-time. it is optional parameter</param>
    ''' <param name="pIsCreateRCKLIC4_DLLIfSuccess">Create RCKLIC4.DLL file at run-time if function return 0 ie Success</param>
    ''' <returns>When all process is right then return 0 . when return no below 0 then Some Error occured as below
    ''' ---1 Incorrect ActivationLength Provided by User
    '''---2 Some Internal Error
    '''---3 Invalid Extra Characater provided by user
    '''---4 When UnProtect SoftwareID and SoftwareID are not matched
    ''' </returns>
    Public Function M_UnprotectAct4(ByVal pActivationCode As String, ByRef pSoftwareID As Short, ByRef pExtraCharacter As String, ByVal pExtraCharacterWidth As Integer, ByVal pActivationCodeFilePath As String, Optional ByRef pIsCreateRCKLIC4_DLLIfSuccess As Boolean = True) As Short
        Dim RetValue As Short 'Function
        Dim CalcuProgramIDNo, SequenceNo As String
        Dim RetUnProtSoftID As Short

        CalcuProgramIDNo = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")

        SequenceNo = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")
        RetValue = LicenseCodec.ParsePrefixedVariableSerial(pActivationCode, CalcuProgramIDNo, RetUnProtSoftID, pExtraCharacter, pExtraCharacterWidth, modRCKLIC.LicenseNo, SequenceNo)
        pSoftwareID = RetUnProtSoftID
        If RetValue = 0 Then
            If pIsCreateRCKLIC4_DLLIfSuccess Then
                If (pActivationCode <> MyActCode4) Then
                    ' Dashes are removed before storing, and the stored width is the length
                    ' without them. M_GetActCode4FromRCKLIC4_DLL must be given that same width.
                    Call LicenseCodec.AccessLicenseFileByIndex(False, Replace(pActivationCode, "-", ""), pActivationCodeFilePath, 4, Len(Replace(pActivationCode, "-", "")))
                End If


            End If
            If (MyP_SoftwareID <> RetUnProtSoftID) Then RetValue = -4
        End If
        Return RetValue
    End Function

    '   Returns RCKLIC4.DLL as a String to the Calling procedure
    Public Function M_GetActCode4FromRCKLIC4_DLL(ByVal ActivationCodeFilePath As String, ByVal ActivationCodeWidth As Integer) As String
        ' ActivationCodeWidth must equal the dash-free length used when M_UnprotectAct4 wrote the
        ' code.
        MyActCode4 = LicenseCodec.AccessLicenseFileByIndex(True, "", ActivationCodeFilePath, 4, ActivationCodeWidth)
        Return MyActCode4


    End Function
#End Region

#Region "Get UniqueID Of System"
    Public Function M_GetMacAddress() As String
        Return HardwareIdentifiers.GetMacAddress()
    End Function

    Public Function M_GetMotherBoardSerialNo() As String
        Return HardwareIdentifiers.GetBaseBoardSerial()
    End Function

    Public Function M_GetHDDDSerialNo(ByRef Ret_IDE_DRIVE_NUMBER As Short, ByRef Ret_HDDModuleNo As String) As String
        Return HardwareIdentifiers.GetDiskSerials(False, Nothing)
    End Function

    Public Function M_GetProcessorId() As String
        Return HardwareIdentifiers.GetProcessorId()
    End Function

    Public Function M_GetHDDLabelNo(ByRef HDD_Drive1 As Main.HDD_Drive) As String
        ' The numeric value of the enum is used as a character code, so a value of 67 gives "C:\".
        Return VolumeSerialHelper.GetVolumeId(Chr(HDD_Drive1) & ":\")
    End Function

     Public Function M_GetHDDDSerialNoForSpecificDrive(ByVal Ret_IDE_DRIVE_NUMBER As Main.IDE_DRIVE_NUMBER, ByRef Ret_HDDModuleNo As String) As String
        Dim AllDriveInfo As ArrayList = Nothing
        HardwareIdentifiers.GetDiskSerials(True, AllDriveInfo)
        If AllDriveInfo Is Nothing OrElse Ret_IDE_DRIVE_NUMBER >= AllDriveInfo.Count Then Return "ABABABABAB"
        Ret_HDDModuleNo = AllDriveInfo(Ret_IDE_DRIVE_NUMBER).Model
        Return AllDriveInfo(Ret_IDE_DRIVE_NUMBER).SerialNumber
    End Function

    Public Function M_ValidateSerialNoByModel(ByVal pModel As String, ByRef pSerialNoRet As String, ByRef pDriveInfo As System.Collections.Generic.List(Of ModulePublic.DriveInfo)) As Boolean
        Return HardwareIdentifiers.FindDiskByModel(pModel, pSerialNoRet, pDriveInfo)
    End Function

    Public Function M_ValidateSerialNoByID(ByVal pID As String, ByRef pSerialNoRet As String, ByRef pDriveInfo As System.Collections.Generic.List(Of ModulePublic.DriveInfo)) As Boolean
        Return HardwareIdentifiers.FindDiskBySerial(pID, pSerialNoRet, pDriveInfo)
    End Function

#End Region

#Region "Copy Controller Functionality Code Region"
    Private Sub InitProperties()
        Call Storing_SoftwareID_Unik()
        Debug.Print("InitProperties")
    End Sub

    Private Sub Initialize()
        Debug.Print("Initialize")
    End Sub

    Private Sub ReadProperties()
        ' Keeps a copy of the software ID before Storing_SoftwareID_Unik can reset MyP_SoftwareID
        ' to 1 for demo. KPKDesignModeRun restores it from this copy when not in demo mode. When
        ' LicenseNo is already 100 the getter returns 1, so the copy is 1 as well.
        MySavedSoftwareID = P_SoftwareID
        Call Storing_SoftwareID_Unik()
        Debug.Print("ReadProperties")
    End Sub

#End Region

    ''' <summary>
    ''' Makes sure a MID and an activation code exist, checks them, and fills the program ID and
    ''' sequence. It falls back to demo values when the check fails.
    ''' </summary>
    Private Sub Storing_SoftwareID_Unik()
        Dim Mychk As Boolean = False
        Dim MyActBuil As String = ""
        Dim TestStr As String = ""

        modRCKLIC.RandomSeed = 240201
        Call UpdateUniqueKey()
        ' An empty MID is replaced by a new random one. An empty activation code is filled first
        ' from the MYACT setting, then from the licence file. After Load these assignments have no
        ' effect, because the setters are locked.
        If MyMidCode = "" Then MyMidCode = ModuleMyAct.GenMidCK()           'Get New Random Midcode for UnRegistered Software
        If MyActCode = "" Then MyActCode = modRCKLIC.GetOrSaveSetting("G", "MYACT", "")
        If MyActCode = "" Then MyActCode = modRCKLIC.ExchangeLicenseFile(True, "", False)
        ' On a failed check the MID is regenerated and the activation code reloaded once, then
        ' checked again. A second failure leads to the demo branch below.
        If Not ModuleMyAct.MyMidCalcul() Then
            MyMidCode = ModuleMyAct.GenMidCK()              'Get New Random Midcode for UnRegistered Software
            MyActCode = modRCKLIC.GetOrSaveSetting("G", "MYACT", "")
            If MyActCode = "" Then MyActCode = modRCKLIC.ExchangeLicenseFile(True, "", False)
            Mychk = ModuleMyAct.MyMidCalcul()
        Else
            Mychk = True
        End If

        ' If invalid activation code is given treat as demo.
        If Not Mychk Then
            Dim MyActnNew As New FrmDemoScreen
            MyActnNew.lblCopyControlerVer.Text = "Copy Controller Ver 2.0"

            MyActnNew.ShowDialog()
            ' These demo values are stored in the same ShuffleKeyString(True, ...) form the
            ' setters use. LicenseNo is not set to 100 on this path, so the P_ getters return
            ' these stored values rather than their demo constants.
            MyP_SoftwareID = 1
            MyP_ProgramID = LicenseCodec.ShuffleKeyString(True, "0123456789ABCDEF01234567", "")
            MyP_Sequence = LicenseCodec.ShuffleKeyString(True, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", "")
        Else
            ' A licensed run keeps an existing program ID and sequence. Only empty ones get a
            ' random program ID or the default A to Z sequence.
            If (MyP_ProgramID = "") Then MyP_ProgramID = LicenseCodec.ShuffleKeyString(True, LicenseCodec.GenerateRandomKey(0), "")
            If (MyP_Sequence = "") Then MyP_Sequence = LicenseCodec.ShuffleKeyString(True, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", "")
        End If
    End Sub

    ''' <summary>
    ''' Design-mode startup. It loads and checks the activation code, falls back to demo on failure,
    ''' and persists the code when licensed. It then pushes the stored values through the validating
    ''' setters.
    ''' </summary>
    Private Sub KPKDesignModeRun()
        Dim DashCodeStr, Act48CodeStr As String
        Dim TestStr As String = ""
        Dim MyActBuil As String = ""
        MyMidCode = ModuleMyAct.GenMidCK()              'Get New Random Midcode for Designer properties
        MyActCode = modRCKLIC.GetOrSaveSetting("G", "MYACT", "")

        If MyActCode = "" Then MyActCode = modRCKLIC.ExchangeLicenseFile(True, "", False)

        ' MyActCode is cleared before the activation form is shown, and the check is repeated
        ' afterwards. A second failure switches to demo.
        If Not ModuleMyAct.MyMidCalcul() Then
            MyActCode = ""
            Dim MyActnNew As New Activation.ActivationForm
            MyActnNew.lblCopyControlerVer.Text = "Copy Controller Ver 2.0"

            MyActnNew.ShowDialog()
            MyActnNew.Dispose()
            MyActnNew = Nothing

            If Not ModuleMyAct.MyMidCalcul() Then
                'LOAD IN DEMO VERSION
                MyP_SoftwareID = 1
                ' LicenseNo = 100 is the demo marker tested throughout this class. From here the
                ' getters return fixed demo values whatever the fields hold.
                modRCKLIC.LicenseNo = 100
                MyP_ProgramID = "0123456789ABCDEF01234567"
                MyP_Sequence = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                ' With IsFormLoaded True and demo mode set, P_SoftwareID still raises its change
                ' event. P_ProgramID and P_Sequence store nothing and raise nothing, since in demo
                ' mode their setters act only on other values. The fields keep the values assigned
                ' just above.
                P_SoftwareID = MyP_SoftwareID
                P_ProgramID = MyP_ProgramID
                P_Sequence = MyP_Sequence
            End If
            If (modRCKLIC.LicenseNo <> 100) Then
                DashCodeStr = ""
                Act48CodeStr = ""

                If (MyP_ProgramID = "") Then MyP_ProgramID = LicenseCodec.ShuffleKeyString(True, LicenseCodec.GenerateRandomKey(0), "")

                If (MyP_Sequence = "") Then
                    Call MsgBox("Invalid Sequence no exe may trace by other user", MsgBoxStyle.Critical, "Copy Controller Ver 2.0")
                    MyP_Sequence = LicenseCodec.ShuffleKeyString(True, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", "")
                End If
                ' Restores the software ID saved by ReadProperties, undoing a demo reset to 1 made
                ' earlier in the same load.
                MyP_SoftwareID = MySavedSoftwareID
            End If
        End If
        ' Whatever path ran above, the decoded sequence must pass ValidateKeyText. Any nonzero
        ' result shows a message and resets it to the default A to Z sequence.
        If (LicenseCodec.ValidateKeyText(LicenseCodec.ShuffleKeyString(False, MyP_Sequence, ""))) <> 0 Then
            Call MsgBox("Invalid Sequence No " & LicenseCodec.ShuffleKeyString(False, MyP_Sequence, ""), MsgBoxStyle.OkOnly, "Copy Controller Ver 2.0")
            MyP_Sequence = LicenseCodec.ShuffleKeyString(True, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", "")
        End If
        ' Only a licensed session writes the activation code back, both to the MYACT setting and
        ' to the licence file.
        If (modRCKLIC.LicenseNo <> 100) Then
            modRCKLIC.GetOrSaveSetting("S", "MYACT", MyActCode)
            modRCKLIC.ExchangeLicenseFile(False, MyActCode, True)

            P_SoftwareID = MyP_SoftwareID
            ' The setters take the decoded text and compare it with the current decoded value.
            ' They refresh keys and raise events only on a real change.
            P_ProgramID = LicenseCodec.ShuffleKeyString(False, MyP_ProgramID, "")
            P_Sequence = LicenseCodec.ShuffleKeyString(False, MyP_Sequence, "")


        End If
        ' Reassigning the current values still has effects. Both setters recompute the hardware
        ' ID, refresh the stored random keys and raise their change events.
        P_UniqueSeekiD = MyP_UniqueSeekiD
        P_UniqueIDSeeUnikType = MyP_UniqueIDType
        MyMidCode = modRCKLIC.PendingCode
        MyActCode = modRCKLIC.SavedCode
        Debug.Print("WriteProperties")
    End Sub

    ''' <summary>
    ''' Sets modRCKLIC.UniqueID. This is the hardware ID used by the MID1 and MID2 encoders
    ''' and compared by the kind 1 and 2 activation checks.
    ''' </summary>
    Private Sub UpdateUniqueKey()
        Dim GetUniquieID As Main.AUTO_BASEBORD_HDD_PROC_MAC
        If MyP_UniqueSeekiD = Main.AUTO_MANUAL.E_AUTO_SEEK Then
            modRCKLIC.UniqueID = modRCKLIC.ResolveHardwareId(Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK, modRCKLIC.IdentifierSource)       'Returninng Seek UniqID
        Else
            ' In manual mode a source found by DetectSetupSource takes precedence over the
            ' configured MyP_UniqueIDType. The configured type is used only when detection yields
            ' E_AUTOSEEK.
            GetUniquieID = modRCKLIC.DetectSetupSource()
            If GetUniquieID <> Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Then
                modRCKLIC.UniqueID = modRCKLIC.ResolveHardwareId(GetUniquieID, modRCKLIC.IdentifierSource)       'Returninng Seek UniqID
            Else
                modRCKLIC.UniqueID = modRCKLIC.ResolveHardwareId(MyP_UniqueIDType, modRCKLIC.IdentifierSource)       'Returninng Manually Pass UniqID
            End If
            ' When a specific source was involved, either detected or configured, and the lookup
            ' returned ABABABABAB, the ID is looked up again in auto-seek mode instead.
            If modRCKLIC.UniqueID = "ABABABABAB" And (GetUniquieID <> Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Or MyP_UniqueIDType <> Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK) Then
                modRCKLIC.UniqueID = modRCKLIC.ResolveHardwareId(Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK, modRCKLIC.IdentifierSource)
            End If
        End If
    End Sub

    Public Function IsDesignmode1() As Boolean
        Dim p1 As Process = Process.GetCurrentProcess
        ' Design mode is decided only by the host process name, trimmed and compared in upper
        ' case; any process named devenv counts.
        Dim vbenv1 As Boolean = (p1.ProcessName.ToUpper.Trim = "DEVENV") 'For Design
        p1.Dispose()
        Return vbenv1
    End Function

    ''' <summary>
    ''' Function To Reset The MidCode4
    ''' </summary>
    Public Sub ResetMIDCode4()
        ' An empty MIDSD4 fails the two-letter check in P_GetMID4. The next call there generates
        ' and saves a new key, so MIDs issued afterwards differ.
        modRCKLIC.GetOrSaveSetting("S", "MIDSD4", "")
    End Sub
End Class
End Namespace
