''' <summary>
''' Holds the shared MIDI output, the forms and the active project. Both routines build the project
''' on that shared output and deactivate the old project on the main form before activating the new
''' one. A failed load leaves the current project in place. A new project also gets the default
''' keyboard preset and, when the test form exists, is attached to its pattern editor.
''' </summary>
Module MainModule
    Public Const AppTitle As String = "Little Piano"

    Public Const ProjectsDescription As String = "Little Piano Project"
    Public Const ProjectsExtension As String = "*.lpiano"

    Public Const AppVersion As String = "1.1"

    Public Global_MidiOutputObj As New MidiApiClass
    Public ActiveProject As ProjectClass

    Public frmMainObj As frmMain
    Public frmTestObj As frmTest
    Public Console As frmConsole

    Public App As New AppClass


    Public Sub CreateNewProject()
        If ActiveProject IsNot Nothing Then ActiveProject.DeactivateProject(frmMainObj)
        ActiveProject = New ProjectClass(Global_MidiOutputObj)
        ActiveProject.KeyboardPreset = frmMain.DefaultKeyboardPreset
        ActiveProject.ActivateProject(frmMainObj)
        If frmTestObj IsNot Nothing Then frmTestObj.DPatternEditorControl1.Midi = ActiveProject.MidiOutput
    End Sub

    Public Sub LoadProject(ByVal Filename As String)
        Dim Project As New ProjectClass(Global_MidiOutputObj)
        If Project.LoadProject(Filename) Then
            If ActiveProject IsNot Nothing Then ActiveProject.DeactivateProject(frmMainObj)
            ActiveProject = Project
            ActiveProject.ActivateProject(frmMainObj)
        End If
    End Sub
End Module
