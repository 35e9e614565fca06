''' <summary>
''' Holds the capability flags, input lists and volume limits that describe one device type, each
''' exposed through a plain get/set property over a protected field. Most properties just store and
''' return their value, but two read paths combine state. HasGroupMembers reports True only when
''' HasGroupCache is also set. ChannelHasAutoDest combines the HasChannelAutoDest flag with the
''' ChannelsWithAutoDest list to answer per channel. Callers fill the instance through the setters
''' and then query it; nothing is loaded or checked inside the class.
''' </summary>
Public Class clsDeviceInfo
    Protected m_DevType As Integer = 0
    Protected m_AllowWebConfig As Boolean = False
    ''' <summary>
    ''' Besides restricting channels, a Nothing or empty list makes ChannelHasAutoDest treat every
    ''' channel as having autodest, provided HasChannelAutoDest is set.
    ''' </summary>
    Protected m_ChannelsWithAutoDest As ArrayList ' list of channels with autodest, if present will only return autodest for these channels
    ''' <summary>
    ''' Master switch for ChannelHasAutoDest: while False, no channel reports autodest whatever the
    ''' list holds.
    ''' </summary>
    Protected m_HasChannelAutoDest As Boolean = False
    Protected m_HasChannelCallFwd As Boolean = False
    Protected m_HasChannelCID As Boolean = False
    Protected m_HasChannelCodec As Boolean = False
    Protected m_HasChannelInputVol As Boolean = False
    Protected m_HasChannelOutputVol As Boolean = False
    Protected m_HasChannelVOX As Boolean = False
    Protected m_HasCIDRinging As Boolean = False
    Protected m_HasCodeTranslation As Boolean = False
    ''' <summary>
    ''' Also gates the HasGroupMembers getter, so clearing this hides group members without changing
    ''' their stored value.
    ''' </summary>
    Protected m_HasGroupCache As Boolean = False
    Protected m_HasGroupMembers As Boolean = False
    Protected m_HasInputChannel As Boolean = False
    Protected m_HasInputType As Boolean = False
    Protected m_HasRelayGroups As Boolean = False
    Protected m_HasStaticCache As Boolean = False
    ''' <summary>
    ''' Created empty by the constructor; its entries are untyped objects.
    ''' </summary>
    Protected m_InputFunctions As ArrayList
    ''' <summary>
    ''' The only flag here that starts as True.
    ''' </summary>
    Protected m_ShowDeviceModel As Boolean = True
    Protected m_Use848Values As Boolean = False
    Protected m_UseHostName As Boolean = False
    ''' <summary>
    ''' All three volume values start at 0, and nothing in this class relates them or enforces
    ''' VolumeMin &lt;= VolumeMax.
    ''' </summary>
    Protected m_VolumeFactor As Integer = 0
    Protected m_VolumeMax As Integer = 0
    Protected m_VolumeMin As Integer = 0

    Public Sub New()
        Try
            ' Both lists are created here so callers can add to them right away without a Nothing
            ' check; any exception in this block is swallowed.
            Me.m_ChannelsWithAutoDest = New System.Collections.ArrayList
            Me.m_InputFunctions = New System.Collections.ArrayList
        Catch ex As Exception
        End Try
    End Sub

    Public Property DevType() As Integer
        Get
            Return m_DevType
        End Get

        Set(Value As Integer)
            m_DevType = Value
        End Set
    End Property

    Public Property AllowWebConfig() As Boolean
        Get
            Return m_AllowWebConfig
        End Get

        Set(Value As Boolean)
            m_AllowWebConfig = Value
        End Set
    End Property

    Public Property ChannelsWithAutoDest() As ArrayList
        Get
            Return m_ChannelsWithAutoDest
        End Get

        Set(Value As ArrayList)
            ' Keeps a reference to the caller's list, so later changes the caller makes to it show
            ' up in ChannelHasAutoDest; assigning Nothing makes every channel qualify once
            ' HasChannelAutoDest is True.
            m_ChannelsWithAutoDest = Value
        End Set
    End Property

    Public Property HasChannelAutoDest() As Boolean
        Get
            Return m_HasChannelAutoDest
        End Get

        Set(Value As Boolean)
            m_HasChannelAutoDest = Value
        End Set
    End Property

    Public Property HasChannelCallFwd() As Boolean
        Get
            Return m_HasChannelCallFwd
        End Get

        Set(Value As Boolean)
            m_HasChannelCallFwd = Value
        End Set
    End Property

    Public Property HasChannelCID() As Boolean
        Get
            Return m_HasChannelCID
        End Get

        Set(Value As Boolean)
            m_HasChannelCID = Value
        End Set
    End Property

    Public Property HasChannelCodec() As Boolean
        Get
            Return m_HasChannelCodec
        End Get

        Set(Value As Boolean)
            m_HasChannelCodec = Value
        End Set
    End Property

    Public Property HasChannelInputVol() As Boolean
        Get
            Return m_HasChannelInputVol
        End Get

        Set(Value As Boolean)
            m_HasChannelInputVol = Value
        End Set
    End Property

    Public Property HasChannelOutputVol() As Boolean
        Get
            Return m_HasChannelOutputVol
        End Get

        Set(Value As Boolean)
            m_HasChannelOutputVol = Value
        End Set
    End Property

    Public Property HasChannelVOX() As Boolean
        Get
            Return m_HasChannelVOX
        End Get

        Set(Value As Boolean)
            m_HasChannelVOX = Value
        End Set
    End Property

    Public Property HasCIDRinging() As Boolean
        Get
            Return m_HasCIDRinging
        End Get

        Set(Value As Boolean)
            m_HasCIDRinging = Value
        End Set
    End Property

    Public Property HasCodeTranslation() As Boolean
        Get
            Return m_HasCodeTranslation
        End Get

        Set(Value As Boolean)
            m_HasCodeTranslation = Value
        End Set
    End Property

    Public Property HasGroupCache() As Boolean
        Get
            Return m_HasGroupCache
        End Get

        Set(Value As Boolean)
            m_HasGroupCache = Value
        End Set
    End Property

    Public Property HasGroupMembers() As Boolean
        Get
            ' Suppose HasGroupMembers was set True while HasGroupCache is False: this returns
            ' False. Setting HasGroupCache True later makes the stored True visible, because the
            ' setter always stores its value.
            If m_HasGroupCache = False Then
                Return False
            End If

            Return m_HasGroupMembers
        End Get

        Set(Value As Boolean)
            m_HasGroupMembers = Value
        End Set
    End Property

    Public Property HasInputChannel() As Boolean
        Get
            Return m_HasInputChannel
        End Get

        Set(Value As Boolean)
            m_HasInputChannel = Value
        End Set
    End Property

    Public Property HasInputType() As Boolean
        Get
            Return m_HasInputType
        End Get

        Set(Value As Boolean)
            m_HasInputType = Value
        End Set
    End Property

    Public Property HasRelayGroups() As Boolean
        Get
            Return m_HasRelayGroups
        End Get

        Set(Value As Boolean)
            m_HasRelayGroups = Value
        End Set
    End Property

    Public Property HasStaticCache() As Boolean
        Get
            Return m_HasStaticCache
        End Get

        Set(Value As Boolean)
            m_HasStaticCache = Value
        End Set
    End Property

    Public Property InputFunctions() As ArrayList
        Get
            Return m_InputFunctions
        End Get

        Set(Value As ArrayList)
            ' Stores the caller's list by reference, in the same way as the ChannelsWithAutoDest
            ' setter.
            m_InputFunctions = Value
        End Set
    End Property

    Public Property ShowDeviceModel() As Boolean
        Get
            Return m_ShowDeviceModel
        End Get

        Set(Value As Boolean)
            m_ShowDeviceModel = Value
        End Set
    End Property

    Public Property Use848Values() As Boolean
        Get
            Return m_Use848Values
        End Get

        Set(Value As Boolean)
            m_Use848Values = Value
        End Set
    End Property

    Public Property UseHostName() As Boolean
        Get
            Return m_UseHostName
        End Get

        Set(Value As Boolean)
            m_UseHostName = Value
        End Set
    End Property

    Public Property VolumeFactor() As Integer
        Get
            Return m_VolumeFactor
        End Get

        Set(Value As Integer)
            m_VolumeFactor = Value
        End Set
    End Property

    Public Property VolumeMax() As Integer
        Get
            Return m_VolumeMax
        End Get

        Set(Value As Integer)
            m_VolumeMax = Value
        End Set
    End Property

    Public Property VolumeMin() As Integer
        Get
            Return m_VolumeMin
        End Get

        Set(Value As Integer)
            m_VolumeMin = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only if HasChannelAutoDest is True and either there is no channel list (Nothing
    ''' or empty) or the list contains Channel. With the flag on and list {1, 3}, channel 3 gives
    ''' True and channel 2 gives False. With an empty list, any channel gives True. With the flag
    ''' off, every channel gives False.
    ''' </summary>
    Public Function ChannelHasAutoDest(Channel As Integer) As Boolean
        Try
            Dim Result As Boolean = False

            If m_HasChannelAutoDest = True Then
                If Me.m_ChannelsWithAutoDest Is Nothing Then
                    Return True
                End If

                If Me.m_ChannelsWithAutoDest.Count = 0 Then
                    Return True
                End If

                ' ArrayList.Contains compares with Equals on boxed values, so entries must be
                ' boxed Integers. A stored Short 3 or the String "3" does not match Integer 3.
                If m_ChannelsWithAutoDest.Contains(Channel) = True Then
                    Return True
                End If
            End If

            ' Result is never changed, so this path returns False when the flag is off or when the
            ' channel is missing from a non-empty list.
            Return Result
        Catch ex As Exception
            ' Any failure during the check is reported as no autodest, not as an error.
            Return False
        End Try
    End Function
End Class
