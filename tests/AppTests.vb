Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' Starts the built app as a process, types the lines with a pause of 300 ms after each, and
' reads all it prints.
Public Class AppTests
    Private Shared Function Run(folder As String, ParamArray lines As String()) As (Code As Integer, Output As String)
        ' Both output streams start being read before any input is written, so a child that fills
        ' a pipe buffer cannot stall the writes. Closing stdin ends the stub's input loop, which
        ' raises Suspending. The returned text is all of stdout followed by all of stderr, not
        ' interleaved.
        Dim app = Process.Start(New ProcessStartInfo("dotnet", "SheepStationBlinkstickTest.dll") With {
            .WorkingDirectory = folder, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim output = app.StandardOutput.ReadToEndAsync()
        Dim errors = app.StandardError.ReadToEndAsync()
        For Each line In lines
            app.StandardInput.WriteLine(line)
            ' The pause gives the app time to act on each click, such as writing colours, before
            ' the next line arrives.
            Threading.Thread.Sleep(300)
        Next
        app.StandardInput.Close()
        app.WaitForExit()
        Return (app.ExitCode, output.Result & errors.Result)
    End Function

    <Fact>
    Public Sub LaunchShowsTheButtonsAndSuspendsAtTheEndOfInput()
        Dim result = Run(AppContext.BaseDirectory)
        Assert.Equal(0, result.Code)
        Assert.Matches("^\[Start\] \[Stop\]\r?\nsuspended\r?\n$", result.Output)
    End Sub

    <Fact>
    Public Sub FailedNavigationThrowsWithThePageName()
        Dim folder = Directory.CreateTempSubdirectory().FullName
        For Each file In Directory.GetFiles(AppContext.BaseDirectory)
            IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
        Next
        ' Without MainPage.xaml, XDocument.Load throws inside the page constructor, so the stub
        ' Frame.Navigate raises NavigationFailed instead of returning a page.
        IO.File.Delete(Path.Combine(folder, "MainPage.xaml"))
        Dim result = Run(folder)
        Assert.NotEqual(0, result.Code)
        Assert.Contains("Failed to load Page SheepStationBlinkstickTest.MainPage", result.Output)
    End Sub

    <Fact>
    Public Sub StartWritesRandomColoursToChannelZeroUntilStopAndAgainAfterIt()
        ' Splitting on "clicked " gives the text before the first click plus one piece per click,
        ' so four clicks make five pieces.
        Dim clicks = Run(AppContext.BaseDirectory, "Start", "Stop", "Start", "Stop").Output.Split("clicked ")
        Assert.Equal(5, clicks.Length)
        For i = 1 To 4
            Dim leds = Regex.Matches(clicks(i), "channel (\d+) LED (\d+) = #(\w\w)(\w\w)(\w\w)")
            ' Odd pieces follow a Start, which must open the device, set mode 2 and write more
            ' than two LEDs within the pause. Even pieces follow a Stop and may hold up to two
            ' writes that were already under way.
            If i Mod 2 = 1 Then
                Assert.Matches("^Start\r?\nopened BlinkStickPro\r?\nmode 2\r?\n", clicks(i))
                Assert.True(leds.Count > 2)
            Else
                Assert.InRange(leds.Count, 0, 2)
            End If
            For Each led As Match In leds
                Assert.Equal("0", led.Groups(1).Value)
                Assert.InRange(CInt(led.Groups(2).Value), 0, 58)
                For component = 3 To 5
                    Assert.InRange(Convert.ToInt32(led.Groups(component).Value, 16), 0, 253)
                Next
            Next
        Next

        ' The child process inherits this variable, so the stub's FindFirstAsync returns Nothing.
        ' Only a zero exit code is checked here.
        Environment.SetEnvironmentVariable("BLINKSTICK_UNPLUGGED", "1")
        Dim unplugged = Run(AppContext.BaseDirectory, "Start", "Stop")
        Environment.SetEnvironmentVariable("BLINKSTICK_UNPLUGGED", Nothing)
        Assert.Equal(0, unplugged.Code)
    End Sub
End Class
