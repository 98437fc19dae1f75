' Declares the form's menu items, status bar and serial communications control as WithEvents
' fields, letting this partial class handle their events through Handles clauses.
Imports System.Windows.Forms
Partial Friend Class frmTerminal
	Inherits System.Windows.Forms.Form

    Public WithEvents mnuMimicConnect As System.Windows.Forms.MenuItem
    Public WithEvents mnuMimicDisconnect As System.Windows.Forms.MenuItem
    Public WithEvents mnuMBMemory As System.Windows.Forms.MenuItem
    Public WithEvents Bar4 As System.Windows.Forms.MenuItem
    Public WithEvents mnuMountBatten As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpTopics As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Protected, unlike the others, so only this form and derived forms can reach the status bar
    ''' and panel.
    ''' </summary>
    Protected WithEvents sbrStatus As System.Windows.Forms.StatusBar
    Protected WithEvents Status As System.Windows.Forms.StatusBarPanel
    Public WithEvents AxMSCom As AxMSCommLib.AxMSComm

End Class
