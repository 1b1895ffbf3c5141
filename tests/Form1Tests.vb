' Runs Form1 as the program does, in a fresh working folder with the desktop folder (XDG_DESKTOP_DIR) in another.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The working folder and the desktop folder are separate random temp folders, so Form1 can
    ''' reach the shortcut only through the XDG_DESKTOP_DIR lookup.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly desktop As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly shortcut As String = Path.Combine(desktop, "Desktop USB Security Key.lnk")
    ''' <summary>
    ''' The order matters: the failed-delete test expects the first three entries (checkit.exe,
    ''' dongle.exe, system) to be gone and the rest, from dongle.ico on, to survive.
    ''' </summary>
    Private ReadOnly names() As String = {"checkit.exe", "dongle.exe", "system", "dongle.ico", "dongle_demo.exe",
        "Interop.IWshRuntimeLibrary.dll", "Readme.txt", "Startup.exe"}
    Private ReadOnly shown As New List(Of String)
    ''' <summary>
    ''' Shown once and then hidden, so it is among the forms that Application.Exit asks to close.
    ''' </summary>
    Private ReadOnly guard As New ExitGuard

    Public Sub New()
        Directory.CreateDirectory(work)
        Directory.CreateDirectory(desktop)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", desktop)
        Environment.CurrentDirectory = work
        ' other.txt is not in names, so it stands for a file the uninstall must leave alone.
        For Each name In names.Concat({"other.txt"})
            File.WriteAllText(name, "")
        Next
        ' The Yes test still expects both read-only files to be deleted.
        File.SetAttributes("dongle.exe", FileAttributes.ReadOnly)
        File.SetAttributes("system", FileAttributes.ReadOnly)
        File.WriteAllText(shortcut, "")
        guard.Show()
        guard.Hide()
    End Sub

    ' Shows Form1, puts the shortcut back, clicks Remove and gives each message box its answer in turn.
    Private Function Remove(ParamArray answers() As DialogResult) As Form1
        Dim form As New Form1
        form.Show()
        ' Loading Form1 deletes the shortcut, so it is recreated here to let each test see whether
        ' Remove deletes it.
        File.WriteAllText(shortcut, "")
        ' PerformClick blocks until the click handler returns, so the timer's ticks on the UI
        ' thread, pumped by each modal box, answer the boxes.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms
                    Dim text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    If text IsNot Nothing Then
                        shown.Add(text.GetValue(box))
                        ' The nth box found gets the nth answer, so a test must pass one answer
                        ' per expected box or this throws.
                        box.DialogResult = answers(shown.Count - 1)
                        ' Only one box is answered per tick.
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        CType(form.Controls("Button1"), Button).PerformClick()
        timer.Dispose()
        Return form
    End Function

    <Fact>
    Public Sub LoadDeletesOnlyTheShortcut()
        Using form As New Form1
            form.Show()
            Assert.False(File.Exists(shortcut))
            Assert.All(names, Sub(name) Assert.True(File.Exists(name)))
        End Using
    End Sub

    <Fact>
    Public Sub YesDeletesTheNamedFilesAndExits()
        Using form = Remove(DialogResult.Yes, DialogResult.OK)
            Assert.Equal({"Are you sure you want to remove?", "Uninstall Complete"}, shown)
            Assert.All(names, Sub(name) Assert.False(File.Exists(name)))
            Assert.False(File.Exists(shortcut))
            Assert.True(File.Exists("other.txt"))
            Assert.True(guard.ExitAsked)
        End Using
    End Sub

    <Fact>
    Public Sub NoExitsAndDeletesNothing()
        Using form = Remove(DialogResult.No)
            Assert.Equal({"Are you sure you want to remove?"}, shown)
            Assert.All(names, Sub(name) Assert.True(File.Exists(name)))
            Assert.True(File.Exists(shortcut))
            Assert.True(guard.ExitAsked)
        End Using
    End Sub

    <Fact>
    Public Sub FailedDeleteShowsTheErrorAndStaysOpen()
        ' The immutable flag makes deleting dongle.ico fail, and the next line captures the exact
        ' message the form should show.
        Process.Start("chattr", "+i dongle.ico").WaitForExit()
        Dim failure = Assert.ThrowsAny(Of Exception)(Sub() File.Delete("dongle.ico"))
        Using form = Remove(DialogResult.Yes, DialogResult.OK)
            Assert.Equal({"Are you sure you want to remove?", failure.Message}, shown)
            Assert.All(names.Take(3), Sub(name) Assert.False(File.Exists(name)))
            Assert.All(names.Skip(3), Sub(name) Assert.True(File.Exists(name)))
            ' The shortcut is still there because the deletion stopped at dongle.ico.
            Assert.True(File.Exists(shortcut))
            Assert.True(form.Visible)
            Assert.False(guard.ExitAsked)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The flag must be cleared first, or the recursive delete of the working folder fails.
        Process.Start("chattr", "-i " & Path.Combine(work, "dongle.ico")).WaitForExit()
        guard.Dispose()
        ' The working folder cannot be deleted while it is the current directory.
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(work, True)
        Directory.Delete(desktop, True)
    End Sub

    ' A hidden form that refuses Application.Exit, so later tests still run, and records that it was asked.
    Private Class ExitGuard
        Inherits Form
        Public ExitAsked As Boolean

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            ' Or keeps the flag set once any exit request has arrived.
            ExitAsked = ExitAsked Or e.CloseReason = CloseReason.ApplicationExitCall
            ' Only closes caused by Application.Exit are cancelled, so disposing the guard still
            ' closes it.
            e.Cancel = e.CloseReason = CloseReason.ApplicationExitCall
        End Sub
    End Class
End Class
