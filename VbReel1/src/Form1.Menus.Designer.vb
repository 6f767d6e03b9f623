Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeviceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadDataMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveDataAsMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompareDataMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpdateFirmwareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripViewComm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeviceParamsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ActiveAlarmsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AlarmHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripViewDT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripViewInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PreferencesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WriteDataMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeviceStrip1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PortSettingsStrip1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TxStrip1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TXLedStrip1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents RXStripl1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents RXLedStrip1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ProtocolTypeStrip1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LinkStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents LinkStatusLed1 As System.Windows.Forms.ToolStripStatusLabel

    Friend WithEvents WithCurrentDataSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FromFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphicalDataLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
