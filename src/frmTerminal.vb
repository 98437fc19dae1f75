Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmTerminal
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Timer4 As System.Windows.Forms.Timer
    Public WithEvents Timer3 As System.Windows.Forms.Timer
    Public WithEvents Timer2 As System.Windows.Forms.Timer
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents OpenLog As AxMSComDlg.AxCommonDialog
    Public WithEvents imlToolbarIcons As AxMSComctlLib.AxImageList
    Public WithEvents _imgNotConnected_0 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConnected_0 As System.Windows.Forms.PictureBox
    Public WithEvents _Frame1_0 As System.Windows.Forms.Panel
    Public WithEvents Text0 As System.Windows.Forms.TextBox
    Public WithEvents _imgNotConnected_1 As System.Windows.Forms.PictureBox
    Public WithEvents _imgConnected_1 As System.Windows.Forms.PictureBox
    Public WithEvents _Frame1_1 As System.Windows.Forms.Panel
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents tbrToolbar As AxMSComctlLib.AxToolbar
    Public WithEvents Frame1 As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents imgConnected As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents imgNotConnected As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents mnuReceiveFile As System.Windows.Forms.MenuItem
    Public WithEvents mnuDisplayFile As System.Windows.Forms.MenuItem
    Public WithEvents M3 As System.Windows.Forms.MenuItem
    Public WithEvents mnuSendText As System.Windows.Forms.MenuItem
    Public WithEvents mnuEmbossFile As System.Windows.Forms.MenuItem
    Public WithEvents Bar1 As System.Windows.Forms.MenuItem
    Public WithEvents mnuChatMode As System.Windows.Forms.MenuItem
    Public WithEvents mnuUpgradeMB As System.Windows.Forms.MenuItem
    Public WithEvents Bar2 As System.Windows.Forms.MenuItem
    Public WithEvents mnuSaveScreen As System.Windows.Forms.MenuItem
    Public WithEvents mnuClearScreen As System.Windows.Forms.MenuItem
    Public WithEvents Bar3 As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Public WithEvents mnuFile As System.Windows.Forms.MenuItem
    Public WithEvents mnuMBConnect As System.Windows.Forms.MenuItem
    Public WithEvents mnuMBDisconnect As System.Windows.Forms.MenuItem
    Public MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents txtTerm As System.Windows.Forms.RichTextBox
    Friend WithEvents Settings As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ConnectTime As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuPortSettings As System.Windows.Forms.MenuItem
    Friend WithEvents Picture1 As System.Windows.Forms.PictureBox
    Private Shared m_vb6FormDefInstance As frmTerminal
    Private Shared m_InitializingDefInstance As Boolean
    Private SCount As Integer 'Gives current scroll point in ReadPort and ReadPort2
    Dim RQSend As Boolean 'Indicates if a ReadPort or ReadPort2 or WritePort was already run
    Dim OldEcho As Boolean 'Storage place for the "Echo Local" flag when switching to Mimic
    Dim DoProcessShow As Boolean 'Paint / Repaint flag for DoProcessScrn
    ' - Always paint on new screen, if not,
    ' - only repaint if data received could change screen prompt line (26)
    Dim ProFinished As Boolean 'Checks if program has completed the ProgScrn routine
    Dim MimicDisplay As Boolean 'To see if data is being displayed on Screen or TMPDone.SCR (Mimic)
    Dim StartSending As Boolean
    Dim ScreenSaved As Boolean
    Dim BrlFontInstalled As Boolean
    Dim AlreadySend As Boolean
    Dim TmpPicture As New PictureBox
    Dim checkIgn As Boolean
    Dim realChat As Boolean
    Dim polSpecial As Boolean
    Dim Connected As Short 'see if the port is connected
    Dim ret As Short 'used in waiting for port reply
    Dim Temp As String
    Dim preLen As Short
    Dim preStr As String
    Dim AltCode As Short
    Dim KorCount As Short
    Dim hSend As Short 'Number of bytes sent on an ouput string
    Dim hSend1 As Short
    Dim hLogFile As Short
    Dim StartTime As Date 'Time online
    'Flash Option and variables
    Dim ubyte, lbyte, chkor As Byte ' The high and low hex digits htoi decodes, and the image checksum
    Dim flash_wait As Byte ' For tracking flash recovery program
    Dim flash_cmd As String
    Dim startadd As Long
    ''' <summary>
    ''' ANSI call that reads the user profile. lpReturnedString must already hold at least nSize
    ''' characters, because the text is written into it, and the return value is the number of
    ''' characters copied.
    ''' </summary>
    Declare Function GetProfileString Lib "kernel32"  Alias "GetProfileStringA"(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer) As Integer
    
    ''' <summary>
    ''' The ActiveX controls on this form (MSComm, toolbar, image list, common dialog) are COM
    ''' objects and need a single-threaded apartment, so Main must keep this attribute.
    ''' </summary>
    <System.STAThread()> Public Shared Sub Main()
        ' The default instance becomes the main form, so closing it ends the message loop and the
        ' program.
        System.Windows.Forms.Application.Run(My.Forms.frmTerminal)
    End Sub

    Public Sub New()
        MyBase.New()
        ' A second instance never replaces the default one recorded first; only the instance built
        ' while the default is being initialised, or the first instance when this form declares
        ' the entry point, is stored.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' EntryPoint is Nothing when the assembly has no entry point, so reading
                ' DeclaringType throws; the Catch swallows that and leaves the default instance
                ' unset.
                Try
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed child components are released only on an explicit Dispose. Under finalisation
        ' they may already be gone, but the base class is always called.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
End Class
