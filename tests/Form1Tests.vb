Imports System.Reflection
Imports Microsoft.Win32

' Drives Form1 as the program does. The test command gives the run its own HOME (HKCU, My Pictures)
' and MONO_REGISTRY_PATH (HKLM); each test starts with no WPC key and works in its own folder.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Created rather than opened, so the Run key exists even under a fresh HOME; tests read the
    ''' WPC value from it to see what the form wrote or removed.
    ''' </summary>
    ReadOnly run As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
    ''' <summary>
    ''' A random name gives each test its own folder. Answer finds it in the folder dialog by this
    ''' file name, so it must stay a direct child of My Pictures.
    ''' </summary>
    ReadOnly pictures As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyPictures), Path.GetRandomFileName())
    ''' <summary>
    ''' The constructor deletes this file, so a File.Exists check inside a Pump condition only turns
    ''' true once the form has written a wallpaper during the current test.
    ''' </summary>
    ReadOnly wallpaper As String = Application.StartupPath + "\image.bmp"
    ''' <summary>
    ''' Holds the text of each message window closed by Answer, in the order they were closed.
    ''' </summary>
    ReadOnly messages As New List(Of String)
    ''' <summary>
    ''' The 200 ms ticks keep firing inside a dialog's modal loop, so Answer's handler can close a
    ''' window while the test is still blocked in Show or PerformClick.
    ''' </summary>
    ReadOnly answerer As New Timer With {.Interval = 200}
    ReadOnly form As Form1

    ''' <summary>
    ''' The registry values, the Run entry and the wallpaper are cleared, and the working directory
    ''' is changed, before Form1 is built, so the new form cannot see a previous test's state.
    ''' </summary>
    Sub New()
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\WPC", False)
        run.DeleteValue("WPC", False)
        File.Delete(wallpaper)
        Directory.CreateDirectory(pictures)
        Environment.CurrentDirectory = pictures
        form = New Form1
    End Sub

    ''' <summary>
    ''' The working directory moves away from the pictures folder before that folder is deleted with
    ''' everything under it.
    ''' </summary>
    Sub Dispose() Implements IDisposable.Dispose
        answerer.Dispose()
        form.Dispose()
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(pictures, True)
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Sub FirstStartAsksForTheFolderAndStoresIt(picked As Boolean)
        Jpg("Red")
        ' When picked is False the dialog is cancelled, so nothing is stored and the list stays
        ' empty, but the prompt is still shown once.
        Answer(If(picked, Path.GetFileName(pictures), Nothing))
        form.Show()
        Assert.Equal({"Please select your wallpaper location"}, messages)
        Assert.Equal(If(picked, pictures, Nothing), Stored("Piclocation"))
        Assert.Equal(If(picked, {"Red"}, {}), Listed())
    End Sub

    <Theory>
    <InlineData(1, True)>
    <InlineData(Nothing, False)>
    Sub LaterStartListsTheJpgFilesAndFollowsAutoload(autoload As Object, ticked As Boolean)
        ' Lime sits in a subfolder and note.txt is not a jpg, so expecting exactly Lime and Red
        ' shows that the listing recurses and keeps only jpg files.
        Jpg("Red") : Jpg("sub/Lime")
        File.WriteAllText(Path.Combine(pictures, "note.txt"), "")
        Store("Piclocation", pictures)
        ' An Autoload of 1 must tick the box and start the timer; with no Autoload value at all,
        ' both stay off.
        If autoload IsNot Nothing Then Store("Autoload", autoload)
        form.Show()
        Assert.Equal({"Lime", "Red"}, Listed().OrderBy(Function(name) name))
        Assert.Equal(ticked, form.chk_auto_start.Checked)
        Assert.Equal(ticked, form.Timer1.Enabled)
    End Sub

    <Theory>
    <InlineData("Hour", "2", 7200)>
    <InlineData("Minutes", "3", 180)>
    <InlineData("", "4", 4)>
    Sub StartReadsTheTimeInItsUnitAndHidesInTheTray(unit As String, time As String, ticks As Double)
        Store("Piclocation", pictures)
        form.Show()
        form.rdo_hour.Checked = unit = "Hour"
        form.rdo_minutes.Checked = unit = "Minutes"
        Start(time)
        ' The private field is read by reflection and holds seconds: 2 hours gives 7200 and 3
        ' minutes gives 180. With neither radio button checked, the number is taken as seconds, so
        ' 4 stays 4.
        Assert.Equal(ticks, GetType(Form1).GetField("dblWallChange", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form))
        Assert.True(form.Timer1.Enabled)
        Assert.False(form.ShowInTaskbar)
        Assert.True(form.NotifyIcon1.Visible)
    End Sub

    <Fact>
    Sub StartAsksForTheTimeAsANumber()
        Store("Piclocation", pictures)
        form.Show()
        ' With no folder given, the message is read and closed; the empty time must then leave the
        ' timer off.
        Answer()
        Start("")
        Assert.Equal({"Please enter the time as a number"}, messages)
        Assert.False(form.Timer1.Enabled)
    End Sub

    <Fact>
    Sub StartAtLoginRotatesOnTheIntervalOfTheLastStart()
        Jpg("Red") : Jpg("Lime")
        Store("Piclocation", pictures)
        form.Show()
        Start("1")
        ' Auto start is ticked after a 1-second start. A fresh Form1 then stands in for a login,
        ' and it must rotate to its second listed image within 3.5 seconds.
        form.chk_auto_start.Checked = True
        form.Dispose()
        Using login As New Form1
            login.Show()
            Dim second = Path.GetFileNameWithoutExtension(login.lst_images.Items(1))
            Pump(3.5, Function() File.Exists(wallpaper) AndAlso Shown() = second)
            Assert.Equal(second, Shown())
        End Using
    End Sub

    <Fact>
    Sub RotationSetsEachImageInTurnAndComesBackToTheFirst()
        Jpg("Red") : Jpg("Lime") : Jpg("Blue")
        Store("Piclocation", pictures)
        form.Show()
        Start("1")
        ' With three images the expected sequence is the whole list and then its first two again,
        ' five changes in all, which shows the rotation wrapping back to the start.
        Dim expected = Listed().Concat(Listed().Take(2)).ToList()
        Dim seen As New List(Of String), gaps As New List(Of Double), clock = Stopwatch.StartNew()
        Pump(8, Function()
                    Dim colour = If(File.Exists(wallpaper), Shown(), Nothing)
                    ' Only a change of colour counts, so repeated polls of the same wallpaper add
                    ' nothing. Each gap is the time in seconds since the previous change.
                    If colour IsNot Nothing AndAlso (seen.Count = 0 OrElse colour <> seen.Last) Then
                        seen.Add(colour)
                        gaps.Add(clock.Elapsed.TotalSeconds)
                        clock.Restart()
                    End If
                    Return seen.Count = expected.Count
                End Function)
        Assert.Equal(expected, seen)
        ' The first gap runs from before the first change, so it is skipped. The other gaps must
        ' sit near the 1-second interval, with 20 ms polling allowed for.
        Assert.All(gaps.Skip(1), Sub(gap) Assert.InRange(gap, 0.5, 1.6))
        ' The form is expected to record the wallpaper path in .wallpaper under HOME.
        Assert.Equal(wallpaper, File.ReadAllText(Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".wallpaper")))
    End Sub

    <Fact>
    Sub RotationStopsAndSaysSoWhenAnImageCannotBeRead()
        ' An empty file with a jpg extension is listed but cannot be read as an image, so the
        ' first change must raise exactly one message and stop the timer.
        File.WriteAllText(Path.Combine(pictures, "broken.jpg"), "")
        Store("Piclocation", pictures)
        form.Show()
        Answer()
        Start("1")
        Pump(2, Function() messages.Count > 0)
        Assert.Single(messages)
        Assert.False(form.Timer1.Enabled)
    End Sub

    <Fact>
    Sub StartAgainWithASmallerTimeStillChangesTheWallpaper()
        Jpg("Red") : Jpg("Lime")
        Store("Piclocation", pictures)
        form.Show()
        Start("3")
        Pump(2.5)
        Start("1")
        ' After restarting with 1 second, the second image must appear within 3.5 seconds, even
        ' though 2.5 seconds of the 3-second interval had already passed.
        Pump(3.5, Function() File.Exists(wallpaper) AndAlso Shown() = Listed()(1))
        Assert.Equal(Listed()(1), Shown())
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Sub RunAtStartupWritesAndRemovesTheRunEntry(copied As Boolean)
        ' When copied, wallpaperchanger.exe sits in the working directory, and the test expects it
        ' to reach the Windows path; without it, only the Run entry is expected.
        If copied Then File.Copy(GetType(Form1).Assembly.Location, "wallpaperchanger.exe")
        Store("Piclocation", pictures)
        form.Show()
        form.chk_auto_start.Checked = True
        ' Autoload is stored as the integers 1 and 0, not as booleans.
        Assert.Equal(1, Stored("Autoload"))
        Assert.Equal("C:\WINDOWS\wallpaperchanger.exe", run.GetValue("WPC"))
        Assert.Equal(copied, File.Exists("C:\WINDOWS\wallpaperchanger.exe"))
        form.chk_auto_start.Checked = False
        Assert.Equal(0, Stored("Autoload"))
        Assert.Null(run.GetValue("WPC"))
        Assert.False(File.Exists("C:\WINDOWS\wallpaperchanger.exe"))
    End Sub

    <Theory>
    <InlineData("B", "Blue Lime")>
    <InlineData(Nothing, "Red")>
    Sub SetWallpaperDirectoryReplacesTheListUnlessCancelled(folder As String, names As String)
        Jpg("A/Red") : Jpg("B/Lime") : Jpg("B/Blue")
        Store("Piclocation", Path.Combine(pictures, "A"))
        form.Show()
        ' The folder is given relative to the dialog's root node, for example "<random name>/B";
        ' Nothing cancels the dialog.
        Answer(If(folder Is Nothing, Nothing, Path.GetFileName(pictures) + "/" + folder))
        form.btnbrowse.PerformClick()
        ' If(folder, "A") expects the original folder to stay stored when the dialog is cancelled.
        Assert.Equal(Path.Combine(pictures, If(folder, "A")), Stored("Piclocation"))
        Assert.Equal(names.Split(" "c), Listed().OrderBy(Function(name) name))
    End Sub

    <Fact>
    Sub TrayRestoresStopsAndCloses()
        Store("Piclocation", pictures)
        form.Show()
        Start("1")
        ' NotifyIcon has no public way to raise a double click, so its protected
        ' OnMouseDoubleClick is invoked with a two-click left-button event.
        GetType(NotifyIcon).GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.NotifyIcon1, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
        Assert.True(form.ShowInTaskbar)
        Assert.False(form.NotifyIcon1.Visible)
        ' Starting again puts the form back in the tray, so the Restore item has something to
        ' restore.
        Start("1")
        form.RestoreToolStripMenuItem.PerformClick()
        Assert.True(form.ShowInTaskbar)
        form.StopToolStripMenuItem.PerformClick()
        Assert.False(form.Timer1.Enabled)
        form.CloseToolStripMenuItem.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Sub AboutShowsTheCredits()
        Store("Piclocation", pictures)
        form.Show()
        Answer()
        form.AboutToolStripMenuItem.PerformClick()
        Assert.Equal({"Created by Sam Example, with help from the one and only Alex Sample"}, messages)
    End Sub

    ' VB's End ends the whole process, so the program runs on its own and is clicked through xdotool.
    <Fact>
    Sub FileExitEndsTheProgram()
        Store("Piclocation", pictures)
        ' Piclocation is already stored, so no folder prompt appears; the exe runs through mono
        ' from the assembly's directory without a shell.
        Dim start As New ProcessStartInfo("mono", "wallpaperchanger.exe") With {.UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(GetType(Form1).Assembly.Location)}
        Using program = Process.Start(start)
            ' --sync waits for the visible window. The clicks at (20,12) and then (50,36),
            ' relative to the window and a second apart, are meant to reach File and then Exit.
            Process.Start("xdotool", "search --sync --onlyvisible --name ""^Auto Wallpaper Changer$"" mousemove --window %1 20 12 click 1 sleep 1 mousemove --window %1 50 36 sleep 1 click 1").WaitForExit()
            Dim ended = program.WaitForExit(20000)
            ' A program still running after 20 seconds is killed, so a failed test does not leave
            ' it behind.
            If Not ended Then program.Kill()
            Assert.True(ended)
            Assert.Equal(0, program.ExitCode)
        End Using
    End Sub

    Sub Start(time As String)
        form.txt_time.Text = time
        form.btnSetWallpaper.PerformClick()
        ' Half a second of pumping lets the events queued by the click run before the caller
        ' checks the state.
        Pump(0.5)
    End Sub

    Sub Jpg(name As String)
        Dim target = Path.Combine(pictures, name + ".jpg")
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        Using image As New Bitmap(8, 8), paint = Graphics.FromImage(image)
            ' Only the last part of the name is the colour, so "sub/Lime" gives a Lime image in
            ' the sub folder.
            paint.Clear(Color.FromName(Path.GetFileName(name)))
            image.Save(target, Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

    Function Listed() As List(Of String)
        ' Gives the names without folder or extension, in the list's own order.
        Return form.lst_images.Items.Cast(Of String).Select(Function(item) Path.GetFileNameWithoutExtension(item)).ToList()
    End Function

    ' The colour of image.bmp, by the name of the image it came from.
    Function Shown() As String
        Using image As New Bitmap(wallpaper)
            Dim pixel = image.GetPixel(4, 4)
            ' JPEG is lossy, so each channel is compared with half its range rather than matched
            ' exactly. Lime (0,255,0) fails the red test and passes the green one; anything else
            ' counts as Blue.
            Return If(pixel.R > 128, "Red", If(pixel.G > 128, "Lime", "Blue"))
        End Using
    End Function

    Sub Store(name As String, value As Object)
        ' CreateSubKey lets the first Store after the constructor work, even though the
        ' constructor deleted the key.
        Using key = Registry.LocalMachine.CreateSubKey("SOFTWARE\WPC")
            key.SetValue(name, value)
        End Using
    End Sub

    Function Stored(name As String) As Object
        Using key = Registry.LocalMachine.OpenSubKey("SOFTWARE\WPC")
            Return key.GetValue(name)
        End Using
    End Function

    ''' <summary>
    ''' Keeps the UI thread handling timer ticks and dialogs while waiting. The done check runs only
    ''' between 20 ms sleeps, and when done is Nothing the wait lasts the full time.
    ''' </summary>
    Sub Pump(seconds As Double, Optional done As Func(Of Boolean) = Nothing)
        Dim clock = Stopwatch.StartNew()
        While clock.Elapsed.TotalSeconds < seconds AndAlso Not (done IsNot Nothing AndAlso done())
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ' Answers each modal window as a user would: a message is read and closed, and the folder
    ' dialog picks the folder (a path below My Pictures), or is cancelled when none is given.
    Sub Answer(Optional folder As String = Nothing)
        ' Each call adds another handler to the shared timer; each test calls Answer at most once.
        AddHandler answerer.Tick,
            Sub()
                ' ToList takes a copy, because clicking OK or Cancel closes windows and changes
                ' OpenForms during the loop.
                For Each dialog In Application.OpenForms.Cast(Of Form).Where(Function(open) open IsNot form).ToList()
                    Dim tree = Controls(dialog).OfType(Of TreeView).FirstOrDefault()
                    If tree Is Nothing Then
                        ' Any window without a tree view is treated as a message box, and its text
                        ' is read from the private msgbox_text field.
                        messages.Add(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
                    ElseIf folder IsNot Nothing Then
                        Dim node = tree.Nodes(0)
                        For Each part In folder.Split("/"c)
                            ' Each level is expanded before its children are searched by their
                            ' text.
                            node.Expand()
                            node = node.Nodes.Cast(Of TreeNode).First(Function(child) child.Text = part)
                        Next
                        tree.SelectedNode = node
                    End If
                    ' OK closes messages and confirms a chosen folder; Cancel is used when no
                    ' folder was given.
                    Controls(dialog).OfType(Of Button).First(Function(button) button.Text = If(tree Is Nothing OrElse folder IsNot Nothing, "OK", "Cancel")).PerformClick()
                Next
            End Sub
        answerer.Start()
    End Sub

    Function Controls(parent As Control) As IEnumerable(Of Control)
        ' Flattens the whole control tree, listing each child before its descendants, so nested
        ' buttons and tree views are found.
        Return parent.Controls.Cast(Of Control).SelectMany(Function(child) Controls(child).Prepend(child))
    End Function
End Class
