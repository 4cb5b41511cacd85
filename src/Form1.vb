' Rotates the desktop wallpaper through the .jpg files found under a chosen folder and its
' subfolders. The folder, the change interval and an auto-start flag are kept as values under a
' WPC key in the local machine's SOFTWARE hive, and Reg_info_load must run before each read or
' write because it is what sets dir_images. Form1_Load restores the image list and, when
' auto-start is on, starts the timer. btnSetWallpaper_Click sets the interval and resets the
' counters, and Timer1_Tick counts ticks and swaps the image. The form hides to a tray icon when
' minimized, and menu items restore it, stop it or end it.
Imports Microsoft.Win32

Public Class Form1
    Private Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" _
(ByVal uAction As Integer, ByVal uParam As Integer, ByVal lpvParam As String, _
ByVal fuWinIni As Integer) As Integer

    Const SPI_SETDESKWALLPAPER = 20
    Const SPIF_UPDATEINIFILE = 1
    ''' <summary>
    ''' Full paths from the last folder search; lst_images holds the same paths and is what the
    ''' timer reads.
    ''' </summary>
    Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
    Dim image_directory As New System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' Ticks between wallpaper changes, compared for equality with dblCount in Timer1_Tick; for
    ''' example, 2 with rdo_minutes checked gives 120.
    ''' </summary>
    Dim dblWallChange As Double
    ''' <summary>
    ''' Ticks since the last change; 0 means no image has been set since the last reset.
    ''' </summary>
    Dim dblCount As Double
    ''' <summary>
    ''' Index into lst_images of the current wallpaper, kept as a Double and used directly as the
    ''' item index.
    ''' </summary>
    Dim dblListItem As Double
    Dim dir_images As RegistryKey
    ''' <summary>
    ''' Opened writable once, when the form is created; a value under this Run key makes Windows
    ''' start the named program when the current user logs in.
    ''' </summary>
    Dim CurUser As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)

    Private Sub Reg_info_load()
        ' CreateSubKey returns the existing key when WPC is already present, so repeated calls
        ' keep the same key; it is then reopened writable and replaces the field.
        dir_images = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
        dir_images.CreateSubKey("WPC")
        dir_images = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\WPC", True)
    End Sub

    ''' <summary>
    ''' txt_time must hold a number. With neither radio button checked, the value is taken as
    ''' seconds. The interval is stored for a start at login. The counters are reset, so the
    ''' rotation starts again from the first image.
    ''' </summary>
    Private Sub btnSetWallpaper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetWallpaper.Click
        If Not IsNumeric(txt_time.Text) Then
            MsgBox("Please enter the time as a number")
            Exit Sub
        End If
        Timer1.Enabled = True
        If rdo_hour.Checked = True Then
            rdo_minutes.Checked = False
            ' Hours and minutes become seconds: 2 hours gives 7200.
            dblWallChange = CDbl(txt_time.Text) * 3600
        ElseIf rdo_minutes.Checked = True Then
            rdo_hour.Checked = False
            dblWallChange = CDbl(txt_time.Text) * 60
        ElseIf rdo_hour.Checked = False And rdo_minutes.Checked = False Then
            dblWallChange = CDbl(txt_time.Text)
        End If

        Call Reg_info_load()
        dir_images.SetValue("Interval", dblWallChange)
        ' With dblCount at 0, the next tick sets the first image at once instead of waiting a full
        ' interval.
        dblCount = 0
        dblListItem = 0
        Timer1.Start()
        NotifyIcon1.Visible = True
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbrowse.Click
        Dim item As String
        Call Reg_info_load()
        image_directory.RootFolder = Environment.SpecialFolder.MyPictures
        ' Cancel leaves the stored folder and the list as they were.
        If image_directory.ShowDialog() <> DialogResult.OK Then Exit Sub
        dir_images.SetValue("Piclocation", image_directory.SelectedPath)
        ' Every subfolder is searched, and only names matching *.jpg are taken, so other image
        ' types are left out.
        files = FileIO.FileSystem.GetFiles(image_directory.SelectedPath,
        FileIO.SearchOption.SearchAllSubDirectories, "*.jpg")
        ' Clearing first keeps paths from an earlier folder out of the rotation.
        lst_images.Items.Clear()
        For Each item In files
            lst_images.Items.Add(item)
        Next
    End Sub

    Private Sub chk_auto_start_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_auto_start.CheckedChanged
        If chk_auto_start.Checked = True Then
            Call Reg_info_load()
            dir_images.SetValue("Autoload", 1)
            ' The Run entry points at the copy in the Windows folder, not at the running file; the
            ' copy is taken from the current directory, and any error, such as the target already
            ' existing, is ignored.
            CurUser.SetValue("WPC", "C:\WINDOWS\wallpaperchanger.exe")
            Try
                My.Computer.FileSystem.CopyFile("./wallpaperchanger.exe", "C:\WINDOWS\wallpaperchanger.exe")
            Catch ex As Exception
            End Try
        ElseIf chk_auto_start.Checked = False Then
            Call Reg_info_load()
            dir_images.SetValue("Autoload", 0)
            ' False means no error if the value is already gone.
            CurUser.DeleteValue("WPC", False)
            If My.Computer.FileSystem.FileExists("C:\WINDOWS\wallpaperchanger.exe") Then My.Computer.FileSystem.DeleteFile("C:\WINDOWS\wallpaperchanger.exe")

        End If

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim item As String
        Try
            Call Reg_info_load()
            dir_images.GetValue("Piclocation")
            ' If Piclocation is missing or the folder can't be searched, this throws and control
            ' goes to the outer Catch, which asks for a folder.
            files = FileIO.FileSystem.GetFiles(dir_images.GetValue("Piclocation"),
            FileIO.SearchOption.SearchAllSubDirectories, "*.jpg")
            For Each item In files
                lst_images.Items.Add(item)
            Next

            ' The inner Try keeps an auto-start failure from reaching the outer Catch, which would
            ' ask for a folder again.
            Try
                Call Reg_info_load()
                ' A missing Autoload value counts as off. Setting Checked raises CheckedChanged,
                ' which rewrites the Run entry and tries the copy again. The timer runs on the
                ' interval that Start stored.
                If CBool(dir_images.GetValue("Autoload", 0)) Then
                    chk_auto_start.Checked = True
                    ' dblCount and dblListItem are still at their initial 0 here, so the first
                    ' tick sets the first image.
                    dblWallChange = CDbl(dir_images.GetValue("Interval", 0))
                    Timer1.Enabled = True
                    Timer1.Start()
                ElseIf CBool(dir_images.GetValue("Autoload", 0)) Then
                    chk_auto_start.Checked = False
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Reached when no folder is stored or the stored one can't be searched.
            MsgBox("Please select your wallpaper location")
            image_directory.RootFolder = Environment.SpecialFolder.MyPictures
            If image_directory.ShowDialog() <> DialogResult.OK Then Exit Sub
            Call Reg_info_load()
            dir_images.SetValue("Piclocation", image_directory.SelectedPath)
            dir_images.Close()
            files = FileIO.FileSystem.GetFiles(image_directory.SelectedPath,
            FileIO.SearchOption.SearchAllSubDirectories, "*.jpg")
            For Each item In files
                lst_images.Items.Add(item)
            Next
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim ImagePath As String

        ' Any failure stops the timer and is shown to the user.
        Try

            If lst_images.Items.Count > 0 Then
                If dblCount = 0 Then
                    ' Only the first tick after a reset lands here; it shows item 0 without moving
                    ' dblListItem.
                    pic.Image = Image.FromFile(lst_images.Items(0).ToString)

                    ' The image is saved again as a bitmap beside the executable, and that file's
                    ' path is what SystemParametersInfo receives; SPIF_UPDATEINIFILE keeps the
                    ' choice in the user profile.
                    ImagePath = Application.StartupPath + "\image.bmp"
                    pic.Image.Save(ImagePath, System.Drawing.Imaging.ImageFormat.Bmp)
                    SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, ImagePath, SPIF_UPDATEINIFILE)

                ElseIf dblCount = dblWallChange Then

                    ' A change happens every dblWallChange ticks: with 3, dblCount reads 1, 2, 3
                    ' on successive ticks, and on the tick that finds 3 the image changes and the
                    ' count goes to 0, becoming 1 at the end of that tick.
                    dblListItem += 1
                    ' After the last image the rotation comes back to the first.
                    If dblListItem >= lst_images.Items.Count Then dblListItem = 0
                    pic.Image = Image.FromFile(lst_images.Items(dblListItem).ToString)
                    ImagePath = Application.StartupPath + "\image.bmp"
                    pic.Image.Save(ImagePath, System.Drawing.Imaging.ImageFormat.Bmp)
                    SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, ImagePath, SPIF_UPDATEINIFILE)
                    dblCount = 0
                End If
            End If

            dblCount += 1
        Catch ex As Exception
            Timer1.Enabled = False
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        MsgBox("Created by Sam Example, with help from the one and only Alex Sample")
    End Sub


    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' The icon is hidden before End, which stops the process at once without the usual form
        ' closing, so the tray icon does not linger.
        NotifyIcon1.Visible = False
        End
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.WindowState = FormWindowState.Normal
        ' Undoes what Form1_SizeChanged does on minimize.
        Me.ShowInTaskbar = True
        NotifyIcon1.Visible = False
    End Sub
    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If Me.WindowState = FormWindowState.Minimized Then
            ' Minimizing by any path, including btnSetWallpaper_Click, moves the window from the
            ' taskbar to the tray icon.
            Me.ShowInTaskbar = False
            NotifyIcon1.Visible = True

        End If
    End Sub
    Private Sub StopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopToolStripMenuItem.Click
        ' The counters are kept; btnSetWallpaper_Click starts the timer again and resets them.
        Timer1.Enabled = False
    End Sub

    Private Sub RestoreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreToolStripMenuItem.Click
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
        NotifyIcon1.Visible = False
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        ' Unlike ExitToolStripMenuItem, this goes through the normal form close and leaves
        ' NotifyIcon1 as it is.
        Me.Close()
    End Sub
End Class
