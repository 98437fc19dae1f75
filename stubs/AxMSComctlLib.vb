' Stand-in for the Windows Common Controls ActiveX wrappers (AxMSComctlLib) that MB_Comm uses:
' the toolbar, the image list and the progress bar. ActiveX controls do not exist under Mono.
Namespace AxMSComctlLib

    ''' <summary>A toolbar button: a flat WinForms button, or a gap for a separator (empty caption).</summary>
    Public Class ToolbarButton
        Friend ReadOnly Control As Control
        Public ReadOnly Property Key As String
        Private ReadOnly Bar As AxToolbar
        Private TipText As String

        Friend Sub New(ByVal Bar As AxToolbar, ByVal Key As String, ByVal Caption As String)
            Me.Bar = Bar
            Me.Key = Key
            If Caption = "" Then
                Control = New Label With {.Width = 8}
            Else
                Control = New Button With {.Text = Caption, .FlatStyle = FlatStyle.Flat, .Font = New Font("Arial", 7), .Width = 34}
                AddHandler Control.Click, Sub() Bar.OnButtonClick(Me)
            End If
        End Sub

        Public Property ToolTipText As String
            Get
                Return TipText
            End Get
            Set(ByVal value As String)
                TipText = value
                Bar.Tips.SetToolTip(Control, value)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return Control.Enabled
            End Get
            Set(ByVal value As Boolean)
                Control.Enabled = value
            End Set
        End Property

        ' Control.Visible reads False while the toolbar is hidden, so the state is kept here.
        Private Shown As Boolean = True
        Public Property Visible As Boolean
            Get
                Return Shown
            End Get
            Set(ByVal value As Boolean)
                Shown = value
                Control.Visible = value
                Bar.Arrange()
            End Set
        End Property
    End Class

    ''' <summary>The toolbar's buttons, looked up by key.</summary>
    Public Class ToolbarButtons
        Private ReadOnly Bar As AxToolbar
        Private ReadOnly List As New List(Of ToolbarButton)

        Friend Sub New(ByVal Bar As AxToolbar)
            Me.Bar = Bar
        End Sub

        Public Function Add(ByVal Key As String, ByVal Caption As String) As ToolbarButton
            Dim b As New ToolbarButton(Bar, Key, Caption)
            List.Add(b)
            Bar.Controls.Add(b.Control)
            Bar.Arrange()
            Return b
        End Function

        Default Public ReadOnly Property Item(ByVal Key As String) As ToolbarButton
            Get
                ' A key that matches no button gives Nothing here, whereas the MSComctlLib Buttons
                ' collection raises an error for an unknown key.
                Return List.Find(Function(b) b.Key = Key)
            End Get
        End Property

        Public ReadOnly Property ControlDefault(ByVal Key As String) As ToolbarButton
            Get
                Return Item(Key)
            End Get
        End Property

        Friend ReadOnly Property All As List(Of ToolbarButton)
            Get
                Return List
            End Get
        End Property
    End Class

    Public Class IToolbarEvents_ButtonClickEvent
        Public button As ToolbarButton
        Public Sub New(ByVal button As ToolbarButton)
            Me.button = button
        End Sub
    End Class

    Public Delegate Sub IToolbarEvents_ButtonClickEventHandler(ByVal sender As Object, ByVal e As IToolbarEvents_ButtonClickEvent)

    ''' <summary>A bar docked at the top: its buttons from the left, other child controls where placed.</summary>
    Public Class AxToolbar
        Inherits Panel
        Implements ISupportInitialize

        Friend ReadOnly Tips As New ToolTip()
        Public ReadOnly Property Buttons As ToolbarButtons
        ''' <summary>
        ''' The state is only stored and never applied to the toolbar, whereas AxHost restores the
        ''' control's saved properties from its OcxState.
        ''' </summary>
        Public Property OcxState As AxHost.State
        Public Event ButtonClick As IToolbarEvents_ButtonClickEventHandler

        Public Sub New()
            Buttons = New ToolbarButtons(Me)
        End Sub

        Friend Sub OnButtonClick(ByVal b As ToolbarButton)
            RaiseEvent ButtonClick(Me, New IToolbarEvents_ButtonClickEvent(b))
        End Sub

        Friend Sub Arrange()
            Dim x As Integer = 2
            For Each b As ToolbarButton In Buttons.All
                If b.Visible Then
                    b.Control.SetBounds(x, 1, b.Control.Width, Height - 2)
                    x += b.Control.Width + 1
                End If
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Arrange()
        End Sub
    End Class

    ''' <summary>The image list holds the toolbar's pictures; the buttons carry captions instead.</summary>
    Public Class AxImageList
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>
        ''' As on the toolbar, this state is only kept and never loaded into the control.
        ''' </summary>
        Public Property OcxState As AxHost.State

        Public Sub New()
            Visible = False
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class AxProgressBar
        Inherits ProgressBar

        Public Property Max As Integer
            Get
                Return Maximum
            End Get
            Set(ByVal value As Integer)
                Maximum = value
            End Set
        End Property
    End Class
End Namespace
