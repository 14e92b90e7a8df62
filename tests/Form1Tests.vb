' Drives Form1 end to end by starting this test assembly under mono as a separate process, feeding
' it the names of controls to click and reading back what Driver prints: enabled buttons, each
' message, and the final registry mark. Each test gets a fresh HOME and empty install folders, and
' written files are compared byte for byte with resources embedded in the Setup assembly. Several
' tests run the window twice, so the second run sees the mark and files the first left behind.
Imports System.IO
Imports System.Resources
Imports NUnit.Framework

''' <summary>
''' Each test runs Form1 in child processes of its own (see Driver), started as the README starts
''' the program: with MONO_IOMAP=drive and HOME pointed at a fresh folder, which holds the registry
''' mark and the Desktop. The install folders under / are removed before and after each test.
''' </summary>
<TestFixture()>
Public Class Form1Tests
    ''' <summary>
    ''' Rooted at / rather than HOME, so these paths are shared by every test and must be cleared
    ''' around each one.
    ''' </summary>
    Private Const Tool As String = "/DranoBex/DO USB block.exe"
    Private Const Devcon As String = "/DranoBex/devcon.exe"
    Private Const StartupShortcut As String = "/Programs/Startup/DO USB block.exe.lnk"
    ''' <summary>
    ''' Lower-case folder, distinct from the one above on a case-sensitive file system, which is why
    ''' both spellings are deleted.
    ''' </summary>
    Private Const MenuShortcut As String = "/dranobex/DO USB block.exe.lnk"
    Private home As String

    ''' <summary>
    ''' Lives under the per-test HOME, so this path changes with every test.
    ''' </summary>
    Private ReadOnly Property DesktopShortcut As String
        Get
            Return Path.Combine(home, "Desktop", "DO USB block.exe.lnk")
        End Get
    End Property

    <SetUp()>
    Public Sub PrepareFolders()
        RemoveFolders()
        ' The Startup folder must exist before a test can plant an old shortcut in it.
        Directory.CreateDirectory("/Programs/Startup")
        ' A random folder per test keeps each test's registry mark and Desktop apart.
        home = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(home, "Desktop"))
    End Sub

    <TearDown()>
    Public Sub RemoveFolders()
        ' On the first setup home is still Nothing, so the null check skips it.
        For Each folder In {"/DranoBex", "/dranobex", "/Programs", home}
            If folder IsNot Nothing AndAlso Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
    End Sub

    ''' <summary>Runs the window through the steps (see Driver) and returns the lines it printed.</summary>
    Private Function Run(ParamArray steps As String()) As String()
        ' The assembly path is quoted so that spaces in it stay one argument.
        Dim start As New ProcessStartInfo("mono", """" & GetType(Driver).Assembly.Location & """ " & String.Join(" ", steps)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = home}
        start.EnvironmentVariables("HOME") = home
        start.EnvironmentVariables("MONO_IOMAP") = "drive"
        ' With echo as the browser, an opened link is printed to the child's output, where the
        ' link test looks for it.
        start.EnvironmentVariables("BROWSER") = "echo"
        Using child = Process.Start(start)
            Assert.That(child.WaitForExit(60000), "the window did not close")
            ' Removing empty entries drops the blank piece after the final newline.
            Return child.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    Private Shared Function Embedded(name As String) As Byte()
        Return CType(New ResourceManager("Setup.Resources", GetType(Form1).Assembly).GetObject(name), Byte())
    End Function

    <TestCase("", "Next")>
    <TestCase("mark=ok", "Remove")>
    <TestCase("mark=done", "Next")>
    Public Sub OpeningEnablesNextOrRemoveByTheMark(mark As String, enabled As String)
        ' Only the first line is checked: the first tick prints the enabled buttons before any
        ' step is taken.
        Assert.That(Run(mark)(0), [Is].EqualTo("enabled: " & enabled))
    End Sub

    <Test()>
    Public Sub NextEnablesSetupInItsPlace()
        ' Tick one prints Next and clicks it, tick two prints Setup and closes the window with no
        ' steps left, and no mark was set.
        Assert.That(Run("Next"), [Is].EqualTo({"enabled: Next", "enabled: Setup", "mark: "}))
    End Sub

    <Test()>
    Public Sub TheLinkHandsTheSiteToTheBrowser()
        ' Mono 6.8 (Debian 12) never reaches xdg-open from Process.Start(url): its shell execute
        ' returns before starting the handler it found. Mono 6.12 starts it.
        Dim runtime = Type.GetType("Mono.Runtime").GetMethod("GetDisplayName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        ' Assume makes the test inconclusive, not failed, on an older runtime.
        Assume.That(New Version(CStr(runtime.Invoke(Nothing, Nothing)).Split(" "c)(0)), [Is].AtLeast(New Version(6, 12)))
        Assert.That(Run("DranoBex.in"), Has.Member("http://dranobex.in"))
    End Sub

    <Test()>
    Public Sub SetupWritesTheFilesSetsTheMarkAndStartsTheTool()
        Dim output = Run("Next", "Setup")
        Assert.That(output, Has.Member("message: Setup Complete").And.Member("mark: ok"))
        Assert.That(output, Has.Some.StartsWith("DO USB block stand-in"))
        Assert.That(File.ReadAllBytes(Tool), [Is].EqualTo(Embedded("DO_USB_block")))
        Assert.That(File.ReadAllBytes(Devcon), [Is].EqualTo(Embedded("devcon")))
        For Each shortcut In {StartupShortcut, DesktopShortcut, MenuShortcut}
            Assert.That(File.ReadAllBytes(shortcut), [Is].EqualTo(Embedded("DO_USB_block_exe")), shortcut)
        Next
    End Sub

    <Test()>
    Public Sub SetupKeepsAnExistingDevconAndStartupShortcut()
        Directory.CreateDirectory("/DranoBex")
        File.WriteAllText(Devcon, "old")
        File.WriteAllText(StartupShortcut, "old")
        Dim output = Run("Next", "Setup")
        ' One message per existing file, Devcon then the Startup shortcut, each answered with OK.
        Assert.That(output.Where(Function(line) line.StartsWith("message: ")), [Is].EqualTo({"message: file exist", "message: file exist", "message: Setup Complete"}))
        Assert.That(File.ReadAllText(Devcon) & File.ReadAllText(StartupShortcut), [Is].EqualTo("oldold"))
        Assert.That(File.ReadAllBytes(Tool), [Is].EqualTo(Embedded("DO_USB_block")))
        Assert.That(File.ReadAllBytes(DesktopShortcut), [Is].EqualTo(Embedded("DO_USB_block_exe")))
        Assert.That(File.ReadAllBytes(MenuShortcut), [Is].EqualTo(Embedded("DO_USB_block_exe")))
    End Sub

    <Test()>
    Public Sub RemoveDeletesTheFilesAndClearsTheMark()
        Run("Next", "Setup")
        ' The mark left by the first run enables only Remove, and clicking it clears the mark.
        Assert.That(Run("Remove"), [Is].EqualTo({"enabled: Remove", "mark: "}))
        Assert.That({Tool, Devcon, StartupShortcut, DesktopShortcut, MenuShortcut}.Where(AddressOf File.Exists), [Is].Empty)
    End Sub

    <Test()>
    Public Sub RemoveEndsTheProcessWhenTheToolCannotBeDeleted()
        Run("Next", "Setup")
        File.Delete(Tool)
        ' A directory with the tool's name makes deleting the tool as a file fail.
        Directory.CreateDirectory(Tool)
        ' No "mark:" line: the process ended at End, before Application.Run returned.
        Assert.That(Run("Remove"), [Is].EqualTo({"enabled: Remove", "message: First close the application"}))
        ' These two are gone, so they were deleted before the failing step, while the other two
        ' were not reached.
        Assert.That({Devcon, StartupShortcut}.Where(AddressOf File.Exists), [Is].Empty)
        Assert.That({DesktopShortcut, MenuShortcut}.Where(AddressOf File.Exists), [Is].EqualTo({DesktopShortcut, MenuShortcut}))
        ' The mark survived the ended process, so a plain run still offers only Remove.
        Assert.That(Run()(0), [Is].EqualTo("enabled: Remove"))
    End Sub
End Class
