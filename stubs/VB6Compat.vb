' Stand-in for the parts of the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6)
' that MB_Comm calls: the Support functions and the control arrays. The library is Windows-only.
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.CompilerServices

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support
        Private ReadOnly Tables As New Dictionary(Of Assembly, ResourceManager)

        ''' <summary>
        ''' Reads string ID from the calling assembly's string table, the resource named StringTable.
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining)>
        Public Function LoadResString(ByVal ID As Integer) As String
            Dim asm As Assembly = Assembly.GetCallingAssembly()
            If Not Tables.ContainsKey(asm) Then
                Dim name As String = Array.Find(asm.GetManifestResourceNames(), Function(n) n.EndsWith("StringTable.resources"))
                Tables(asm) = If(name Is Nothing, Nothing, New ResourceManager(name.Substring(0, name.Length - 10), asm))
            End If
            Dim s As String = Nothing
            If Tables(asm) IsNot Nothing Then s = Tables(asm).GetString(CStr(ID))
            If s Is Nothing Then Err.Raise(326, , "Resource with identifier '" & ID & "' not found")
            Return s
        End Function

        ''' <summary>The program's folder, without a trailing separator, as App.Path gave it.</summary>
        Public Function GetPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar)
        End Function

        ' 1440 twips to the inch at 96 pixels to the inch.
        Public Function TwipsToPixelsX(ByVal X As Double) As Double
            ' The screen's resolution is never asked for here, whereas the library converts with
            ' the display's actual resolution.
            Return X / 15
        End Function

        Public Function TwipsToPixelsY(ByVal Y As Double) As Double
            Return Y / 15
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Return X * 15
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Return Y * 15
        End Function
    End Module

    ''' <summary>A VB6 control array: members are numbered with SetIndex, and their Click is raised here.</summary>
    Public Class ControlArray(Of T As Control)
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly Members As New Dictionary(Of Short, T)
        Public Event Click As EventHandler

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Overridable Sub SetIndex(ByVal o As T, ByVal Index As Short)
            Members(Index) = o
            ' Only Click is passed on from the members, whereas the library's control arrays also
            ' raise their members' other events.
            AddHandler o.Click, Sub(sender, e) RaiseEvent Click(sender, e)
        End Sub

        Public Function GetIndex(ByVal o As T) As Short
            For Each pair As KeyValuePair(Of Short, T) In Members
                If pair.Value Is o Then Return pair.Key
            Next
            Return -1
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Short) As T
            Get
                Return Members(Index)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class PanelArray
        Inherits ControlArray(Of Panel)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class PictureBoxArray
        Inherits ControlArray(Of PictureBox)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits ControlArray(Of RadioButton)
        Public Event KeyPress As KeyPressEventHandler

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Overrides Sub SetIndex(ByVal o As RadioButton, ByVal Index As Short)
            MyBase.SetIndex(o, Index)
            AddHandler o.KeyPress, Sub(sender, e) RaiseEvent KeyPress(sender, e)
        End Sub
    End Class
End Namespace
