' Stand-in for the serial communications ActiveX control (AxMSCommLib.AxMSComm). Mono's SerialPort
' cannot open a pseudo terminal here, so the cable is a loopback TCP connection: opening COM port n
' connects to MBCOMM_HOST (default localhost) at TCP port MBCOMM_PORT (default 7800) + n, where the
' MB stand-in listens.
Imports System.Net.Sockets
Imports System.Text

Namespace MSCommLib
    Public Enum HandshakeConstants
        comNone = 0
        comXOnXoff = 1
        comRTS = 2
        comRTSXOnXOff = 3
    End Enum
End Namespace

Namespace AxMSCommLib

    Public Class AxMSComm
        Inherits Control
        Implements ISupportInitialize

        ' The ANSI code page that Chr and Asc use.
        Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)
        Private Client As TcpClient
        Private ReadOnly Received As New List(Of Byte)
        Private WithEvents Poll As New Timer With {.Interval = 20}

        Public Property OcxState As AxHost.State
        Public Property CommPort As Short = 1
        Public Property Settings As String = "9600,n,8,1"
        Public Property Handshaking As MSCommLib.HandshakeConstants
        Public Property OutBufferSize As Short = 512
        Public Property DTREnable As Boolean
        Public Property CommEvent As Short
        Public Event OnComm As EventHandler

        Public Sub New()
            Visible = False
        End Sub

        Public Property PortOpen As Boolean
            Get
                Return Client IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                If value = PortOpen Then Return
                If value Then
                    Dim host As String = If(Environment.GetEnvironmentVariable("MBCOMM_HOST"), "localhost")
                    Dim port As Integer = CInt(If(Environment.GetEnvironmentVariable("MBCOMM_PORT"), "7800")) + CommPort
                    Try
                        Client = New TcpClient(host, port)
                    Catch ex As SocketException
                        Err.Raise(8002, , "Invalid port number")
                    End Try
                    Client.NoDelay = True
                    Poll.Start()
                Else
                    Poll.Stop()
                    Client.Close()
                    Client = Nothing
                    Received.Clear()
                End If
            End Set
        End Property

        ''' <summary>Takes a String (ANSI) or a Byte array and writes it to the line.</summary>
        Public WriteOnly Property Output As Object
            Set(ByVal value As Object)
                If Client Is Nothing Then Err.Raise(8018, , "Operation valid only when the port is open")
                Dim data As Byte() = If(TypeOf value Is Byte(), DirectCast(value, Byte()), Ansi.GetBytes(CStr(value)))
                Client.GetStream().Write(data, 0, data.Length)
            End Set
        End Property

        ''' <summary>The bytes received so far, as a Byte array; the buffer is emptied.</summary>
        Public ReadOnly Property Input As Object
            Get
                Dim data As Byte() = Received.ToArray()
                Received.Clear()
                Return data
            End Get
        End Property

        ' Writes complete before Output returns, so nothing waits in the buffer.
        Public ReadOnly Property OutBufferCount As Short
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property DSRHolding As Boolean
            Get
                Return PortOpen
            End Get
        End Property

        Public ReadOnly Property CTSHolding As Boolean
            Get
                Return PortOpen
            End Get
        End Property

        ' Raises OnComm with CommEvent 2 (data received) on the UI thread when bytes have arrived.
        Private Sub Poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Poll.Tick
            If Client Is Nothing OrElse Client.Available = 0 Then Return
            Dim data(Client.Available - 1) As Byte
            Dim n As Integer = Client.GetStream().Read(data, 0, data.Length)
            Received.AddRange(data.Take(n))
            CommEvent = 2
            RaiseEvent OnComm(Me, EventArgs.Empty)
        End Sub

        ' The port closes with the control, as a real port closes with its window.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then PortOpen = False
            MyBase.Dispose(disposing)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
