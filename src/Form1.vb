' Removes the USB Security Key files after a Yes/No confirmation, then exits. Loading the form
' deletes the desktop shortcut at once; the button deletes the listed files from the current
' working directory, then deletes the shortcut again.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs before any confirmation, so the shortcut goes even if the user answers No;
        ' File.Delete raises no error when the file is already absent.
        System.IO.File.Delete(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop) + "\Desktop USB Security Key.lnk")


    End Sub


    Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click


        Dim answer As Integer
        ' MsgBox returns the clicked button's value, which is compared with vbYes below.
        answer = MsgBox("Are you sure you want to remove?", vbYesNo, "USB Security Key")

        If answer = vbYes Then
            Try

                ' Bare names resolve against the current working directory, not the executable's
                ' folder.
                If System.IO.File.Exists("checkit.exe") = True Then
                    System.IO.File.Delete("checkit.exe")

                End If
                If System.IO.File.Exists("dongle.exe") = True Then
                    ' Clearing attributes first lets Delete remove a read-only file, which would
                    ' otherwise throw.
                    System.IO.File.SetAttributes("dongle.exe", System.IO.FileAttributes.Normal)
                    System.IO.File.Delete("dongle.exe")

                End If
                If System.IO.File.Exists("system") = True Then
                    System.IO.File.SetAttributes("system", System.IO.FileAttributes.Normal)
                    System.IO.File.Delete("system")

                End If
                If System.IO.File.Exists("dongle.ico") = True Then
                    System.IO.File.Delete("dongle.ico")

                End If
                If System.IO.File.Exists("dongle_demo.exe") = True Then
                    System.IO.File.Delete("dongle_demo.exe")

                End If
                If System.IO.File.Exists("Interop.IWshRuntimeLibrary.dll") = True Then
                    System.IO.File.Delete("Interop.IWshRuntimeLibrary.dll")

                End If
                If System.IO.File.Exists("Readme.txt") = True Then
                    System.IO.File.Delete("Readme.txt")

                End If
                If System.IO.File.Exists("Startup.exe") = True Then
                    System.IO.File.Delete("Startup.exe")

                End If
                If System.IO.File.Exists(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop) + "\Desktop USB Security Key.lnk") = True Then
                    System.IO.File.Delete(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop) + "\Desktop USB Security Key.lnk")

                End If

                MsgBox("Uninstall Complete")

                Application.Exit()

            Catch msgerror As Exception
                ' A failure skips every later deletion and keeps the form open, so pressing the
                ' button again retries.
                MsgBox(msgerror.Message)
            End Try
        Else
            ' Answering No exits without deleting anything beyond the shortcut removed at load.
            Application.Exit()

        End If

    End Sub


End Class
