Imports System.IO

''' <summary>
''' One window drives both install and removal. Which buttons are enabled sets the path, and the
''' "setup" value under HKEY_CURRENT_USER\dranobex.in records whether install has run.
''' </summary>
Public Class Form1
    Dim cpuInfo As String = String.Empty
    Dim temp As String = String.Empty
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(Form1)
    End Sub
    ''' <summary>
    ''' Disabling the button first stops a second click from running the copy twice.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Button1.Enabled = False
        Dim PROGRAMFOLDER As String 'folder  
        PROGRAMFOLDER = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\DranoBex\"
        Dim desktop As String       'folder  
        desktop = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"
        Dim shortcutPATH As String 'folder  
        shortcutPATH = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\dranobex\"
        ' Shortcuts placed in the user's Startup folder run the tool at each sign-in.
        Dim startup As String = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\Programs\Startup\"

        If Directory.Exists(PROGRAMFOLDER) Then
        Else
            Directory.CreateDirectory(PROGRAMFOLDER)
        End If
        If Directory.Exists(shortcutPATH) Then
        Else
            Directory.CreateDirectory(shortcutPATH)
        End If
     
        ' devcon.exe and the startup shortcut are kept if already present, with only a notice. The
        ' program file and the other two shortcuts below are always overwritten.
        If My.Computer.FileSystem.FileExists(PROGRAMFOLDER + "devcon.exe") Then
            MessageBox.Show("file exist")
        Else
            File.WriteAllBytes(PROGRAMFOLDER & "devcon.exe", My.Resources.devcon)
        End If

        If My.Computer.FileSystem.FileExists(startup + "DO USB block.exe.lnk") Then
            MessageBox.Show("file exist")
        Else
            File.WriteAllBytes(startup & "DO USB block.exe.lnk", My.Resources.DO_USB_block_exe)
        End If

             
        File.WriteAllBytes(PROGRAMFOLDER & "DO USB block.exe", My.Resources.DO_USB_block) ' write resource (byte) to "DO USB block.exe" on PROGRAMFOLDER
        File.WriteAllBytes(desktop & "DO USB block.exe.lnk", My.Resources.DO_USB_block_exe) 'write shortcut on desktop
        File.WriteAllBytes(shortcutPATH & "DO USB block.exe.lnk", My.Resources.DO_USB_block_exe) 'write shortcut on start menu


        ' The mark is set only after every file write succeeds. If a write throws, the next launch
        ' still offers Next instead of Remove.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\dranobex.in", "setup", "ok") ' setup version profile       
        ' Only OK is offered, so dismissing the message launches the copied tool and closes setup.
        If MessageBox.Show("Setup Complete", "DO USB block", MessageBoxButtons.OK) = DialogResult.OK Then
            Process.Start(PROGRAMFOLDER & "DO USB block.exe")
            Application.Exit()

        End If

    End Sub

    ''' <summary>
    ''' If the value is "ok", only Remove is enabled. Anything else, including a missing key,
    ''' enables only Next. Setup stays disabled until Next is pressed.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim r As String = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\dranobex.in", "setup", "")) ' check version on profile

        
        If r = "ok" Then
            Button3.Enabled = True
            Button2.Enabled = False
            Button1.Enabled = False
        Else
            Button3.Enabled = False
            Button2.Enabled = True
            Button1.Enabled = False
        End If
     
    End Sub

    ''' <summary>
    ''' Swaps Next for Setup, so installing takes two clicks.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Button2.Enabled = False
        Button1.Enabled = True
    End Sub

    ''' <summary>
    ''' Removal uses the same paths as Button1_Click. devcon.exe and the startup shortcut are
    ''' deleted only when present.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim PROGRAMFOLDER As String 'folder  
        PROGRAMFOLDER = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\DranoBex\"
        Dim desktop As String       'folder  
        desktop = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"
        Dim shortcutPATH As String 'folder  
        shortcutPATH = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\dranobex\"
        Dim startup As String = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\Programs\Startup\"
        If My.Computer.FileSystem.FileExists(PROGRAMFOLDER + "devcon.exe") Then
            File.Delete(PROGRAMFOLDER + "devcon.exe")
        End If

        If My.Computer.FileSystem.FileExists(startup + "DO USB block.exe.lnk") Then
            File.Delete(startup + "DO USB block.exe.lnk")
        End If
        
        ' If this delete fails, for example while the tool is running, the process ends at once.
        ' The desktop and start menu shortcuts and the registry mark stay, so Remove is offered
        ' again next launch.
        Try
            File.Delete(PROGRAMFOLDER + "DO USB block.exe")
        Catch
            If MessageBox.Show("First close the application", "", MessageBoxButtons.OK) = DialogResult.OK Then
                End
                Application.Exit()
            End If
        End Try
        File.Delete(desktop & "DO USB block.exe.lnk")
        File.Delete(shortcutPATH & "DO USB block.exe.lnk")
        ' An empty string is enough for Form1_Load to treat setup as not done.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\dranobex.in", "setup", "") ' clear version profile       

        Application.Exit()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Process.Start("http://dranobex.in")
    End Sub
End Class
