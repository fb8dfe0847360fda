Partial Class frmMain
    Inherits System.Windows.Forms.Form


    Friend WithEvents BtnChord2 As System.Windows.Forms.Button
    Friend WithEvents BtnChord1 As System.Windows.Forms.Button
    Friend WithEvents LblChord1 As System.Windows.Forms.Label
    Friend WithEvents LblChord7 As System.Windows.Forms.Label
    Friend WithEvents LblChord6 As System.Windows.Forms.Label
    Friend WithEvents LblChord5 As System.Windows.Forms.Label
    Friend WithEvents LblChord4 As System.Windows.Forms.Label
    Friend WithEvents LblChord3 As System.Windows.Forms.Label
    Friend WithEvents LblChord2 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents BtnChordOctave5 As System.Windows.Forms.Button
    Friend WithEvents BtnChordOctave4 As System.Windows.Forms.Button
    Friend WithEvents BtnChordOctave3 As System.Windows.Forms.Button
    Friend WithEvents BtnChordOctave2 As System.Windows.Forms.Button
    Friend WithEvents BtnChordOctave1 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents BtnChannel10 As System.Windows.Forms.Button
    Friend WithEvents Item1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChkRecOverwrite As System.Windows.Forms.CheckBox
    Friend WithEvents TmrPlayer As System.Windows.Forms.Timer
    Friend WithEvents btnDP_Delete As System.Windows.Forms.Button
    Friend WithEvents btnDP_Edit As System.Windows.Forms.Button
    Friend WithEvents btnDP_CreateNew As System.Windows.Forms.Button
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents TabPagePatternEditor As System.Windows.Forms.TabPage
    Friend WithEvents DPatternEditorControl1 As MiniPiano.DPatternEditorControl
    Friend WithEvents btnDP_Play As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuNewFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuOpenFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuExportToMidi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSelectMidiDevice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
End Class
