''' <summary>
''' Checks that the main window restores and saves its size, that a corrupt user config fails window
''' creation with the file's path, and that the UI-thread helpers run code on the control's thread.
''' The tests share My.Settings and the user config on disk, so the corruption test deletes the file
''' and reloads in Finally. No message loop runs here, so the helper test pumps messages itself with
''' DoEvents.
''' </summary>
Public Class Tests

    <Fact>
    Public Sub MainWindowTakesAndKeepsItsSizeInMySettings()
        My.Settings.MainFormSize = New Drawing.Size(300, 200)
        Dim form As MainForm = My.Forms.MainForm
        Assert.Equal(New Drawing.Size(300, 200), form.ClientSize)
        form.Show()
        form.ClientSize = New Drawing.Size(350, 250)
        form.Close()
        Assert.Equal(New Drawing.Size(350, 250), My.Settings.MainFormSize)
    End Sub

    <Fact>
    Public Sub CorruptUserSettingsFailTheMainWindowWithTheFilesPath()
        My.Settings.MainFormSize = New Drawing.Size(300, 200)
        My.Settings.Save()
        ' This takes the most recently written user.config under local app data, which is expected
        ' to be the file Save just wrote.
        Dim file As String = (From f In IO.Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "user.config", IO.SearchOption.AllDirectories) Order By IO.File.GetLastWriteTimeUtc(f)).Last()
        IO.File.WriteAllText(file, "<<<garbage")
        Try
            My.Settings.Reload()
            ' The broken file surfaces when My.Forms creates MainForm and its constructor reads
            ' MainFormSize.
            Dim ex = Assert.Throws(Of InvalidOperationException)(Function() My.Forms.MainForm)
            Assert.Equal(file, Assert.IsType(Of ConfigurationErrorsException)(ex.InnerException).Filename)
        Finally
            IO.File.Delete(file)
            My.Settings.Reload()
        End Try
    End Sub

    <Fact>
    Public Sub UIThreadHelpersRunCodeOnTheControlsThread()
        Using control As New Control()
            control.CreateControl()
            Dim ui As Thread = Thread.CurrentThread
            Dim ranOn As Thread = Nothing
            UIThread(control, Sub() ranOn = Thread.CurrentThread)
            Assert.Same(ui, ranOn)

            ranOn = Nothing
            Dim seenOnReturn As Thread = Nothing
            Dim worker As New Thread(Sub()
                                         UIThreadInvoke(control, Sub() ranOn = Thread.CurrentThread)
                                         seenOnReturn = ranOn
                                     End Sub)
            worker.Start()
            ' UIThreadInvoke blocks the worker until the UI thread runs the delegate, which
            ' happens only while this loop pumps messages.
            While worker.IsAlive
                Application.DoEvents()
            End While
            Assert.Same(ui, seenOnReturn)

            ranOn = Nothing
            worker = New Thread(Sub() UIThread(control, Sub() ranOn = Thread.CurrentThread))
            worker.Start()
            Assert.True(worker.Join(5000))
            ' UIThread returned without waiting, so the delegate has not run until the DoEvents
            ' below processes the queued call.
            Assert.Null(ranOn)
            Application.DoEvents()
            Assert.Same(ui, ranOn)
        End Using
    End Sub

End Class
