' Stand-ins for the Windows DLL functions (user32, gdi32) that MB_Comm calls; Mono has neither DLL.
Imports System.Drawing.Text

Public Structure RECT
    Public Left As Integer
    Public Top As Integer
    Public Right As Integer
    Public Bottom As Integer
End Structure

Public Module NativeMethods
    Private Const EM_GETRECT As Integer = &HB2
    Private ReadOnly Fonts As New PrivateFontCollection()

    ''' <summary>Answers EM_GETRECT: fills lParam with the control's client (formatting) rectangle.</summary>
    Public Function SendMessage(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As RECT) As Integer
        Dim c As Control = Control.FromHandle(New IntPtr(hwnd))
        If wMsg <> EM_GETRECT OrElse c Is Nothing Then Return 0
        lParam.Right = c.ClientSize.Width
        lParam.Bottom = c.ClientSize.Height
        Return 1
    End Function

    ''' <summary>The toggle state of a key in bit 0; only Num Lock is asked for.</summary>
    Public Function GetKeyState(ByVal nVirtKey As Integer) As Short
        Return If(Control.IsKeyLocked(CType(nVirtKey, Keys)), 1S, 0S)
    End Function

    ''' <summary>Loads a font file for this program; returns the number of fonts added.</summary>
    Public Function AddFontResource(ByVal lpFileName As String) As Integer
        If Not IO.File.Exists(lpFileName) Then Return 0
        Dim before As Integer = Fonts.Families.Length
        Fonts.AddFontFile(lpFileName)
        Return Fonts.Families.Length - before
    End Function
End Module
