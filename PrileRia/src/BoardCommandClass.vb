''' <summary>
''' The relay modules the HB form can drive over the serial port. The value is the item's index in
''' the form's "继电器类型" menu (四路 first, 一路(LCUS_1) second).
''' </summary>
Public Enum RelayType
    FourWay = 0
    OneWay = 1
End Enum

''' <summary>
''' Builds one command frame for the serial relay board, in the same layout as the replies the HB
''' form checks (frmBillJXCEntryDTHB.InitData.vb, SerialPort_SerialDataReceived): a fixed head, the relay
''' tag, and a last byte that is the sum of all bytes before it, modulo 256.
''' Four-way board, 9 bytes: 00 5A 53 | relay no. | board address | state (01 on, 00 off) | 00 00 | sum.
''' One-way module (LCUS_1), 4 bytes: A0 | address | state (01 on, 00 off) | sum; its frame has no
''' room for the three-byte head.
''' </summary>
Public Class BoardCommandClass
    Public Const HEAD0 As Byte = 0
    Public Const HEAD1 As Byte = 90
    Public Const DEVICE_CLASS As Byte = 83
    Public Const HEAD_ONEWAY As Byte = &HA0

    Public Const BUFF_HEX_SIZE_FOURWAY As Byte = 9
    Public Const BUFF_HEX_SIZE_ONEWAY As Byte = 4

    Private ReadOnly _addr As Byte
    Private ReadOnly _relayType As RelayType
    Private _sendBuff As Byte()

    Public Sub New(addr As Integer, relayType As RelayType)
        _addr = CByte(addr And &HFF)
        _relayType = relayType
    End Sub

    ''' <summary>The frame built by the last CommandBitOn/CommandBitOff.</summary>
    Public ReadOnly Property SendBuffHex As Byte()
        Get
            Return _sendBuff
        End Get
    End Property

    ''' <summary>The frame as hex bytes separated by spaces, e.g. "A0 01 01 A2".</summary>
    Public ReadOnly Property SendStr As String
        Get
            If _sendBuff Is Nothing Then Return String.Empty
            Return String.Join(" ", Array.ConvertAll(_sendBuff, Function(b) b.ToString("X2")))
        End Get
    End Property

    ''' <summary>Switches relay number <paramref name="bit"/> (1-based) on.</summary>
    Public Sub CommandBitOn(bit As Integer)
        Build(bit, True)
    End Sub

    ''' <summary>Switches relay number <paramref name="bit"/> (1-based) off.</summary>
    Public Sub CommandBitOff(bit As Integer)
        Build(bit, False)
    End Sub

    Private Sub Build(bit As Integer, isOn As Boolean)
        Dim state As Byte = If(isOn, CByte(1), CByte(0))
        If _relayType = RelayType.OneWay Then
            _sendBuff = New Byte(BUFF_HEX_SIZE_ONEWAY - 1) {}
            _sendBuff(0) = HEAD_ONEWAY
            _sendBuff(1) = _addr
            _sendBuff(2) = state
        Else
            _sendBuff = New Byte(BUFF_HEX_SIZE_FOURWAY - 1) {}
            _sendBuff(0) = HEAD0
            _sendBuff(1) = HEAD1
            _sendBuff(2) = DEVICE_CLASS
            _sendBuff(3) = CByte(bit And &HFF)
            _sendBuff(4) = _addr
            _sendBuff(5) = state
        End If
        _sendBuff(_sendBuff.Length - 1) = CheckSum(_sendBuff)
    End Sub

    ''' <summary>Sum of every byte but the last, modulo 256.</summary>
    Public Shared Function CheckSum(frame As Byte()) As Byte
        Dim sum As Integer = 0
        For i As Integer = 0 To frame.Length - 2
            sum += frame(i)
        Next
        Return CByte(sum Mod 256)
    End Function
End Class
