' Holds the state of one radio interface: mode, VFO A and B frequencies, RIT/XIT, split, diversity
' and dual-receive flags, audio levels, rotor text and timing stamps, mostly in plain backing
' fields behind properties. A few setters do more than store a value. Setting VFOAFrequency calls
' setLPTPort(False) and SetRotorForms. CWSpeed and IsRadioCodec persist a changed value under a
' key built from RadioNr, and isRX stamps LastTXTime when transmit ends. CWPortSelection,
' LPTPortSelection and PTTDelay look up this radio's port in CYRETECPorts by RadioNr and return 0
' when none is found, so RadioNr should be assigned before any of these members is used.
Imports System.Threading
Imports System.ServiceProcess
Imports AlleRel.Net.AlleRelCommon
Imports System.ComponentModel

Namespace AlleRel.Net
Partial Public Class RadioInterface


    Public Event RadioInterrupt As RadioInterruptEventHandler
    Public Event UnknownResponse As UnknownResponseEventHandler
    Public Event ModeChange As ModeChangeEventHandler
    Public Event RadioDied As RadioDiedEventHandler
    Public Event DigitalXmitStopped As DigitalXmitStoppedEventHandler
    Public Event StaticCrash As StaticCrashEventHandler
    Public Event ProcessSpectrum As ProcessSpectrumEventHandler
    Public Event InitializationComplete As InitializationCompleteEventHandler

    Private mvarPort As CYRETECPort
    Private mvarRadioTimer As System.Windows.Forms.Timer
    Private mvarMode As String
    Private mvarVFOAFrequency As Double
    Private mvarVFOBFrequency As Double
    Private mvarIsBandwidthNarrow As Boolean
    Private mvarRITFrequency As Double 'This is the frequency to change in Hz. Can be negative.
    Private mvarIsRITOn As Boolean
    Private mvarIsXITOn As Boolean
    Private mvarCommString As String
    Private mvarName As String
    Private mvarIsRX As Boolean
    Private mvarIsVFOA As Boolean
    Private mvarIsSplit As Boolean
    Private mvarIsDiversity As Boolean
    Private mvarIsDualReceive As Boolean

    Private mvarRadioNr As Short
    Public IcomCnt As Byte

    Private mvarRadioInterfaceType As Short

    Private mvarFreqMgr As FrequencyManager
    Private mvarTXDelay As Short


    Private mvarRadioControlPort As PrinterPort
    Private mvarAntennaControlPort As PrinterPort

    Private mvarCmdManager As RadioCommandManager

    ''' <summary>
    ''' Stored as Integer although the IgnoreSwapsUntil and IgnorePollsUntil properties expose Long,
    ''' so the setters narrow each value they are given.
    ''' </summary>
    Private mvarIgnoreSwapsUntil As Integer
    Private mvarIgnorePollsUntil As Integer

    Private mvarTrvrOffset As Double
    Private mvarDigiOffset As Double

    Private mvarAntennaCode As Short
    Private mvarOutputMinDelay As Short

    Private mvarMicLevel As Short
    Private mvarAFGain As Short

    Private mvarMute As Boolean
    Private mvarVox As Boolean
    Private mvarIsDaxOn As Boolean

    Private mvarIsRadioCodec As Boolean

    Private mvarCurrentRotorDesc As String
    Private mvarAllRotorDesc As String

    Friend LastResponse As Long

    Private LastOutput As Long
    Private lastfreq As Double

    Private LastVFOBFreq As Double


    Private mvarCWSpeed As Short
    Private mvarRadioId As String
    Private VFOALastBand As Single
    Private VFOBLastBand As Single
    Private SetFrequencyStoredFreq As Double

    'Added for shielding set frequencies from echoed poll frequency.
    '20110218
    Public TargetRadioFrequency As Double
    Public ShieldedTargetFrequency As Double
    Public ShieldedTargetFrequencyTime As Long

    '20120624

    Private FlushBuffer As Boolean 'When PowerSDR stops sending data we need to flush the radio buffer.

    Private RadioCodecEnabled As Boolean

    Private IcomLastCmdSentTime As Long

    Public ResetRxFreq As Boolean

    Private Const SlashKeyDelayTime As Short = 550

    ' RIT/XIT needs extra time to track with slash key, there is a build up delay of sorts
    ' so we give extra grace period both preceding and anteceding the slash key.
    Private Const RITKeyDelayTime As Integer = 1100

    Private MouseWheelTuning As Long
    Private lastmousewheelevent As Long

    Private lastAccelEvent As Long
    Private Const AccelScaleFactor As Double = 0.65
    Private AccelPendingDistance As Double = 0.0
    Private AccelSmoothedInterval As Double = 1000.0
    Private AccelTargetFreq As Double = 0.0
    Private WithEvents AccelFlushTimer As System.Windows.Forms.Timer

    Public OldDisplayMyRotors As Boolean 'True: display all rotors.

    Private IgnoreNextPollVFOA As Boolean = False
    Private IgnoreNextPollVFOB As Boolean = False

    Public anFTDIIF As IcomFTDIInterface = Nothing

    Public IsRadioCommandLogging As Boolean = False

    Public LastTime As Long
    Public Property LastTXTime As Long

    Private IcomNormalTimer As Short
    Private MicSelection As Short

    Private VFOBWarning As Boolean = False

    Public Property SDRModeOffset As Double

    'Added fkey fix for second radio
    Private mvarfkeycaption As String

    Public tcpRadio As TCPRadio
    Public tcpSpectrum As TCPElecraftSpectrum

    Dim nextPSQSYUpdate As Long = 0

    ''' <summary>
    ''' Typed Object on the outside but backed by a Windows Forms Timer field, so assigning anything
    ''' other than a Timer or Nothing fails at the runtime conversion in the setter.
    ''' </summary>
    Property RadioTimer() As Object
        Get

            RadioTimer = mvarRadioTimer

        End Get
        Set(ByVal Value As Object)

            mvarRadioTimer = Value

        End Set
    End Property

    ''' <summary>
    ''' The Long value is narrowed into an Integer field; a value outside the Integer range raises
    ''' an OverflowException in the setter instead of being stored.
    ''' </summary>
    Public Property IgnorePollsUntil() As Long
        Get

            IgnorePollsUntil = mvarIgnorePollsUntil

        End Get
        Set(ByVal Value As Long)

            mvarIgnorePollsUntil = Value

        End Set
    End Property

    Public Property IgnoreSwapsUntil() As Long
        Get

            IgnoreSwapsUntil = mvarIgnoreSwapsUntil

        End Get
        Set(ByVal Value As Long)

            mvarIgnoreSwapsUntil = Value

        End Set
    End Property

    Friend Property CmdManager() As RadioCommandManager
        Get

            CmdManager = mvarCmdManager

        End Get
        Set(ByVal Value As RadioCommandManager)

            mvarCmdManager = Value

        End Set
    End Property

    Friend Property RadioControlPort() As PrinterPort
        Get

            RadioControlPort = mvarRadioControlPort

        End Get
        Set(ByVal Value As PrinterPort)

            mvarRadioControlPort = Value

        End Set
    End Property


    Friend Property AntennaControlPort() As PrinterPort
        Get

            AntennaControlPort = mvarAntennaControlPort

        End Get
        Set(ByVal Value As PrinterPort)

            mvarAntennaControlPort = Value

        End Set
    End Property

    Property TXDelay() As Short
        Get

            TXDelay = mvarTXDelay

        End Get
        Set(ByVal Value As Short)

            mvarTXDelay = Value

        End Set
    End Property

    Property CurrentRotorDesc() As String
        Get

            CurrentRotorDesc = mvarCurrentRotorDesc

        End Get
        Set(ByVal Value As String)

            mvarCurrentRotorDesc = Value

        End Set
    End Property

    Property AllRotorDesc() As String
        Get

            AllRotorDesc = mvarAllRotorDesc

        End Get
        Set(ByVal Value As String)

            mvarAllRotorDesc = Value

        End Set
    End Property

    Property CWSpeed() As Short
        Get
            ' Zero serves as "not loaded yet". The first read with a RadioNr above 0 fetches "CW
            ' Speed " & RadioNr, for example "CW Speed 2", with a default of 12 and caches it.
            ' While RadioNr is 0 nothing is loaded and 0 is returned, so a later read after
            ' RadioNr is set still loads the saved value.
            If mvarCWSpeed = 0 Then
                If RadioNr > 0 Then
                    mvarCWSpeed = GetCYRETECSetting("CW Speed " & RadioNr, 12)
                End If
            End If

            CWSpeed = mvarCWSpeed
        End Get
        Set(ByVal Value As Short)

            If Value <> mvarCWSpeed Then
                ' Only saves if the setting has been changed.
                ' This avoids the condition where after enabling
                ' radio code on an original State, you would get two settings
                ' changed messages because you change the state
                ' and mvarCWSpeed was originally set to zero and then to the
                ' original radio setting.
                SaveCYRETECSetting("CW Speed " & RadioNr, Value)
            End If
            ' The field is updated whether or not anything was saved, so a set made before the
            ' getter's lazy load compares against 0 and writes the setting even if the stored
            ' value was the same.
            mvarCWSpeed = Value
        End Set
    End Property

    Property IsRadioCodec() As Boolean
        Get
            IsRadioCodec = mvarIsRadioCodec
        End Get
        Set(ByVal Value As Boolean)

            ' Persisted under "IsRadioCodecRadio" & RadioNr only when the value changes. Unlike
            ' CWSpeed, the getter never loads this setting, so the field stays False until
            ' something assigns it.
            If Value <> mvarIsRadioCodec Then
                SaveCYRETECSetting("IsRadioCodecRadio" & RadioNr, Value)
            End If

            mvarIsRadioCodec = Value

        End Set
    End Property

    Property AntennaCode() As Short
        Get

            AntennaCode = mvarAntennaCode

        End Get
        Set(ByVal Value As Short)

            mvarAntennaCode = Value

        End Set
    End Property

    Property OutputMinDelay() As Short
        Get

            OutputMinDelay = mvarOutputMinDelay

        End Get
        Set(ByVal Value As Short)

            mvarOutputMinDelay = Value

        End Set
    End Property
    ''' <summary>
    ''' A quarter of OutputMinDelay with a floor of 5. VB's / operator yields a Double, so
    ''' OutputMinDelay 40 gives 10.0, while 12 gives 3.0 and is raised to 5. A zero or unset
    ''' OutputMinDelay also yields 5.
    ''' </summary>
    Private ReadOnly Property AccelOutputMinDelay As Double
        Get
            Return Math.Max(5, OutputMinDelay / 4)
        End Get
    End Property

    Property MicLevel() As Short
        Get

            MicLevel = mvarMicLevel

        End Get
        Set(ByVal Value As Short)
            ' A zero level is ignored, so the last nonzero microphone level survives an assignment
            ' of 0.
            If Not Value = 0 Then
                mvarMicLevel = Value

            End If
        End Set
    End Property

    Property AFGain() As Short
        Get

            AFGain = mvarAFGain

        End Get
        Set(ByVal Value As Short)
            ' A gain of 0 mutes without overwriting mvarAFGain, so the previous gain is still
            ' there when a nonzero value later unmutes. Any nonzero value clears Mute and becomes
            ' the new gain.
            If Value = 0 Then
                Mute = True
            Else
                Mute = False
                mvarAFGain = Value

            End If

        End Set
    End Property

    Property Mute() As Boolean
        Get

            Mute = mvarMute

        End Get
        Set(ByVal Value As Boolean)

            mvarMute = Value

        End Set
    End Property

    Property Vox() As Boolean
        Get

            Vox = mvarVox

        End Get
        Set(ByVal Value As Boolean)

            mvarVox = Value

        End Set
    End Property

    Property IsDaxOn() As Boolean
        Get

            IsDaxOn = mvarIsDaxOn

        End Get
        Set(ByVal Value As Boolean)

            mvarIsDaxOn = Value

        End Set
    End Property

    Property RadioInterfaceType() As Short
        Get

            RadioInterfaceType = mvarRadioInterfaceType

        End Get
        Set(ByVal Value As Short)

            mvarRadioInterfaceType = Value

        End Set
    End Property

    Property RadioNr() As Short
        Get

            RadioNr = mvarRadioNr

        End Get
        Set(ByVal Value As Short)

            mvarRadioNr = Value

        End Set
    End Property
    Property RadioID() As String
        Get

            RadioID = mvarRadioId

        End Get
        Set(ByVal Value As String)

            mvarRadioId = Value

        End Set
    End Property

    Property IsSplit() As Boolean
        Get

            IsSplit = mvarIsSplit

        End Get
        Set(ByVal Value As Boolean)

            mvarIsSplit = Value

        End Set
    End Property
    Property IsDualReceive() As Boolean
        Get

            IsDualReceive = mvarIsDualReceive

        End Get
        Set(ByVal Value As Boolean)

            mvarIsDualReceive = Value

        End Set
    End Property
    Property IsDiversity() As Boolean
        Get

            IsDiversity = mvarIsDiversity

        End Get
        Set(ByVal Value As Boolean)

            mvarIsDiversity = Value

        End Set
    End Property

    Property IsVFOA() As Boolean
        Get

            IsVFOA = mvarIsVFOA

        End Get
        Set(ByVal Value As Boolean)

            mvarIsVFOA = Value

        End Set
    End Property

    Property isRX() As Boolean
        Get

            isRX = mvarIsRX

        End Get
        Set(ByVal Value As Boolean)
            ' LastTXTime is stamped only on the change from not-RX to RX, so it marks when
            ' transmitting ended. Setting True while already in RX leaves it unchanged. Because
            ' mvarIsRX starts False, the very first assignment of True also stamps it.
            If Not mvarIsRX Then
                If Value Then
                    LastTXTime = TimeGetTime()
                End If
            End If
            mvarIsRX = Value

        End Set
    End Property

    ''' <summary>
    ''' Always the inverse of isRX, so it carries no state of its own and follows every isRX
    ''' assignment.
    ''' </summary>
    Function isTx() As Boolean
        isTx = Not isRX


    End Function

    Property name() As String
        Get

            name = mvarName

        End Get
        Set(ByVal Value As String)

            mvarName = Value

        End Set
    End Property

    Friend Property commstring() As String
        Get

            commstring = mvarCommString

        End Get
        Set(ByVal Value As String)

            mvarCommString = Value

        End Set
    End Property


    Property IsXITOn() As Boolean
        Get

            IsXITOn = mvarIsXITOn

        End Get
        Set(ByVal Value As Boolean)

            mvarIsXITOn = Value

        End Set
    End Property

    Property IsRITOn() As Boolean
        Get

            IsRITOn = mvarIsRITOn

        End Get
        Set(ByVal Value As Boolean)

            mvarIsRITOn = Value

        End Set
    End Property


    Property RITFrequency() As Double
        Get

            RITFrequency = mvarRITFrequency

        End Get
        Set(ByVal Value As Double)

            mvarRITFrequency = Value

        End Set
    End Property

    Friend Property FreqMgr() As FrequencyManager
        Get

            FreqMgr = mvarFreqMgr

        End Get
        Set(ByVal Value As FrequencyManager)

            mvarFreqMgr = Value

        End Set
    End Property


    Property IsBandwidthNarrow() As Boolean
        Get

            IsBandwidthNarrow = mvarIsBandwidthNarrow

        End Get
        Set(ByVal Value As Boolean)

            mvarIsBandwidthNarrow = Value

        End Set
    End Property

    Property Mode() As String
        Get

            Mode = mvarMode

        End Get
        Set(ByVal Value As String)

            mvarMode = Value

        End Set
    End Property

    Public Property VFOAFrequency() As Double
        Get

            VFOAFrequency = mvarVFOAFrequency

        End Get
        Set(ByVal Value As Double)

            ' The field is assigned before setLPTPort(False) and SetRotorForms run, so those calls
            ' see the new frequency if they read VFOAFrequency. VFOBFrequency's setter has no such
            ' follow-up calls.
            mvarVFOAFrequency = Value

            setLPTPort(False)

            SetRotorForms()

        End Set
    End Property

    Property TrvrOffset() As Double
        Get

            TrvrOffset = mvarTrvrOffset

        End Get
        Set(ByVal Value As Double)

            mvarTrvrOffset = Value

        End Set
    End Property

    Property DigiOffset() As Double
        Get

            DigiOffset = mvarDigiOffset

        End Get
        Set(ByVal Value As Double)

            mvarDigiOffset = Value

        End Set
    End Property

    Property VFOBFrequency() As Double
        Get

            VFOBFrequency = mvarVFOBFrequency

        End Get
        Set(ByVal Value As Double)

            mvarVFOBFrequency = Value

        End Set
    End Property

    Friend Property Port() As CYRETECPort
        Get

            Port = mvarPort

        End Get
        Set(ByVal Value As CYRETECPort)

            mvarPort = Value

        End Set
    End Property

    ' This property reports the state of the radio's PTT as reported by the radio
    ' Initialized to false on radio initialization because in my knowledge 
    ' Everbody always starts in receive when the radio is first turned on.
    ' Adding a way for the "radio" to tell us that is is transmitting because of PTT in the future
    ' should not be difficult should a need arise.
    Public Property RadioReportedTxState As Boolean = False


    Public Property FKeyCaption() As String
        Get

            FKeyCaption = mvarfkeycaption

        End Get
        Set(ByVal Value As String)

            mvarfkeycaption = Value

        End Set
    End Property

    ''' <summary>
    ''' Always returns False; no state in this class affects the result.
    ''' </summary>
    Public Function IsDead() As Boolean
        IsDead = False

    End Function

    ''' <summary>
    ''' Returns the PortNumber of the CW port mapped to RadioNr, or 0 when CYRETECPorts has no port
    ''' for it. IsNotObject is negated, so PortNumber is read only when a port object was returned.
    ''' </summary>
    Public Function CWPortSelection() As Short
        Dim p As CYRETECPort
        CWPortSelection = 0
        p = CYRETECPorts.CWPortFor(RadioNr)
        If Not IsNotObject(p) Then
            CWPortSelection = p.PortNumber
        End If

    End Function


    ''' <summary>
    ''' Same lookup pattern as CWPortSelection, but through LPTPortFor, so the CW and LPT selections
    ''' for one radio can differ. Returns 0 when no port is mapped.
    ''' </summary>
    Public Function LPTPortSelection() As Short
        Dim p As CYRETECPort
        LPTPortSelection = 0
        p = CYRETECPorts.LPTPortFor(RadioNr)
        If Not IsNotObject(p) Then
            LPTPortSelection = p.PortNumber
        End If
    End Function

    ''' <summary>
    ''' The delay is read from the CW port for RadioNr, not from the LPT port, and is 0 when no CW
    ''' port is mapped.
    ''' </summary>
    Public Function PTTDelay() As Short
        Dim p As CYRETECPort
        PTTDelay = 0
        p = CYRETECPorts.CWPortFor(RadioNr)
        If Not IsNotObject(p) Then
            PTTDelay = p.PTTDelay
        End If

    End Function

End Class
End Namespace
