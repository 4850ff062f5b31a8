Imports System.IO
Imports Microsoft.Win32
Imports Net.Talnotra.FileDefaultIconChanger.Files

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Gives the tests of the program a registry of their own and keeps the machine's data folder
''' aside while they run.
''' </summary>
Public Class ProgramFixture
    Implements IDisposable

    ''' <summary>
    ''' This is the program's data folder under the shared application data folder. The tests move
    ''' it aside and restore it afterwards.
    ''' </summary>
    Public Shared ReadOnly DataFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Talnotra.net", "FileDefaultIconChanger")
    Public Shared ReadOnly DataFileName As String = Path.Combine(DataFolder, "data.xml")
    ''' <summary>
    ''' The icons are found four folders up from the test binaries, in stubs\icons.
    ''' </summary>
    Public Shared ReadOnly Icons As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "icons"))
    ''' <summary>
    ''' A sibling folder holds the machine's own data while the tests run.
    ''' </summary>
    Private ReadOnly savedFolder As String = DataFolder & ".kept-by-tests"

    Public Sub New()
        ' Mono reads the variable once, at the first use of the registry.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
        ' The test file types are: txt with a description, log without one, exe and ico, and
        ' orphan with no class name.
        SetKey(".txt", "txtfile")
        SetKey("txtfile", "Text Document")
        SetKey(".log", "logfile")
        SetKey("logfile", Nothing)
        SetKey(".exe", "exefile")
        SetKey("exefile", "Application")
        SetKey(".ico", "icofile")
        SetKey("icofile", "Icon")
        SetKey(".orphan", Nothing)
        ' Existing data is moved aside, so the tests start without it and cannot change it.
        If Directory.Exists(DataFolder) Then
            Directory.Move(DataFolder, savedFolder)
        End If
    End Sub

    Public Shared Sub SetKey(name As String, value As String)
        ' CreateSubKey opens the key if it already exists, so SetKey can also overwrite values.
        Using key As RegistryKey = Registry.ClassesRoot.CreateSubKey(name)
            ' Passing Nothing creates the key without setting a default value.
            If value IsNot Nothing Then
                key.SetValue(String.Empty, value)
            End If
        End Using
    End Sub

    Public Shared Function Icon(name As String) As String
        Return Path.Combine(Icons, name & ".ico")
    End Function

    ''' <summary>
    ''' Starts each test with .txt showing blue.ico, no history and the system's language.
    ''' </summary>
    Public Shared Sub Reset(Optional history As DataFile = Nothing)
        ' Only the txt icon is reset; the log class gets no DefaultIcon key.
        SetKey("txtfile\DefaultIcon", Icon("blue") & ",0")
        If Directory.Exists(DataFolder) Then
            Directory.Delete(DataFolder, True)
        End If
        If history IsNot Nothing Then
            Directory.CreateDirectory(DataFolder)
            ' The given history is saved as the data file before any form loads it.
            history.Save(DataFileName)
        End If
        ' An empty name means the system language to LanguageManager.
        Global.Net.Talnotra.FileDefaultIconChanger.My.MySettings.Default.UserLanguage = String.Empty
    End Sub

    ''' <summary>
    ''' Answers the next modal window of type T on this thread.
    ''' </summary>
    Public Shared Sub Answer(Of T As Form)(answerWith As Action(Of T))
        ' A Windows Forms timer ticks on this thread's message loop, which a modal window keeps
        ' pumping. That lets the handler reach the window while ShowDialog blocks the caller.
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' Only a modal form of type T counts, so the main form is never
                                   ' answered.
                                   Dim shown As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Modal)
                                   If shown IsNot Nothing Then
                                       ' The timer is disposed before answering, so each call
                                       ' answers exactly one window.
                                       timer.Dispose()
                                       answerWith(shown)
                                   End If
                               End Sub
        timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Anything the tests wrote is removed before the saved folder is moved back.
        If Directory.Exists(DataFolder) Then
            Directory.Delete(DataFolder, True)
        End If
        If Directory.Exists(savedFolder) Then
            Directory.Move(savedFolder, DataFolder)
        End If
    End Sub
End Class

''' <summary>
''' Every test class marked "Program" shares one ProgramFixture, created before the first of them
''' and disposed after the last. Test parallelization is turned off, so these tests never run at the
''' same time.
''' </summary>
<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class
