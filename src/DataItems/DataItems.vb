' Defines plain in-memory record types: each class keeps protected fields behind public get/set
' properties that store and return values unchanged, so no range, format or null check happens
' here, and every field reads its declared default until a caller sets it. Many records carry a
' MacNum string, and several also carry DialCode, DevType, Channel or GroupID, so callers can
' match records of different classes by equal values; the classes never compare or link them. Four
' classes override ToString to build display text, three inside Try blocks. BoxConditions is a
' separate holder of flags, values and enum conditions.
Option Explicit On 

Imports System

Namespace DataItems

'Databases
    Public Class dbCIDRinging
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        ''' <summary>
        ''' FromMin and FromMax are strings, so any range test a caller makes on them compares text
        ''' unless it converts first; ordinal comparison ranks "100" below "20". Nothing here keeps
        ''' FromMin at or below FromMax, and both start empty.
        ''' </summary>
        Protected m_FromMin As String = ""
        Protected m_FromMax As String = ""
        ''' <summary>
        ''' Destination is free text with no format rule; an empty string is the unset state and
        ''' can't be told apart from a stored empty value.
        ''' </summary>
        Protected m_Destination As String = ""

        'External Elements
        Public Property MacNum() As String
            Get
                ' Like every property getter in this file, this returns the backing field as
                ' stored: the empty-string default until set, and Nothing if a caller assigned
                ' Nothing. Callers treating MacNum as a key should not assume it is non-empty.
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                ' Like every setter in this file, this is a bare assignment, so an invalid or
                ' duplicate key is accepted silently, and a later read returns exactly what was
                ' written here.
                m_MacNum = Value

            End Set
        End Property

        Public Property FromMin() As String
            Get
                Return m_FromMin
            End Get

            Set(ByVal Value As String)

                m_FromMin = Value

            End Set
        End Property

        Public Property FromMax() As String
            Get
                Return m_FromMax
            End Get

            Set(ByVal Value As String)

                m_FromMax = Value

            End Set
        End Property

        Public Property Destination() As String
            Get
                Return m_Destination
            End Get

            Set(ByVal Value As String)

                m_Destination = Value

            End Set
        End Property
    End Class


    ''' <summary>
    ''' Pairs a DialCode with a Destination under one MacNum. Both are plain strings, so leading
    ''' zeros and spaces are kept as given, and two codes differing only in such characters are not
    ''' equal under string comparison.
    ''' </summary>
    Public Class dbCodeTrans
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        Protected m_DialCode As String = ""
        Protected m_Destination As String = ""

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property

        Public Property DialCode() As String
            Get
                Return m_DialCode
            End Get

            Set(ByVal Value As String)

                m_DialCode = Value

            End Set
        End Property

        Public Property Destination() As String
            Get
                Return m_Destination
            End Get

            Set(ByVal Value As String)

                m_Destination = Value

            End Set
        End Property
    End Class


    ''' <summary>
    ''' Holds one free-text Comments string per MacNum. Length and line breaks are not limited, and
    ''' nothing here stops two instances from carrying the same MacNum; uniqueness is up to whoever
    ''' creates them.
    ''' </summary>
    Public Class dbComments
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        Protected m_Comments As String = ""

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property

        Public Property Comments() As String
            Get
                Return m_Comments
            End Get

            Set(ByVal Value As String)

                m_Comments = Value

            End Set
        End Property
    End Class


    ''' <summary>
    ''' Describes a device type by an integer DevType, a display Description, and a required version
    ''' held as a separate major and minor integer.
    ''' </summary>
    Public Class dbDevType
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_DevType As Integer = 0
        Protected m_Description As String = ""
        ''' <summary>
        ''' Major and minor are independent integers, so a caller comparing a version pair against
        ''' them must compare major first: against a required 1.9, a pair 2.0 passes on major (2
        ''' &gt; 1) even though its minor 0 is below 9.
        ''' </summary>
        Protected m_ReqVersMajor As Integer = 0
        Protected m_ReqVersMinor As Integer = 0
        'External Elements
        Public Overrides Function ToString() As String
            ' Text conversion yields only Description, so two device types with equal descriptions
            ' look the same wherever the object is shown as text, and a fresh record shows an
            ' empty string. There is no Try here; if Description was set to Nothing, Nothing is
            ' returned.
            Return Description
        End Function
        ''' <summary>
        ''' DevType starts at 0, so a caller can't tell an unset value from a stored 0.
        ''' </summary>
        Public Property DevType() As Integer
            Get
                Return m_DevType
            End Get

            Set(ByVal Value As Integer)

                m_DevType = Value

            End Set
        End Property

        Public Property Description() As String
            Get
                Return m_Description
            End Get

            Set(ByVal Value As String)

                m_Description = Value

            End Set
        End Property
        Public Property ReqVersMajor() As Integer
            Get
                Return m_ReqVersMajor
            End Get

            Set(ByVal Value As Integer)

                m_ReqVersMajor = Value

            End Set
        End Property
        Public Property ReqVersMinor() As Integer
            Get
                Return m_ReqVersMinor
            End Get

            Set(ByVal Value As Integer)

                m_ReqVersMinor = Value

            End Set
        End Property

    End Class


    ''' <summary>
    ''' Holds one GroupID entry for a MacNum with an integer Priority and an opaque GroupData
    ''' string.
    ''' </summary>
    Public Class dbGroup
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        Protected m_GroupID As String = ""
        ''' <summary>
        ''' Priority is an Integer here, while dbInput848 keeps its Priority as a String; values
        ''' can't be copied between the two without a conversion. The default 0 is also a valid
        ''' stored value.
        ''' </summary>
        Protected m_Priority As Integer = 0
        ''' <summary>
        ''' GroupData is passed through as one string; this class neither parses nor checks it.
        ''' </summary>
        Protected m_GroupData As String = ""

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property

        Public Property GroupID() As String
            Get
                Return m_GroupID
            End Get

            Set(ByVal Value As String)

                m_GroupID = Value

            End Set
        End Property

        Public Property Priority() As Integer
            Get
                Return m_Priority
            End Get

            Set(ByVal Value As Integer)

                m_Priority = Value

            End Set
        End Property

        Public Property GroupData() As String
            Get
                Return m_GroupData
            End Get

            Set(ByVal Value As String)

                m_GroupData = Value

            End Set
        End Property

    End Class

    ''' <summary>
    ''' Flattens values from several record kinds into one row: device type and channel, group id,
    ''' box name, dial code, caller name and group data. The values are held in this instance's own
    ''' fields, so changing a dbGroup's GroupData later does not change a member built from it.
    ''' </summary>
    Public Class dbGroupMember
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        Protected m_DevType As Integer = 0
        ''' <summary>
        ''' Channel defaults to 0, the same as an explicitly stored 0, and is not range-checked
        ''' against any channel count.
        ''' </summary>
        Protected m_Channel As Integer = 0
        Protected m_GroupID As String = ""
        Protected m_BoxName As String = ""
        Protected m_DialCode As String = ""
        Protected m_CIDName As String = ""
        Protected m_GroupData As String = ""

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property
        Public Property DevType() As Integer
            Get
                Return m_DevType
            End Get

            Set(ByVal Value As Integer)

                m_DevType = Value

            End Set
        End Property
        Public Property Channel() As Integer
            Get
                Return m_Channel
            End Get

            Set(ByVal Value As Integer)

                m_Channel = Value

            End Set
        End Property
        Public Property GroupID() As String
            Get
                Return m_GroupID
            End Get

            Set(ByVal Value As String)

                m_GroupID = Value

            End Set
        End Property
        Public Property BoxName() As String
            Get
                Return m_BoxName
            End Get

            Set(ByVal Value As String)

                m_BoxName = Value

            End Set
        End Property
        Public Property DialCode() As String
            Get
                Return m_DialCode
            End Get

            Set(ByVal Value As String)

                m_DialCode = Value

            End Set
        End Property
        Public Property CIDName() As String
            Get
                Return m_CIDName
            End Get

            Set(ByVal Value As String)

                m_CIDName = Value

            End Set
        End Property
        Public Property GroupData() As String
            Get
                Return m_GroupData
            End Get

            Set(ByVal Value As String)

                m_GroupData = Value

            End Set
        End Property

    End Class

    ''' <summary>
    ''' Pairs a MacNum with a BoxName and nothing else; any test of whether an entry is present has
    ''' to compare these strings, which is case-sensitive under ordinal comparison.
    ''' </summary>
    Public Class dbIgnoreList
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        Protected m_BoxName As String = ""

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property

        Public Property BoxName() As String
            Get
                Return m_BoxName
            End Get

            Set(ByVal Value As String)

                m_BoxName = Value

            End Set
        End Property

    End Class


    ''' <summary>
    ''' All four numeric fields are raw Integers with no enum behind them, so any integer, including
    ''' negatives, is accepted for InputType and InputFunction.
    ''' </summary>
    Public Class dbInput
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        ''' <summary>
        ''' InputNum and Channel both default to 0, so a fresh record already looks like input 0 on
        ''' channel 0.
        ''' </summary>
        Protected m_InputNum As Integer = 0
        Protected m_Channel As Integer = 0
        Protected m_InputType As Integer = 0
        Protected m_InputFunction As Integer = 0

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property
        Public Property InputNum() As Integer
            Get
                Return m_InputNum
            End Get

            Set(ByVal Value As Integer)

                m_InputNum = Value

            End Set
        End Property

        Public Property Channel() As Integer
            Get
                Return m_Channel
            End Get

            Set(ByVal Value As Integer)

                m_Channel = Value

            End Set
        End Property

        Public Property InputType() As Integer
            Get
                Return m_InputType
            End Get

            Set(ByVal Value As Integer)

                m_InputType = Value

            End Set
        End Property
        Public Property InputFunction() As Integer
            Get
                Return m_InputFunction
            End Get

            Set(ByVal Value As Integer)

                m_InputFunction = Value

            End Set
        End Property
    End Class

    ''' <summary>
    ''' Per-input settings keyed by MacNum and InputNum. Unlike most records here, several fields
    ''' start with non-empty defaults, so a record built without setting them already carries those
    ''' values.
    ''' </summary>
    Public Class dbInput848
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        Protected m_InputNum As Integer = 0
        Protected m_Description As String = ""
        ''' <summary>
        ''' Priority is text with default "LO"; any string is accepted, and case matters under
        ''' ordinal comparison, so "lo" is not equal to "LO".
        ''' </summary>
        Protected m_Priority As String = "LO"
        ''' <summary>
        ''' SendState defaults to the text "CLOSED"; like Priority it is not restricted to a fixed
        ''' set of values.
        ''' </summary>
        Protected m_SendState As String = "CLOSED"
        Protected m_GroupHandshake As Boolean = False
        ''' <summary>
        ''' DestCode, DestRelay and DestGroup are three independent fields; setting DestGroup does
        ''' not clear DestRelay or DestCode, so all three can hold values at once.
        ''' </summary>
        Protected m_DestCode As String = ""
        ''' <summary>
        ''' DestRelay defaults to 0; dbRelay848Ext shows its RelayNum plus one, so if the two use
        ''' the same numbering, 0 here corresponds to "Relay 1" there.
        ''' </summary>
        Protected m_DestRelay As Integer = 0
        Protected m_DestGroup As Boolean = False

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property

        Public Property InputNum() As Integer
            Get
                Return m_InputNum
            End Get

            Set(ByVal Value As Integer)

                m_InputNum = Value

            End Set
        End Property

        Public Property Description() As String
            Get
                Return m_Description
            End Get

            Set(ByVal Value As String)

                m_Description = Value

            End Set
        End Property
        Public Property Priority() As String
            Get
                Return m_Priority
            End Get

            Set(ByVal Value As String)

                m_Priority = Value

            End Set
        End Property
        Public Property SendState() As String
            Get
                Return m_SendState
            End Get

            Set(ByVal Value As String)

                m_SendState = Value

            End Set
        End Property
        Public Property GroupHandshake() As Boolean
            Get
                Return m_GroupHandshake
            End Get

            Set(ByVal Value As Boolean)

                m_GroupHandshake = Value

            End Set
        End Property

        Public Property DestCode() As String
            Get
                Return m_DestCode
            End Get

            Set(ByVal Value As String)

                m_DestCode = Value

            End Set
        End Property

        Public Property DestRelay() As Integer
            Get
                Return m_DestRelay
            End Get

            Set(ByVal Value As Integer)

                m_DestRelay = Value

            End Set
        End Property
        Public Property DestGroup() As Boolean
            Get
                Return m_DestGroup
            End Get

            Set(ByVal Value As Boolean)

                m_DestGroup = Value

            End Set
        End Property

    End Class


    ''' <summary>
    ''' Pairs an IPAddr string with a SeqNum. Both are text, and the address is not parsed or
    ''' validated.
    ''' </summary>
    Public Class dbIPPool
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_IPAddr As String = ""
        ''' <summary>
        ''' SeqNum is a String, so sorting by it is textual: "10" sorts before "9" unless the caller
        ''' converts to a number first.
        ''' </summary>
        Protected m_SeqNum As String = ""

        'External Elements
        Public Property IPAddr() As String
            Get
                Return m_IPAddr
            End Get

            Set(ByVal Value As String)

                m_IPAddr = Value

            End Set
        End Property
        Public Property SeqNum() As String
            Get
                Return m_SeqNum
            End Get

            Set(ByVal Value As String)

                m_SeqNum = Value

            End Set
        End Property
    End Class


    ''' <summary>
    ''' Capacity data for one Model string: its DevType and counts of channels, inputs and relays,
    ''' all defaulting to 0.
    ''' </summary>
    Public Class dbModelInfo
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_Model As String = ""
        Protected m_DevType As Integer = 0
        ''' <summary>
        ''' Counts are plain Integers with no lower bound; a count of 0 is the default and also a
        ''' possible stored value, so a loop of the form 0 To Count - 1 runs no times for a fresh
        ''' record.
        ''' </summary>
        Protected m_Channels As Integer = 0
        Protected m_Inputs As Integer = 0
        Protected m_Relays As Integer = 0

        'External Elements
        Public Property Model() As String
            Get
                Return m_Model
            End Get

            Set(ByVal Value As String)

                m_Model = Value

            End Set
        End Property
        Public Property DevType() As Integer
            Get
                Return m_DevType
            End Get

            Set(ByVal Value As Integer)

                m_DevType = Value

            End Set
        End Property

        Public Property Channels() As Integer
            Get
                Return m_Channels
            End Get

            Set(ByVal Value As Integer)

                m_Channels = Value

            End Set
        End Property

        Public Property Inputs() As Integer
            Get
                Return m_Inputs
            End Get

            Set(ByVal Value As Integer)

                m_Inputs = Value

            End Set
        End Property

        Public Property Relays() As Integer
            Get
                Return m_Relays
            End Get

            Set(ByVal Value As Integer)

                m_Relays = Value

            End Set
        End Property

    End Class


    ''' <summary>
    ''' Program-wide network settings: unlike most records here it has no MacNum, so one instance
    ''' holds one set of values rather than one row per device.
    ''' </summary>
    Public Class dbNetOption
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_NetworkPort As Integer = 0
        Protected m_ControlAddress As String = ""
        ''' <summary>
        ''' TTL is a Byte, so it only holds 0 to 255; assigning a larger Integer, such as
        ''' dbSyslog.TTL, through implicit conversion raises an OverflowException in Visual Basic.
        ''' </summary>
        Protected m_TTL As Byte = 0
        Protected m_MulticastScan As Boolean = False
        ''' <summary>
        ''' MaxThreads is the only numeric field here with a non-zero default, 20, so a fresh
        ''' instance reads 20 without any setter being called.
        ''' </summary>
        Protected m_MaxThreads As Integer = 20
        ''' <summary>
        ''' FTPMode is a raw Integer with default 0 and no enum, so any integer is accepted.
        ''' </summary>
        Protected m_FTPMode As Integer = 0

        'External Elements
        Public Property NetworkPort() As Integer
            Get
                Return m_NetworkPort
            End Get

            Set(ByVal Value As Integer)

                m_NetworkPort = Value

            End Set
        End Property

        Public Property ControlAddress() As String
            Get
                Return m_ControlAddress
            End Get

            Set(ByVal Value As String)

                m_ControlAddress = Value

            End Set
        End Property

        Public Property TTL() As Byte
            Get
                Return m_TTL
            End Get

            Set(ByVal Value As Byte)

                m_TTL = Value

            End Set
        End Property

        Public Property MulticastScan() As Boolean
            Get
                Return m_MulticastScan
            End Get

            Set(ByVal Value As Boolean)

                m_MulticastScan = Value

            End Set
        End Property

        Public Property MaxThreads() As Integer
            Get
                Return m_MaxThreads
            End Get

            Set(ByVal Value As Integer)

                m_MaxThreads = Value

            End Set
        End Property

        Public Property FTPMode() As Integer
            Get
                Return m_FTPMode
            End Get

            Set(ByVal Value As Integer)

                m_FTPMode = Value

            End Set
        End Property

    End Class


    ''' <summary>
    ''' Network settings for one MacNum. Several values appear in parallel copies (Orig, File and
    ''' Edit for DHCP; File and Edit for the IP), and each copy is a separate field that must be set
    ''' on its own.
    ''' </summary>
    Public Class dbNetwork
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        ''' <summary>
        ''' The three DHCP flags are independent Booleans all starting False; setting EditDHCP never
        ''' touches OrigDHCP or FileDHCP, so a caller wanting them equal must copy each one.
        ''' </summary>
        Protected m_OrigDHCP As Boolean = False
        Protected m_FileDHCP As Boolean = False
        Protected m_EditDHCP As Boolean = False
        ''' <summary>
        ''' FileIP and EditIP are separate strings; writing EditIP leaves FileIP unchanged, so
        ''' comparing the two shows whether the edited value differs from the file value.
        ''' </summary>
        Protected m_FileIP As String = ""
        Protected m_EditIP As String = ""
        Protected m_NetMask As String = ""
        Protected m_Gateway As String = ""
        ''' <summary>
        ''' SysLogD and SysLogDIP are independent: the flag can be True with an empty address and
        ''' the reverse, since neither setter checks the other.
        ''' </summary>
        Protected m_SysLogD As Boolean = False
        Protected m_SysLogDIP As String = ""
        ''' <summary>
        ''' Port fields are Integers with no range check, so values outside the 0 to 65535 port
        ''' range are stored as given; 0 is both the default and a storable value.
        ''' </summary>
        Protected m_V1CtlPort As Integer = 0
        Protected m_V1Mcast As String = ""
        Protected m_V2CtlPort As Integer = 0
        Protected m_V2CtlMcast As String = ""
        Protected m_V2AudioPort As Integer = 0
        Protected m_V2AudioMcast As String = ""

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property

        Public Property OrigDHCP() As Boolean
            Get
                Return m_OrigDHCP
            End Get

            Set(ByVal Value As Boolean)

                m_OrigDHCP = Value

            End Set
        End Property
        Public Property FileDHCP() As Boolean
            Get
                Return m_FileDHCP
            End Get

            Set(ByVal Value As Boolean)

                m_FileDHCP = Value

            End Set
        End Property

        Public Property EditDHCP() As Boolean
            Get
                Return m_EditDHCP
            End Get

            Set(ByVal Value As Boolean)

                m_EditDHCP = Value

            End Set
        End Property
        Public Property FileIP() As String
            Get
                Return m_FileIP
            End Get

            Set(ByVal Value As String)

                m_FileIP = Value

            End Set
        End Property
        Public Property EditIP() As String
            Get
                Return m_EditIP
            End Get

            Set(ByVal Value As String)

                m_EditIP = Value

            End Set
        End Property
        Public Property NetMask() As String
            Get
                Return m_NetMask
            End Get

            Set(ByVal Value As String)

                m_NetMask = Value

            End Set
        End Property
        Public Property Gateway() As String
            Get
                Return m_Gateway
            End Get

            Set(ByVal Value As String)

                m_Gateway = Value

            End Set
        End Property
        Public Property SysLogD() As Boolean
            Get
                Return m_SysLogD
            End Get

            Set(ByVal Value As Boolean)

                m_SysLogD = Value

            End Set
        End Property
        Public Property SysLogDIP() As String
            Get
                Return m_SysLogDIP
            End Get

            Set(ByVal Value As String)

                m_SysLogDIP = Value

            End Set
        End Property

        Public Property V1CtlPort() As Integer
            Get
                Return m_V1CtlPort
            End Get

            Set(ByVal Value As Integer)

                m_V1CtlPort = Value

            End Set
        End Property
        Public Property V1Mcast() As String
            Get
                Return m_V1Mcast
            End Get

            Set(ByVal Value As String)

                m_V1Mcast = Value

            End Set
        End Property
        Public Property V2CtlPort() As Integer
            Get
                Return m_V2CtlPort
            End Get

            Set(ByVal Value As Integer)

                m_V2CtlPort = Value

            End Set
        End Property

        Public Property V2CtlMcast() As String
            Get
                Return m_V2CtlMcast
            End Get

            Set(ByVal Value As String)

                m_V2CtlMcast = Value

            End Set
        End Property
        Public Property V2AudioPort() As Integer
            Get
                Return m_V2AudioPort
            End Get

            Set(ByVal Value As Integer)

                m_V2AudioPort = Value

            End Set
        End Property
        Public Property V2AudioMcast() As String
            Get
                Return m_V2AudioMcast
            End Get

            Set(ByVal Value As String)

                m_V2AudioMcast = Value

            End Set
        End Property

    End Class


    ''' <summary>
    ''' Relay counterpart to dbInput: a MacNum with a relay number, channel and integer type and
    ''' function codes, none range-checked.
    ''' </summary>
    Public Class dbRelay
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        Protected m_RelayNum As Integer = 0
        Protected m_Channel As Integer = 0
        Protected m_RelayType As Integer = 0
        Protected m_RelayFunction As Integer = 0

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property

        Public Property RelayNum() As Integer
            Get
                Return m_RelayNum
            End Get

            Set(ByVal Value As Integer)

                m_RelayNum = Value

            End Set
        End Property

        Public Property Channel() As Integer
            Get
                Return m_Channel
            End Get

            Set(ByVal Value As Integer)

                m_Channel = Value

            End Set
        End Property

        Public Property RelayType() As Integer
            Get
                Return m_RelayType
            End Get

            Set(ByVal Value As Integer)

                m_RelayType = Value

            End Set
        End Property

        Public Property RelayFunction() As Integer
            Get
                Return m_RelayFunction
            End Get

            Set(ByVal Value As Integer)

                m_RelayFunction = Value

            End Set
        End Property

    End Class


    ''' <summary>
    ''' Per-relay settings keyed by MacNum and RelayNum; like dbInput848, several fields start with
    ''' non-empty text or non-zero defaults.
    ''' </summary>
    Public Class dbRelay848
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        Protected m_RelayNum As Integer = 0
        Protected m_Description As String = ""
        ''' <summary>
        ''' DefState defaults to the text "OPEN" and FollowCode to "OFF"; both accept any string,
        ''' and comparisons against these defaults are case-sensitive under ordinal comparison.
        ''' </summary>
        Protected m_DefState As String = "OPEN"
        Protected m_FollowCode As String = "OFF"
        Protected m_FollowRelay As Integer = 0
        ''' <summary>
        ''' MonitorInterval defaults to 250; no unit is fixed here and any Integer, including 0 or
        ''' negatives, is accepted.
        ''' </summary>
        Protected m_MonitorInterval As Integer = 250

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property

        Public Property RelayNum() As Integer
            Get
                Return m_RelayNum
            End Get

            Set(ByVal Value As Integer)

                m_RelayNum = Value

            End Set
        End Property

        Public Property Description() As String
            Get
                Return m_Description
            End Get

            Set(ByVal Value As String)

                m_Description = Value

            End Set
        End Property
        Public Property DefState() As String
            Get
                Return m_DefState
            End Get

            Set(ByVal Value As String)

                m_DefState = Value

            End Set
        End Property
        Public Property FollowCode() As String
            Get
                Return m_FollowCode
            End Get

            Set(ByVal Value As String)

                m_FollowCode = Value

            End Set
        End Property

        Public Property FollowRelay() As Integer
            Get
                Return m_FollowRelay
            End Get

            Set(ByVal Value As Integer)

                m_FollowRelay = Value

            End Set
        End Property
        Public Property MonitorInterval() As Integer
            Get
                Return m_MonitorInterval
            End Get

            Set(ByVal Value As Integer)

                m_MonitorInterval = Value

            End Set
        End Property
    End Class

    ''' <summary>
    ''' A relay seen from another device: RelayNum of the relay plus the ParentCode it belongs to,
    ''' used mainly through ToString for display text.
    ''' </summary>
    Public Class dbRelay848Ext
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        Protected m_RelayNum As Integer = 0
        Protected m_Description As String = ""
        Protected m_ParentCode As String = ""

        'External Elements
        Public Overrides Function ToString() As String
            ' strAns starts empty so that the Catch branch always has a string to return, even if
            ' the failure happens before the first assignment completes.
            Dim strAns As String = ""
            Try
                ' In Visual Basic + binds tighter than &, so m_RelayNum + 1 is added before
                ' joining, turning a zero-based number into a one-based label: ParentCode "12" and
                ' RelayNum 0 give "Code 12 - Relay 1". A ParentCode of Nothing joins as an empty
                ' string.
                strAns = "Code " & m_ParentCode & " - Relay " & m_RelayNum + 1
                ' If Description was set to Nothing, .Length throws a NullReferenceException; the
                ' Catch then returns the text already built, for example "Code 12 - Relay 1" with
                ' no description part.
                If m_Description.Length > 0 Then
                    ' With Description "Door" the example becomes "Code 12 - Relay 1 : ( Door )";
                    ' an empty description adds nothing.
                    strAns = strAns & " : ( " & m_Description & " )"
                End If
                Return strAns
            Catch ex As Exception
                Return strAns
            End Try
        End Function
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property
        Public Property RelayNum() As Integer
            Get
                Return m_RelayNum
            End Get

            Set(ByVal Value As Integer)

                m_RelayNum = Value

            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_Description
            End Get

            Set(ByVal Value As String)

                m_Description = Value

            End Set
        End Property

        Public Property ParentCode() As String
            Get
                Return m_ParentCode
            End Get

            Set(ByVal Value As String)

                m_ParentCode = Value

            End Set
        End Property
    End Class

    ''' <summary>
    ''' Summary of one relay group: its DialCode, an optional GroupName, and NumMembers and
    ''' NumConflicts counts that this class only stores and never recomputes.
    ''' </summary>
    Public Class dbRelayGroup
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_DialCode As String = ""
        Protected m_GroupName As String = ""
        ''' <summary>
        ''' The counts are not tied to any list; they stay at whatever a caller last set, so they
        ''' can disagree with the actual dbRelayGroupMems entries for the same DialCode.
        ''' </summary>
        Protected m_NumMembers As Integer = 0
        Protected m_NumConflicts As Integer = 0


        Public Overrides Function ToString() As String
            Dim strAns As String = ""
            Try
                ' A DialCode of Nothing joins as an empty string, giving "Group ", so this line
                ' itself does not throw.
                strAns = "Group " & m_DialCode
                ' GroupName set to Nothing makes .Length throw; the Catch returns the "Group "
                ' text built so far. With DialCode "500" and GroupName "Lobby" the result is
                ' "Group 500 : ( Lobby )", and with an empty name just "Group 500".
                If m_GroupName.Length > 0 Then
                    strAns = strAns & " : ( " & m_GroupName & " )"
                End If
                Return strAns
            Catch ex As Exception
                Return strAns
            End Try
        End Function
        Public Property DialCode() As String
            Get
                Return m_DialCode
            End Get

            Set(ByVal Value As String)

                m_DialCode = Value

            End Set
        End Property
        Public Property GroupName() As String
            Get
                Return m_GroupName
            End Get

            Set(ByVal Value As String)

                m_GroupName = Value

            End Set
        End Property
        Public Property NumMembers() As Integer
            Get
                Return m_NumMembers
            End Get

            Set(ByVal Value As Integer)

                m_NumMembers = Value

            End Set
        End Property
        Public Property NumConflicts() As Integer
            Get
                Return m_NumConflicts
            End Get

            Set(ByVal Value As Integer)

                m_NumConflicts = Value

            End Set
        End Property
    End Class

    ''' <summary>
    ''' Links a MacNum to a group's DialCode and GroupName; the name is a copy, so renaming the
    ''' group in a dbRelayGroup does not update entries already built.
    ''' </summary>
    Public Class dbRelayGroupEntry
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        Protected m_DialCode As String = ""
        Protected m_GroupName As String = ""

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property
        Public Property DialCode() As String
            Get
                Return m_DialCode
            End Get

            Set(ByVal Value As String)

                m_DialCode = Value

            End Set
        End Property
        Public Property GroupName() As String
            Get
                Return m_GroupName
            End Get

            Set(ByVal Value As String)

                m_GroupName = Value

            End Set
        End Property
    End Class
    ''' <summary>
    ''' One destination of a relay group, keyed by DialCode and holding a single DestCode and
    ''' DestRelay, so a group with three members needs three instances sharing the same DialCode.
    ''' </summary>
    Public Class dbRelayGroupMems
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_DialCode As String = ""
        Protected m_DestCode As String = ""
        Protected m_DestRelay As Integer = 0

        'External Elements
        Public Property DialCode() As String
            Get
                Return m_DialCode
            End Get

            Set(ByVal Value As String)

                m_DialCode = Value

            End Set
        End Property
        Public Property DestCode() As String
            Get
                Return m_DestCode
            End Get

            Set(ByVal Value As String)

                m_DestCode = Value

            End Set
        End Property
        Public Property DestRelay() As Integer
            Get
                Return m_DestRelay
            End Get

            Set(ByVal Value As Integer)

                m_DestRelay = Value

            End Set
        End Property
    End Class

    ''' <summary>
    ''' Per-dial-code address data: IPAddr, Channel and DevType, plus a NumConflicts count. No
    ''' MacNum is stored, so the DialCode string is the only value here that can be used to match
    ''' these to other records.
    ''' </summary>
    Public Class dbStaticCache
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_DialCode As String = ""
        Protected m_IPAddr As String = ""
        Protected m_Channel As Integer = 0
        Protected m_DevType As Integer = 0
        ''' <summary>
        ''' NumConflicts is only stored; nothing in this class counts duplicates, so it holds
        ''' whatever a caller last assigned, 0 by default.
        ''' </summary>
        Protected m_NumConflicts As Integer = 0

        'External Elements
        Public Property DialCode() As String
            Get
                Return m_DialCode
            End Get

            Set(ByVal Value As String)

                m_DialCode = Value

            End Set
        End Property
        Public Property IPAddr() As String
            Get
                Return m_IPAddr
            End Get

            Set(ByVal Value As String)

                m_IPAddr = Value

            End Set
        End Property
        Public Property Channel() As Integer
            Get
                Return m_Channel
            End Get

            Set(ByVal Value As Integer)

                m_Channel = Value

            End Set
        End Property
        Public Property DevType() As Integer
            Get
                Return m_DevType
            End Get

            Set(ByVal Value As Integer)

                m_DevType = Value

            End Set
        End Property
        Public Property NumConflicts() As Integer
            Get
                Return m_NumConflicts
            End Get

            Set(ByVal Value As Integer)

                m_NumConflicts = Value

            End Set
        End Property

    End Class

    ''' <summary>
    ''' Same address data as dbStaticCache, plus a MacNum and minus the conflict count, so entries
    ''' from several devices can share one DialCode and be told apart by MacNum.
    ''' </summary>
    Public Class dbStaticEntry
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        Protected m_DialCode As String = ""
        Protected m_IPAddr As String = ""
        Protected m_Channel As Integer = 0
        Protected m_DevType As Integer = 0


        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property
        Public Property DialCode() As String
            Get
                Return m_DialCode
            End Get

            Set(ByVal Value As String)

                m_DialCode = Value

            End Set
        End Property
        Public Property IPAddr() As String
            Get
                Return m_IPAddr
            End Get

            Set(ByVal Value As String)

                m_IPAddr = Value

            End Set
        End Property
        Public Property Channel() As Integer
            Get
                Return m_Channel
            End Get

            Set(ByVal Value As Integer)

                m_Channel = Value

            End Set
        End Property
        Public Property DevType() As Integer
            Get
                Return m_DevType
            End Get

            Set(ByVal Value As Integer)

                m_DevType = Value

            End Set
        End Property

    End Class

    ''' <summary>
    ''' Subnet details with a Description used for display text; SeqNum is text, so the same
    ''' textual-sort caveat as in dbIPPool applies here.
    ''' </summary>
    Public Class dbSubnet
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_Subnet As String = ""
        Protected m_Description As String = ""
        Protected m_SeqNum As String = ""
        Protected m_SubnetData As String = ""
        Protected m_NetMask As String = ""
        Protected m_Gateway As String = ""
        'Override toString()
        Public Overrides Function ToString() As String
            Try
                ' A non-empty Description puts the subnet in parentheses after it: Description
                ' "Lab" and Subnet "X" give "Lab - (X)". An empty Description returns the Subnet
                ' text alone.
                If m_Description.Length > 0 Then
                    Return (m_Description & " - (" & m_Subnet & ")")
                Else
                    Return (m_Subnet)
                End If
            Catch ex As Exception
                ' Reached when Description was set to Nothing and .Length throws; the exception is
                ' passed to ErrorLog.WriteException and the bare Subnet text is returned instead,
                ' so the display still gets a label.
                ErrorLog.WriteException(ex)
                Return m_Subnet
            End Try
        End Function
        'External Elements
        Public Property Subnet() As String
            Get
                Return m_Subnet
            End Get

            Set(ByVal Value As String)

                m_Subnet = Value

            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_Description
            End Get

            Set(ByVal Value As String)

                m_Description = Value

            End Set
        End Property
        Public Property SeqNum() As String
            Get
                Return m_SeqNum
            End Get

            Set(ByVal Value As String)

                m_SeqNum = Value

            End Set
        End Property
        Public Property SubnetData() As String
            Get
                Return m_SubnetData
            End Get

            Set(ByVal Value As String)

                m_SubnetData = Value

            End Set
        End Property
        Public Property NetMask() As String
            Get
                Return m_NetMask
            End Get

            Set(ByVal Value As String)

                m_NetMask = Value

            End Set
        End Property
        Public Property Gateway() As String
            Get
                Return m_Gateway
            End Get

            Set(ByVal Value As String)

                m_Gateway = Value

            End Set
        End Property


    End Class


    ''' <summary>
    ''' Log routing settings for one MacNum: three independent enable flags, unicast and multicast
    ''' addresses, a multicast port and a TTL.
    ''' </summary>
    Public Class dbSyslog
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_MacNum As String = ""
        ''' <summary>
        ''' The three Ctl flags are separate Booleans all starting False; any combination, including
        ''' all on or all off, can be stored.
        ''' </summary>
        Protected m_TerminalCtl As Boolean = False
        Protected m_UnicastCtl As Boolean = False
        Protected m_MulticastCtl As Boolean = False
        Protected m_UnicastIP As String = ""
        Protected m_MulticastIP As String = ""
        Protected m_MulticastPort As Integer = 0
        ''' <summary>
        ''' TTL is an Integer here but a Byte in dbNetOption, so values over 255 fit here and
        ''' overflow when converted to the other.
        ''' </summary>
        Protected m_TTL As Integer = 0

        'External Elements
        Public Property MacNum() As String
            Get
                Return m_MacNum
            End Get

            Set(ByVal Value As String)

                m_MacNum = Value

            End Set
        End Property

        Public Property TerminalCtl() As Boolean
            Get
                Return m_TerminalCtl
            End Get

            Set(ByVal Value As Boolean)

                m_TerminalCtl = Value

            End Set
        End Property

        Public Property UnicastCtl() As Boolean
            Get
                Return m_UnicastCtl
            End Get

            Set(ByVal Value As Boolean)

                m_UnicastCtl = Value

            End Set
        End Property

        Public Property MulticastCtl() As Boolean
            Get
                Return m_MulticastCtl
            End Get

            Set(ByVal Value As Boolean)

                m_MulticastCtl = Value

            End Set
        End Property

        Public Property UnicastIP() As String
            Get
                Return m_UnicastIP
            End Get

            Set(ByVal Value As String)

                m_UnicastIP = Value

            End Set
        End Property

        Public Property MulticastIP() As String
            Get
                Return m_MulticastIP
            End Get

            Set(ByVal Value As String)

                m_MulticastIP = Value

            End Set
        End Property

        Public Property MulticastPort() As Integer
            Get
                Return m_MulticastPort
            End Get

            Set(ByVal Value As Integer)

                m_MulticastPort = Value

            End Set
        End Property

        Public Property TTL() As Integer
            Get
                Return m_TTL
            End Get

            Set(ByVal Value As Integer)

                m_TTL = Value

            End Set
        End Property

    End Class


    ''' <summary>
    ''' Version data: an integer DBVersion and two free-text strings.
    ''' </summary>
    Public Class dbVersion
        '###########################
        'Database Element Definitions
        '###########################

        'Internal Elements
        Protected m_DBVersion As Integer = 0
        ''' <summary>
        ''' DBTag and ToolVers are text and start empty, so a caller comparing them treats an unset
        ''' value the same as a stored empty string.
        ''' </summary>
        Protected m_DBTag As String = ""
        Protected m_ToolVers As String = ""

        'External Elements
        Public Property DBVersion() As Integer
            Get
                Return m_DBVersion
            End Get

            Set(ByVal Value As Integer)

                m_DBVersion = Value

            End Set
        End Property

        Public Property DBTag() As String
            Get
                Return m_DBTag
            End Get

            Set(ByVal Value As String)

                m_DBTag = Value

            End Set
        End Property

        Public Property ToolVers() As String
            Get
                Return m_ToolVers
            End Get

            Set(ByVal Value As String)

                m_ToolVers = Value

            End Set
        End Property

    End Class

    'CONDITIONS CLASSES
    Public Class BoxConditions
        ''' <summary>
        ''' The Use flags start False and are separate fields from the values below; this class does
        ''' not link a Use flag to its value, so any link is up to the code that reads it.
        ''' </summary>
        Protected m_UseUpdateRequired As Boolean = False
        Protected m_UseResetRequired As Boolean = False
        Protected m_UseScanState As Boolean = False

        ''' <summary>
        ''' UpdateRequired and ResetRequired default to True and ScanState to 4, so those values are
        ''' present in a new instance even while the matching Use flags are still False.
        ''' </summary>
        Protected m_UpdateRequired As Boolean = True
        Protected m_ResetRequired As Boolean = True
        Protected m_ScanState As Integer = 4
        ''' <summary>
        ''' The two enum conditions start at AnyDevice and StateForAny; the enum types themselves
        ''' are declared outside this file.
        ''' </summary>
        Protected m_DevCondition As DevConditionTypes = DevConditionTypes.AnyDevice
        Protected m_StateCondition As StateConditionTypes = StateConditionTypes.StateForAny
        ''' <summary>
        ''' FillMacOnly defaults to False and, like every other setting here, is only stored; this
        ''' class takes no action on it.
        ''' </summary>
        Protected m_FillMacOnly As Boolean = False

        Public Property UseUpdateRequired() As Boolean
            Get
                Return m_UseUpdateRequired
            End Get

            Set(ByVal Value As Boolean)

                m_UseUpdateRequired = Value

            End Set
        End Property
        Public Property UseResetRequired() As Boolean
            Get
                Return m_UseResetRequired
            End Get

            Set(ByVal Value As Boolean)

                m_UseResetRequired = Value

            End Set
        End Property
        Public Property UseScanState() As Boolean
            Get
                Return m_UseScanState
            End Get

            Set(ByVal Value As Boolean)

                m_UseScanState = Value

            End Set
        End Property
        Public Property UpdateRequired() As Boolean
            Get
                Return m_UpdateRequired
            End Get

            Set(ByVal Value As Boolean)

                m_UpdateRequired = Value

            End Set
        End Property
        Public Property ResetRequired() As Boolean
            Get
                Return m_ResetRequired
            End Get

            Set(ByVal Value As Boolean)

                m_ResetRequired = Value

            End Set
        End Property
        Public Property ScanState() As Integer
            Get
                Return m_ScanState
            End Get

            Set(ByVal Value As Integer)

                m_ScanState = Value

            End Set
        End Property
        Public Property DevCondition() As DevConditionTypes
            Get
                Return m_DevCondition
            End Get

            Set(ByVal Value As DevConditionTypes)

                m_DevCondition = Value

            End Set
        End Property
        Public Property StateCondition() As StateConditionTypes
            Get
                Return m_StateCondition
            End Get

            Set(ByVal Value As StateConditionTypes)

                m_StateCondition = Value

            End Set
        End Property
        Public Property FillMacOnly() As Boolean
            Get
                Return m_FillMacOnly
            End Get

            Set(ByVal Value As Boolean)

                m_FillMacOnly = Value

            End Set
        End Property
    End Class

End Namespace
