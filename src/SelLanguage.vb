' Lets the user pick an entry from a combo box and saves the choice in the shared value SLanguage.
' The list always starts with three common entries, then adds extra entries chosen by the fourth
' character of Module1.SendFileName. On load, SLanguage is turned into a list position, and the OK
' button turns the position back, so the two conversions must stay inverse to each other for every
' character. NoChange is set True on load and cleared only by the OK button, so Cancel or closing
' the window leaves it True.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class SelLanguage
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Positions 0 to 2 are stored as they are, while higher positions are shifted by an amount
    ''' that depends on the file name character, and characters with no case here keep the position
    ''' unchanged.
    ''' </summary>
    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click
        SLanguage = Combo1.SelectedIndex


        If SLanguage > 2 Then
            Select Case Mid(Module1.SendFileName, 4, 1)
                Case "C"
                    ' For example, position 3 becomes SLanguage 5.
                    SLanguage = SLanguage + 2
                Case "D"
                    SLanguage = SLanguage + 1
                Case "E"
                    ' Position 3 becomes 4, and position 4 becomes 7.
                    If SLanguage = 3 Then
                        SLanguage = 4
                    Else
                        SLanguage = 7
                    End If
                Case "G"
                    ' Positions 3 and 4 stay as they are, and position 5 becomes 7.
                    If SLanguage > 4 Then SLanguage = SLanguage + 2
                Case "S"
                    ' Position 3 stays, while positions 4 and 5 become 6 and 7.
                    If SLanguage > 3 Then SLanguage = SLanguage + 2
            End Select
        End If

        ' Records that a choice was confirmed, since the load handler set this True.
        NoChange = False
        Me.Close()
    End Sub

    Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub

    Private Sub SelLanguage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim csel As Integer
        Combo1.Items.Clear()
        Combo1.Items.Add(VB6.LoadResString(offset + 200))
        Combo1.Items.Add(VB6.LoadResString(offset + 201))
        Combo1.Items.Add(VB6.LoadResString(offset + 202))
        Select Case Mid(Module1.SendFileName, 4, 1)
            Case "A" 'MBTower Board Two
                Combo1.Items.Add(VB6.LoadResString(offset + 203))
                Combo1.Items.Add(VB6.LoadResString(offset + 204))
                Combo1.Items.Add(VB6.LoadResString(offset + 205))
            Case "B" 'MBW Board Tips of the Tongue
                Combo1.Items.Add(VB6.LoadResString(offset + 220))
                Combo1.Items.Add(VB6.LoadResString(offset + 217))
                Combo1.Items.Add(VB6.LoadResString(offset + 224))
                Combo1.Items.Add(VB6.LoadResString(offset + 207))
                Combo1.Items.Add(VB6.LoadResString(offset + 216))
            Case "C" 'MBW Board Ice Cream Pistols
                Combo1.Items.Add(VB6.LoadResString(offset + 219))
                Combo1.Items.Add(VB6.LoadResString(offset + 206))
                Combo1.Items.Add(VB6.LoadResString(offset + 213))
            Case "D" 'MBW Board Rocking Music
                Combo1.Items.Add(VB6.LoadResString(offset + 212))
                Combo1.Items.Add(VB6.LoadResString(offset + 209))
                Combo1.Items.Add(VB6.LoadResString(offset + 208))
                Combo1.Items.Add(VB6.LoadResString(offset + 211))
            Case "E"
                Combo1.Items.Add(VB6.LoadResString(offset + 223))
                Combo1.Items.Add(VB6.LoadResString(offset + 214))
            Case "F"
                Combo1.Items.Add(VB6.LoadResString(offset + 221))
            Case "G"
                Combo1.Items.Add(VB6.LoadResString(offset + 203))
                Combo1.Items.Add(VB6.LoadResString(offset + 222))
                Combo1.Items.Add(VB6.LoadResString(offset + 211))

            Case "H"
                Combo1.Items.Add(VB6.LoadResString(offset + 225))
            Case "S"
                Combo1.Items.Add(VB6.LoadResString(offset + 203))
                Combo1.Items.Add(VB6.LoadResString(offset + 218))
                Combo1.Items.Add(VB6.LoadResString(offset + 207))
        End Select
        ' Reverses the shifts made in the OK handler so the stored value reselects its own entry,
        ' for example SLanguage 5 with "C" gives position 3.
        csel = SLanguage
        If csel > 2 Then
            Select Case Mid(Module1.SendFileName, 4, 1)
                Case "C"
                    csel = SLanguage - 2
                Case "D"
                    csel = SLanguage - 1
                Case "E"
                    If SLanguage = 4 Then
                        csel = 3
                    Else
                        csel = 4
                    End If
                Case "G"
                    If csel > 4 Then csel = SLanguage - 2
                Case "S"
                    If csel > 3 Then csel = SLanguage - 2
            End Select
        End If
        ' Needs csel to fall inside the list built above, because a position past the last entry
        ' makes this assignment throw.
        Combo1.SelectedIndex = csel
        NoChange = True
    End Sub

End Class
